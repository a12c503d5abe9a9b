' Saves, posts, voids and reloads a prescription record (resepHd) for the reseprd page. _save
' validates the page and checks the user's access to the warehouse and location. It then inserts
' or updates the header, can post it through History, and finally updates the work list. _Void
' reverses a posting, but only for a prescription that is posted and not yet paid, and then
' reloads the record. OpenResep fills the prescription and clinical-note fields from either the
' work list or dttransaksiFM. The same IsOrderBecomeWorkList setting picks that source and decides
' whether save and void touch the work list at all.
Imports DRAVANIX.Common
Imports DRAVANIX.Web.Controls
Imports System.Data.SqlTypes
Imports System.Data.SqlClient

Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.PenjualanObatRD
Partial Public Class reseprd
    Inherits PageBase

    ''' <summary>
    ''' fPosting and bbatal are written onto the header as Posting and Batal. fPosting also triggers
    ''' posting and picks the work-list status.
    ''' </summary>
    Private Sub _save(Optional ByVal fPosting As Boolean = False, Optional ByVal bbatal As Boolean = False, Optional ByVal bupdate As Boolean = False, Optional ByVal bppn As Boolean = False)
        Page.Validate()
        If Not Page.IsValid Then Exit Sub

        ' The location status check runs only when the stlokasi setting equals "1" exactly. Any
        ' other value, including an empty one, skips it.
        If "1".Equals(DRAVANIX.Common.Methods.GetSettingParameter("stlokasi", HisConfiguration.AppId)) Then
            Dim fTransID As String = "1103"
            CommonFunction.cekStatusLokasi(Trim(txtKodeGudang.Text), Trim(ddlLokasi.SelectedItem.Value), Trim(fTransID))
        End If
        ' Authorization is checked against the user group, warehouse and location under the "FM_"
        ' prefix. A refusal shows a message and leaves before anything is written.
        If Not DRAVANIX.Common.Methods.OtorisasiUserGroupGudangLokasi(LoggedOnUserGroupID.Trim(), txtKodeGudang.Text.Trim(), ddlLokasi.SelectedItem.Value.Trim(), "FM_") Then
            CommonFunction.MsgBox(Me, "Anda Tidak Memiliki Otorisasi Untuk Melakukan Transaksi Di Gudang " + lblNamaGudang.Text.Trim() + " dan Lokasi " + ddlLokasi.SelectedItem.Text.Trim())
            Exit Sub
        End If

        Dim noBukti As String = ""
        Dim fLangkah As Integer = 1
        Dim oSetVar As New DRAVANIX.Common.SetVar
        Dim sUnit As String = oSetVar.GetValue("prefixRRD", "FM_").Trim.ToUpper

        Dim ohresepFM As New DRAVANIX.BussinessRules.RawatDarurat.resepHd
        Dim bIsDataExist As Boolean = False

        With ohresepFM
            .Noresep = Trim(txtNoResep.Text)
            .NoBuktiRd = Trim(txtNoBuktiRd.Text)
            .NoBuktiMD = Trim(txtNoBuktiMD.Text)
            ' Existence is looked up with the keys set just above, before a missing number is
            ' generated. The result later decides between Update and Insert.
            bIsDataExist = (.SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0)
            .Tglresep = CommonFunction.CDate(txtTanggal.Text, "dd-MM-yyyy")

            ' A blank number gets a newly generated one, which is written back to the text box.
            ' Posting and the work-list update later read the number from that box, so they use
            ' the new value.
            If Len(Trim(txtNoResep.Text)) = 0 Then
                .Noresep = .GetNewNoResep
                txtNoResep.Text = .Noresep.Value.Trim
            Else
                .Noresep = Trim(txtNoResep.Text)
            End If
            ' The time is built from the first two and last two characters of the input. For
            ' example, "08:30" becomes "0830".
            .Jamresep = Left(txtJam.Text, 2) & Right(txtJam.Text, 2)
            .Shift = Trim(txtShift.Text)
            .Noreg = Trim(txtNoReg.Text)
            .TglReg = CommonFunction.CDate(Trim(txtTglReg.Text), "dd-MM-yyyy")
            .Dokter = Trim(txtKodeDokter.Text)
            .Posting = fPosting
            .Batal = bbatal
            .Lupdate1 = DateTime.Now
            .Updater = LoggedOnUserID
            .KdPMedis = ddlPMedis.SelectedItem.Value
            .Tiperesep = ddlJenisResep.SelectedItem.Value
            .JnJual = ddlJenisPenjualan.SelectedItem.Value
            .nocm = Trim(lblNoRm.Text)
            .kdjmbayar = Trim(lblKdJaminBayar.Text)
            .kdinstansi = Trim(lblKodePerusahaan.Text)
            .Kdgudang = Trim(txtKodeGudang.Text)
            .Tipepasien = ddlJenisPasien.SelectedItem.Value
            .PPn = chkPPn.Checked
            .FPPn = Convert.ToDouble(DRAVANIX.Common.Methods.GetSettingParameter("ppnjual", HisConfiguration.AppId))
            .TipePenjualanResep = ddlTipePenjualanResep.SelectedItem.Value
            .selesai = False

            ' The header is stored before any posting step. A later approval block or failed
            ' posting therefore still leaves the saved header in place.
            If bIsDataExist Then
                .Update()
            Else
                .Insert()
            End If
            If fPosting = True Then

                Dim hist As New DRAVANIX.BussinessRules.History
                hist.nomorRegistrasi = Trim(txtNoReg.Text)
                hist.KdDokter = Trim(txtKodeDokter.Text)
                hist.KdJmBayar = Trim(lblKdJaminBayar.Text)
                hist.nomorBill = ""
                hist.updater = LoggedOnUserID
                hist.tglTransaksi = CommonFunction.CDate(txtTanggal.Text, "dd-MM-yyyy")
                hist.MasukPembayaran = "1".Equals(Methods.GetSettingParameter("mskbyrrd", HisConfiguration.AppId))
                ' Posting stops if any item of this prescription under "RD" still needs approval.
                ' The method returns without posting and without touching the work list.
                If hist.SelectOneNeedApproval(txtNoResep.Text.Trim(), "RD").Rows.Count > 0 Then
                    CommonFunction.MsgBox(Me, "Ada Item Obat yang Butuh Approval terlebih dahulu")
                    hist.Dispose()
                    ohresepFM.Dispose()
                    Exit Sub
                End If
                ' The page is closed for editing only when posting reports success. A failed
                ' posting skips the worklist update below.
                If hist.DoPosting(DRAVANIX.BussinessRules.transType.postingResepRd, Trim(.Noresep.Value)) Then
                    TutupSementara()
                Else
                    hist.Dispose()
                    ohresepFM.Dispose()
                    Exit Sub
                End If
            End If


            Dim oSetVarWorkList As New DRAVANIX.Common.SetVar
            ' The work-list update is skipped entirely unless the IsOrderBecomeWorkList setting
            ' under "RS_" evaluates to true.
            If oSetVarWorkList.GetValue("IsOrderBecomeWorkList", "RS_") Then
                Dim wl As New DRAVANIX.BussinessRules.WorkList
                With wl
                    .NoJO = txtNoJO.Text.Trim
                    .KdLayan = txtKdLayan.Text.Trim
                    .NoTransaksi = txtNoResep.Text.Trim

                    ' A posted save sets status "99" and a plain save sets "01". Void later puts
                    ' the status back to "01".
                    If fPosting Then
                        .KdStatus = "99"
                    Else
                        .KdStatus = "01"
                    End If

                    .Tutup = True
                    ' Only today's date is kept, with the time dropped. A save at 14:05 records
                    ' today at midnight.
                    .TglRealisasi = DateSerial(Year(DateTime.Now), Month(DateTime.Now), Day(DateTime.Now))
                    .UsrUpdate = LoggedOnUserID.Trim
                    ' The validation flag is set only when the status update reports success.
                    ' False is passed here, while void passes True.
                    If .UpdateDTStatusTglRealisasi(False) Then
                        _updateValidasiWorkList(True)
                    End If
                End With
                wl.Dispose()
                wl = Nothing
            End If
        End With

        ohresepFM.Dispose()
        ohresepFM = Nothing

    End Sub

    ''' <summary>
    ''' The checks run in a fixed order: the prescription must be posted, must not be paid, and then
    ''' pass the payment check. Only after all of these does unposting run. Each early exit disposes
    ''' the object it created.
    ''' </summary>
    Private Sub _Void()
        Page.Validate()
        If Not Page.IsValid Then Exit Sub

        Dim ohresepFM As New DRAVANIX.BussinessRules.RawatDarurat.resepHd
        Dim bIsNotPosted As Boolean = ohresepFM.getIsNotPosted(txtNoResep.Text.Trim)
        If bIsNotPosted Then
            CommonFunction.MsgBox(Me, "Maaf anda belum melakukan posting")
            ohresepFM.Dispose()
            Exit Sub
        Else
            ohresepFM.Dispose()

            Dim ORegRD As New DRAVANIX.BussinessRules.RawatDarurat.Registrasi
            Dim bIsSudahBayar As Boolean = ORegRD.IsBayarPosting(txtNoResep.Text.Trim, txtNoReg.Text.Trim)
            If bIsSudahBayar Then
                CommonFunction.MsgBox(Me, "Maaf anda sudah melakukan pembayaran")
                ORegRD.Dispose()
                Exit Sub
            Else
                ORegRD.Dispose()

                ' The sale type and prescription number are checked for existing payments after
                ' the posting and payment checks and before unposting.
                CommonFunction.CheckPaymentResepExist(Trim(ddlJenisPenjualan.SelectedItem.Value), Trim(txtNoResep.Text))

                Dim hist As New DRAVANIX.BussinessRules.History
                With hist
                    .KdDokter = Trim(txtKodeDokter.Text)
                    .KdPenjualan = Trim(ddlJenisPenjualan.SelectedItem.Value)
                    .NobuktiRd = txtNoBuktiRd.Text.Trim
                    ' Nothing after this line runs unless unposting reports success: no work-list
                    ' change and no reload of the record.
                    If .DoUnposting(DRAVANIX.BussinessRules.transType.unpostingResepRd, Trim(txtNoResep.Text)) Then

                        Dim oSetvar As New DRAVANIX.Common.SetVar
                        If oSetvar.GetValue("IsOrderBecomeWorkList", "RS_") Then
                            Dim wl As New DRAVANIX.BussinessRules.WorkList
                            With wl
                                .NoJO = txtNoJO.Text.Trim
                                .KdLayan = txtKdLayan.Text.Trim
                                .NoTransaksi = txtNoResep.Text.Trim

                                ' The work-list row is reopened with status "01" and Tutup set to
                                ' False. Validation is then cleared through
                                ' _updateValidasiWorkList(False), mirroring what save sets.
                                .KdStatus = "01"
                                .Tutup = False
                                .UsrUpdate = LoggedOnUserID.Trim
                                If .UpdateDTStatusTglRealisasi(True) Then
                                    _updateValidasiWorkList(False)
                                End If
                            End With
                            wl.Dispose()
                            wl = Nothing
                        End If

                        ' After unposting, the record is reloaded by setting _noresep and calling
                        ' _Open for the current record. This refreshes the form with the unposted
                        ' state.
                        _noresep = txtNoResep.Text.Trim
                        _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord, "", False)
                    End If

                End With
            End If
        End If

    End Sub

    ''' <summary>
    ''' When the work-list setting is on, the data is read from the work list by NoJO and KdLayan.
    ''' Otherwise it comes from dttransaksiFM by nobukti and noreg. Only the work-list branch
    ''' touches the clinical notes and the sale-type list.
    ''' </summary>
    Private Sub OpenResep()
        Dim oSetVarMedisSetvar As New DRAVANIX.Common.SetVar
        If oSetVarMedisSetvar.GetValue("IsOrderBecomeWorkList", "RS_") Then
            Dim oWL As New DRAVANIX.BussinessRules.WorkList
            With oWL
                .NoJO = txtNoJO.Text.Trim
                .KdLayan = txtKdLayan.Text.Trim
                If .SelectOneDT().Rows.Count > 0 Then
                    txtCatatanklinis.Text = .CatatanKlinis.Trim
                    ' Each panel is shown only when its trimmed text is non-empty.
                    CommonFunction.ShowPanel(pnlTxtCatatanKlinis, (Len(.CatatanKlinis.Trim) > 0))
                    ' The sale-type list changes only when the work list supplies a code.
                    ' Otherwise the current selection stays.
                    If .KdTipeResep.Trim.Length > 0 Then
                        CommonFunction.SelectListItem(ddlTipePenjualanResep, .KdTipeResep.Trim)
                    End If
                    txtResepPasien.Text = .Resep.Trim
                    CommonFunction.ShowPanel(pnlTxtResep, (Len(.Resep.Trim) > 0))
                Else
                    txtCatatanklinis.Text = String.Empty
                    ' When no work-list row is found, the fields are cleared and the sale type
                    ' goes back to the first item.
                    ddlTipePenjualanResep.SelectedIndex = 0
                    txtResepPasien.Text = String.Empty
                    CommonFunction.ShowPanel(pnlTxtCatatanKlinis, False)
                    CommonFunction.ShowPanel(pnlTxtResep, False)
                End If
            End With
            oWL.Dispose()
            oWL = Nothing
        Else
            Dim rd As New DRAVANIX.BussinessRules.dttransaksiFM
            With rd
                .nobukti = txtNoBuktiRd.Text.Trim
                .noreg = txtNoReg.Text.Trim
                If .SelectOneRD().Rows.Count > 0 Then
                    txtResepPasien.Text = .Resep.Value.Trim
                    CommonFunction.ShowPanel(pnlTxtResep, (Len(.Resep.Value.Trim) > 0))
                Else
                    txtResepPasien.Text = String.Empty
                    CommonFunction.ShowPanel(pnlTxtResep, False)
                End If
            End With
            rd.Dispose()
            rd = Nothing
        End If

    End Sub

    ''' <summary>
    ''' The validation flag is updated by NoJO alone, without the KdLayan and NoTransaksi keys that
    ''' the status update also sets.
    ''' </summary>
    Private Sub _updateValidasiWorkList(ByVal Validasi As Boolean)
        Dim oWL As New DRAVANIX.BussinessRules.WorkList
        With oWL
            .NoJO = txtNoJO.Text.Trim
            .Validasi = Validasi
            .UsrUpdate = LoggedOnUserID.Trim
            .UpdateValidasiByNoJO()
        End With
        oWL.Dispose()
        oWL = Nothing
    End Sub

End Class
End Namespace
