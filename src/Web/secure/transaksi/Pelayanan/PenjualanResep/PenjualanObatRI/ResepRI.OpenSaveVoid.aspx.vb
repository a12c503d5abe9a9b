' Loads, saves (optionally posting), deletes and voids an inpatient prescription header, moving
' values between the form controls and the ResepRiHd entity. _Open reads a header by prescription
' or registration number and fills the form, or resets the form to a blank new entry. _save writes
' the form back through insert or update, can post it through History and close a linked work-list
' order, then calls _Open to refresh. _Void checks the registration, unposts through History,
' reopens the order and reloads; _deleteNoResep removes the detail rows and then the header. Time
' is stored as "HHmm" and shown as "HH:mm", and dates go through the "dd-MM-yyyy" text format both
' ways.
#Region "Namespace "

Imports System.Data.SqlTypes
Imports System.Data
Imports DRAVANIX.BussinessRules
Imports DRAVANIX.BussinessEntities
Imports DRAVANIX.Common

#End Region

#Region "Telerik Namespace"

Imports Telerik.Web.UI

#End Region

Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.PenjualanObatRI

Partial Public Class resepri
    Inherits PageBase

#Region "Private Methods..."

#Region "1. Function..."

    ''' <summary>
    ''' Max, when not blank, overrides the prescription number typed in the form. bupdate only
    ''' decides whether the location list is rebuilt.
    ''' </summary>
    Private Sub _Open(ByVal recStatus As DRAVANIXRecStatus, Optional ByVal Max As String = "", Optional bupdate As Boolean = False)
        Dim entityResepRi As New ResepRiHd
        Dim dt As New DataTable
        With entityResepRi

            ' _save passes the newly generated number here, which is blank when an existing record
            ' was updated, so the lookup then falls back to txtNoResep.
            If Len(Trim(Max)) = 0 Then
                .Noresep = txtNoResep.Text
            Else
                .Noresep = Trim(Max)
            End If
            .Noreg = Trim(txtNoReg.Text)
            ' A filled registration number takes priority: the header is looked up by Noreg, and
            ' the prescription number is used only when the registration box is empty.
            If txtNoReg.Text.Trim.Length = 0 Then
                dt = .SelectOne(recStatus)
            Else
                dt = .SelectOneByNoreg(recStatus)
            End If

            If dt.Rows.Count > 0 Then
                ' initField runs before any control is filled, so values loaded below are not
                ' wiped by it.
                initField()
                txtNoResep.Text = .Noresep.Value
                txtShift.Text = .Shift.Value.Trim
                txtTanggal.Text = Format(.Tglresep.Value.Date, "dd-MM-yyyy")
                ' Jamresep holds four digits as written by _save, so "0830" is shown again as
                ' "08:30".
                txtJam.Text = Left(.Jamresep.Value, 2) & ":" & Right(.Jamresep.Value, 2)
                txtNoJO.Text = .NoJO.Value.Trim

                OpenResep()

                txtNoBuktiRi.Text = Trim(.NoBuktiRI.Value)
                txtNoBuktiMD.Text = Trim(.NoBuktiMD.Value)
                CommonFunction.SelectListItem(ddlPMedis, .KdPMedis.Value.Trim)

                lblNoBuktiRi.Text = "No. Bukti Rawat Inap"
                txtNoBuktiRi.Visible = True
                txtNoBuktiMD.Visible = False
                CommonFunction.ShowPanel(pnlPMedis, False)

                ' The registration, doctor and warehouse codes are written to their text boxes
                ' before each matching _Open helper is called.
                txtNoReg.Text = .Noreg.Value.Trim
                _OpenRegistrasiRI()

                lblNoRm.Text = .nocm.Value.Trim

                lblKodePerusahaan.Text = .kdinstansi.Value.Trim
                lblPerusahaan.Text = .nminstansi.Value.Trim

                txtKodeDokter.Text = .Dokter.Value.Trim
                _OpenDokter()

                ' _save stores byrfm as a Boolean (selected value <> 0). CInt(True) is -1 in VB,
                ' so Math.Abs turns it into 1, and False into 0, before the payment-location list
                ' is matched.
                CommonFunction.SelectListItem(ddlLokPemb, Trim(Math.Abs(CInt(.byrfm.Value))))
                CommonFunction.SelectListItem(ddlJenisPenjualan, Trim(.JnJual.Value))
                CommonFunction.SelectListItem(ddlJenisPasien, Trim(.Tipepasien.Value))
                CommonFunction.SelectListItem(ddlTipePenjualanResep, Trim(.TipePenjualanResep.Value))

                ' lblKdTipeP is not assigned in this method. The company panel shows only when
                ' that label equals the configured company payer code.
                If lblKdTipeP.Text.Trim = Trim(HisConfiguration.SetVar_KdJmBayarPerusahaan) Then
                    CommonFunction.ShowPanel(pnlInstansi, True)
                Else
                    CommonFunction.ShowPanel(pnlInstansi, False)
                End If

                txtKodeGudang.Text = .Kdgudang.Value.Trim
                _OpenGudang()

                ' This label is built from labels filled by the calls above, so it has to stay
                ' after _OpenDokter and the company labels.
                lbtnNamaPasienInfo.Text = Trim(lbtnNamaPasien.Text) & "<br />" & Trim(lblNamaDokter.Text) & "<br />" & Trim(lblPerusahaan.Text)

                ' When called after a save with bupdate set, the location list keeps the user's
                ' current selection instead of being reloaded for the warehouse.
                If Not bupdate Then
                    CommonFunction.SetDropDownLisToLokasi(ddlLokasi, Trim(txtKodeGudang.Text), False)
                End If

                chkPPn.Checked = .PPn.Value
                chkResepTunai.Checked = .IsResepTunai
                lblKetPPn.Text = .FPPn.Value
                chkPosting.Checked = .Posting.Value
                ' _Cekposting keeps the loaded posting state for use elsewhere in the class.
                _Cekposting = chkPosting.Checked

                txtCatatanklinis.Text = .CatatanKlinis.Value.Trim

            Else
                ' With no matching row, only CurrentRecord resets the form to a new entry. Any
                ' other status leaves the screen untouched and also skips Page.DataBind.
                If Not recStatus = DRAVANIXRecStatus.CurrentRecord Then
                    entityResepRi.Dispose()
                    Exit Sub
                End If
                txtNoResep.Text = String.Empty
                txtNoBuktiResep.Text = String.Empty
                txtTanggal.Text = Format(Now(), "dd-MM-yyyy")
                txtJam.Text = Format(Now(), "HH:mm")
                txtShift.Text = Trim(CommonFunction.GetShift(Format(Now(), "HHmm")))

                txtNoReg.Text = String.Empty
                txtKodeDokter.Text = String.Empty
                lblNamaDokter.Text = String.Empty
                ' A new entry starts from the warehouse stored in the "gdri" setting, and its name
                ' is then loaded.
                txtKodeGudang.Text = Common.Methods.GetSettingParameter("gdri", HisConfiguration.AppId)
                _OpenGudang()

                lbtnNamaPasienInfo.Text = String.Empty
                lblNoRm.Text = String.Empty
                lbtnNamaPasien.Text = String.Empty
                lbtnAlamat.Text = String.Empty
                lblTelp.Text = String.Empty
                lbtnTglLahir.Text = String.Empty
                lblKdRuang.Text = String.Empty
                lblNmRuang.Text = String.Empty
                lblKdKelas.Text = String.Empty
                lblNmKelas.Text = String.Empty
                lblNoTT.Text = String.Empty
                lblKdTipeP.Text = String.Empty
                lblNmTipeP.Text = String.Empty
                lblKodePerusahaan.Text = String.Empty
                lblPerusahaan.Text = String.Empty
                chkPPn.Checked = True
                chkResepTunai.Checked = False
                chkPosting.Checked = False
                lblTotal.Text = "0.00"
                lblTotalSelisih.Text = "0.00"
                lblPPn.Text = "0.00"
                txtHdDiskonRp.Text = "0.00"
                txtHdDiskonPc.Text = "0.00"
                ' The PPN label for a new entry comes from the "ppnjual" setting, the same source
                ' _save uses for FPPn.
                lblKetPPn.Text = Methods.GetSettingParameter("ppnjual", HisConfiguration.AppId)

                initField()
                clearAddNewRow()
                UpdateViewGridResep()
                setToolbarVisibleButton()

                ' The first two grid columns and the toolbar are reset for editing a fresh
                ' prescription, posting panel hidden and recalculation disabled.
                gridResep.Columns(0).Visible = True
                gridResep.Columns(1).Visible = True

                CommonFunction.ShowPanel(pnlposting, False)
                btnReCalculate.Enabled = False
                btnBayar.Attributes.Remove("OnClick")
            End If
        End With

        ' Disposal and DataBind run after both the loaded and the reset branches.
        entityResepRi.Dispose()
        entityResepRi = Nothing

        Page.DataBind()
    End Sub

#End Region

#Region "3. Delete..."
    Private Sub _deleteNoResep()
        ' Nothing is deleted when no prescription number is on screen.
        If Len(txtNoResep.Text.Trim) = 0 Then
            Exit Sub
        Else
            ' Detail rows are removed through _deleteAllResep before the header Delete call.
            _deleteAllResep()
            Dim entityResepri As New ResepRiHd()

            With entityResepri
                .Noresep = Trim(txtNoResep.Text)
                .NoBuktiRI = txtNoBuktiRi.Text.Trim
                .Updater = LoggedOnUserID
                ' The screen is prepared again only when Delete reports success.
                If .Delete() Then
                    prepareScreen()
                End If
            End With
            entityResepri.Dispose()
            entityResepri = Nothing
        End If
    End Sub


#End Region

#Region "4. Save..."

    Private Sub _save(Optional ByVal fPosting As Boolean = False, Optional ByVal bbatal As Boolean = False, Optional bupdate As Boolean = False, Optional ByVal bppn As Boolean = False)
        ' Nothing is saved when page validation fails.
        Page.Validate()
        If Not Page.IsValid Then Exit Sub

        ' The location status check runs only when the "stlokasi" setting is "1". The user
        ' authority check for warehouse and location always runs.
        If DRAVANIX.Common.Methods.GetSettingParameter("stlokasi", HisConfiguration.AppId) = "1" Then
            Dim userAuthority As String = "1022"
            CommonFunction.cekStatusLokasi(Trim(txtKodeGudang.Text), Trim(ddlLokasi.SelectedItem.Value), Trim(userAuthority))
        End If
        CommonFunction.cekUserAuthority(Trim(txtKodeGudang.Text), Trim(ddlLokasi.SelectedItem.Value), Trim(LoggedOnUserID))
        Dim CekKode As String = ""
        Dim Cek As String = ""
        Dim counter As Integer = 1
        Dim e As New SetVar
        Dim entityResepRi As New ResepRiHd
        Dim blnIsUpdate As Boolean = False

        With entityResepRi
            .Noresep = Trim(txtNoResep.Text)
            ' Whether this is an update is decided from the number already on screen, before any
            ' new number is generated.
            blnIsUpdate = (.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0)

            ' A blank number means a new record. The header number comes from
            ' ResepRiHd.GetIncrement with the "prefixRRI" setting, and the receipt number from
            ' ResepRiDt.GetIncrement with "prefixRFM". CekKode stays blank on updates.
            If Len(Trim(txtNoResep.Text)) = 0 Then
                Dim r As New ResepRiHd
                With r
                    CekKode = .GetIncrement(Date.Now, e.GetValue("prefixRRI", "FM_").Trim).Value
                End With
                txtNoResep.Text = CekKode.Trim

                .Noresep = Trim(CekKode)

                Dim f As New ResepRiDt
                With f
                    Cek = .GetIncrement(Date.Now, e.GetValue("prefixRFM", "FM_").Trim).Value
                End With

                txtNoBuktiResep.Text = Trim(Cek)
            Else
                .Noresep = Trim(txtNoResep.Text)
            End If

            .Tglresep = CommonFunction.CDate(txtTanggal.Text, "dd-MM-yyyy")
            ' "08:30" in the form is stored as "0830", the format _Open splits again.
            .Jamresep = Left(txtJam.Text, 2) & Right(txtJam.Text, 2)
            .Shift = Trim(txtShift.Text)
            .NoBuktiRI = Trim(txtNoBuktiRi.Text)
            .NoBuktiMD = Trim(txtNoBuktiMD.Text)
            .Noreg = Trim(txtNoReg.Text)
            .NoResepO = String.Empty
            .KdRuang = Trim(lblKdRuang.Text)
            .KdKelas = Trim(lblKdCharge.Text)
            .KdPMedis = Trim(ddlPMedis.SelectedItem.Value)
            .NoTT = Trim(lblNoTT.Text)
            .Tipe = Trim(lblKdTipeP.Text)
            .Dokter = Trim(txtKodeDokter.Text)
            .Posting = fPosting
            .Batal = bbatal

            .Lupdate1 = Date.Now
            .Updater = LoggedOnUserID
            .Kdgudang = Trim(txtKodeGudang.Text)
            .PPn = chkPPn.Checked
            .IsResepTunai = chkResepTunai.Checked
            .FPPn = Convert.ToDouble(Common.Methods.GetSettingParameter("ppnjual", HisConfiguration.AppId))
            .JnJual = ddlJenisPenjualan.SelectedItem.Value
            .Tipepasien = ddlJenisPasien.SelectedItem.Value
            ' Any nonzero payment-location value is stored as True.
            .byrfm = (CInt(ddlLokPemb.SelectedItem.Value) <> 0)
            .kdjmbayar = lblKdTipeP.Text
            .kdinstansi = lblKodePerusahaan.Text
            .kdjtkelas = lblKdJTKelas.Text

            .nocm = lblNoRm.Text
            .TipePenjualanResep = ddlTipePenjualanResep.SelectedItem.Value

            Dim dtFinal As New DataTable("Tbl_FinallBill")
            dtFinal = .IsFinallBill(txtNoReg.Text.Trim)
            ' A registration that already has a final bill is neither saved nor posted. Only a
            ' message is shown and the form is not reloaded.
            If dtFinal.Rows.Count > 0 Then
                Dim com As New CommonFunction
                CommonFunction.MsgBox(Me, "Transaksi ini sudah melakukan Final Bill, Anda tidak bisa Approved")
                dtFinal.Dispose()
                com = Nothing
                entityResepRi.Dispose()
            Else
                If blnIsUpdate Then
                    .Update()
                Else
                    .Insert()
                End If

                ' The posting checks below run after the header has already been inserted or
                ' updated. Their exceptions leave that saved header in place.
                If fPosting Then
                    Dim entityRi As New DRAVANIX.BussinessRules.resepri()

                    With entityRi
                        .NoReg = Trim(txtNoReg.Text)
                        If .GetPatientRIDataByNoreg(Trim(txtNoReg.Text)).Rows.Count > 0 Then
                            ' Posting is refused for a registration that is closed, discharged or
                            ' cancelled. The first matching flag decides the message.
                            If .Tutup.Value Then Throw New Exception("Tidak dapat melakukan posting data. Nomor registrasi " & txtNoReg.Text.Trim & " sudah ditutup")
                            If .Keluar.Value Then Throw New Exception("Tidak dapat melakukan posting data. Nomor registrasi " & txtNoReg.Text.Trim & " sudah pulang")
                            If .Batal.Value Then Throw New Exception("Tidak dapat melakukan posting data. Nomor registrasi " & txtNoReg.Text.Trim & " sudah dibatalkan")
                        End If
                    End With

                    ' History carries the registration, room, class, doctor, charge class, date,
                    ' time and receipt numbers needed by DoPosting.
                    Dim h As New History()
                    h.nomorRegistrasi = Trim(txtNoReg.Text)
                    h.JamTransaksi = Left(txtJam.Text, 2) & ":" & Right(txtJam.Text, 2)
                    h.kdruang = Trim(lblKdRuang.Text)
                    h.kdkelas = Trim(lblKdKelas.Text)
                    h.KdDokter = Trim(txtKodeDokter.Text)
                    h.kdcharge = Trim(lblKdCharge.Text)
                    h.updater = LoggedOnUserID
                    h.tglTransaksi = CommonFunction.CDate(txtTanggal.Text, "dd-MM-yyyy")
                    h.MasukPembayaran = Trim(ddlLokPemb.SelectedItem.Value)
                    h.noBuktiRi = txtNoBuktiRi.Text.Trim
                    h.NomorFm = txtNoBuktiResep.Text.Trim
                    h.Tambahan = False

                    'Pengecekan ada item obat yang butuh approval atau tidak

                    ''Start cek approval obat dengan memandang flaghasil dan TipeResep
                    If h.SelectOneNeedApproval(txtNoResep.Text.Trim, "RI").Rows.Count > 0 Then
                        CommonFunction.MsgBox(Me, "Ada Item Obat yang Butuh Approval terlebih dahulu")
                        entityResepRi.Dispose()
                        Exit Sub
                    End If
                    ''End cek approval obat dengan memandang flaghasil dan TipeResep

                    If h.DoPosting(transType.PostingResepRI, Trim(entityResepRi.Noresep.Value)) Then

                        Dim objSetvar As New SetVar
                        ' The work-list order is closed only when the "IsOrderBecomeWorkList"
                        ' setting is true and the prescription came from an order number.
                        If (CBool(objSetvar.GetValue("IsOrderBecomeWorkList", "RS_")) And Len(txtNoJO.Text.Trim) > 0) Then
                            Dim oWorkList As New BussinessRules.WorkList
                            With oWorkList
                                .NoJO = txtNoJO.Text.Trim
                                .KdLayan = txtKdLayan.Text.Trim
                                .NoTransaksi = txtNoResep.Text.Trim
                                .KdStatus = "99"
                                .Tutup = True
                                ' DateSerial gives today's date with no time part as the
                                ' realisation date.
                                .TglRealisasi = DateSerial(Year(Date.Now), Month(Date.Now), Day(Date.Now))
                                .UsrUpdate = LoggedOnUserID.Trim
                                ' Work-list validation is marked only when the status update
                                ' succeeds.
                                If .UpdateDTStatusTglRealisasi(False) Then
                                    _updateValidasiWorkList(True)
                                End If
                            End With
                            oWorkList.Dispose()
                            oWorkList = Nothing
                        End If
                    End If
                End If

                entityResepRi.Dispose()
                entityResepRi = Nothing

                ' The form is reloaded from the database, by the new number for inserts or by
                ' txtNoResep for updates.
                _Open(DRAVANIXRecStatus.CurrentRecord, CekKode, bupdate)
                _initToolbarAfterOpen()
                UpdateViewGridResep()
            End If
        End With
    End Sub

#End Region

#Region "5. Void..."

    ''' <summary>
    ''' The void runs only after the registration checks below pass, and it reloads the form only
    ''' when unposting succeeds.
    ''' </summary>
    Private Sub _Void()
        Dim ent As New DRAVANIX.BussinessRules.resepri()

        With ent
            .NoReg = Trim(txtNoReg.Text)
            If .GetPatientRIDataByNoreg(Trim(txtNoReg.Text)).Rows.Count > 0 Then
                ' Unlike posting, a discharged registration is not refused here unless it also has
                ' a final payment.
                If .Tutup.Value Then Throw New Exception("Tidak dapat melakukan batal approval. Nomor registrasi " & txtNoReg.Text.Trim & " sudah ditutup")
                If .Batal.Value Then Throw New Exception("Tidak dapat melakukan batal approval. Nomor registrasi " & txtNoReg.Text.Trim & " sudah dibatalkan")
            End If

            ' With a final payment on record, the void is blocked when StatusVoid is false, or
            ' when the patient has left and the payer code is "01".
            If .IsHasFinalPaymentRIByNoreg(Trim(txtNoReg.Text)).Rows.Count > 0 Then
                If Not .StatusVoid.Value Or _
                    (.Keluar.Value And .KdJmBayar.Value = "01") Then
                    Throw New Exception("Tidak dapat melakukan batal approval. Nomor registrasi " & txtNoReg.Text.Trim & " sudah melakukan pelunasan/pulang")
                End If
            End If

        End With

        Dim h As New History()
        h.KdPenjualan = Trim(ddlJenisPenjualan.SelectedItem.Value)
        h.noBuktiRi = txtNoBuktiRi.Text.Trim
        h.updater = LoggedOnUserID
        h.NomorFm = txtNoBuktiResep.Text.Trim
        ' Unposting uses the sale type, receipts and the prescription number as typed, without
        ' trimming.
        If h.DoUnposting(transType.unpostingResepRI, txtNoResep.Text) Then
            Dim e As New SetVar
            ' Unlike posting, the work-list reset here does not require an order number on screen.
            ' It clears the transaction link, sets status "01" and reopens the order.
            If CBool(e.GetValue("IsOrderBecomeWorkList", "RS_")) Then
                Dim oWorkList As New BussinessRules.WorkList
                With oWorkList
                    .NoJO = txtNoJO.Text.Trim
                    .KdLayan = txtKdLayan.Text.Trim
                    .NoTransaksi = String.Empty
                    .KdStatus = "01"
                    .Tutup = False
                    .UsrUpdate = LoggedOnUserID.Trim
                    If .UpdateDTStatusTglRealisasi(True) Then
                        _updateValidasiWorkList(False)
                    End If
                End With
                oWorkList.Dispose()
                oWorkList = Nothing
            End If
            ' A blank Max makes _Open reload by txtNoResep, and the default bupdate rebuilds the
            ' location list.
            _Open(DRAVANIXRecStatus.CurrentRecord, "")
            ' The receipt number is set after _Open, because _Open does not fill txtNoBuktiResep
            ' when a record is found.
            txtNoBuktiResep.Text = _OpenNomorfmUtama()
            _initToolbarAfterOpen()
            UpdateViewGridResep()
        End If
    End Sub

#End Region

#End Region

End Class

End Namespace
