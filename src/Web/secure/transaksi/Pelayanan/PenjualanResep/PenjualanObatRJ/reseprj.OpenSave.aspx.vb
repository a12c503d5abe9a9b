' Loads, looks up, deletes and saves the header of an outpatient prescription, moving values
' between a resepHd business object and the page's controls. _Open fills the form from a header
' found by prescription number, or resets it to defaults for a new entry, then sets which controls
' are enabled depending on whether the record is posted. OpenByNobukti finds a header by the
' outpatient proof number first and falls back to the medical-support proof number. _save
' validates the page and checks location authorisation, then inserts or updates the header, can
' post it through History, and can update a work list. Every method works through a fresh resepHd
' instance that it disposes before leaving.
Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.SqlTypes

Imports DRAVANIX.BussinessRules
Imports DRAVANIX.Common
Imports DRAVANIX.Common.Methods
Imports DRAVANIX.Common.TypeConverter
Imports DRAVANIX.Common.Properties

Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.PenjualanObatRJ
Partial Public Class reseprj
    Inherits PageBase

#Region " Controls "
    ''' <summary>
    ''' Caption changes between the outpatient and medical-support proof-number wording, following
    ''' whichever proof box is visible.
    ''' </summary>
    Protected WithEvents lblNoBuktiRj As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Medical-support unit list; it is filled from KdPMedis when a record opens and written back
    ''' to KdPMedis on save.
    ''' </summary>
    Protected WithEvents ddlPMedis As Global.System.Web.UI.WebControls.DropDownList
#End Region

#Region " Private Variable Declaration "
#End Region
#Region " Methods Declaration "

    ''' <summary>
    ''' recStatus is passed straight to SelectOne. When no row comes back and recStatus is not
    ''' CurrentRecord, the form is left untouched; otherwise it is reset for a new entry. Max
    ''' overrides the number typed in txtNoResep. bupdate keeps the current location list from being
    ''' rebuilt.
    ''' </summary>
    Private Sub _Open(ByVal recStatus As DRAVANIXRecStatus, Optional ByVal Max As String = "", Optional ByVal bupdate As Boolean = False)
        Dim fView As New resepHd
        With fView
            ' A Max that is empty or only spaces counts as absent, so the number in the text box
            ' is used.
            If Len(Trim(Max)) = 0 Then
                .Noresep = New SqlString(txtNoResep.Text)
            Else
                .Noresep = New SqlString(Trim(Max))
            End If
            If .SelectOne(recStatus).Rows.Count > 0 Then
                Call initField()

                txtNoJO.Text = .NoJO.Value.Trim()
                OpenResep()

                txtNoBuktiRj.Text = .NobuktiRj.Value.Trim()
                txtNoBuktiMD.Text = .NobuktiMD.Value.Trim
                ' A stored outpatient proof number that is only spaces trims to empty, so the
                ' medical-support box and panel are shown instead.
                If (Len(txtNoBuktiRj.Text.Trim) > 0) Then
                    lblNoBuktiRj.Text = "No. Bukti Rawat Jalan"
                    txtNoBuktiRj.Visible = True
                    txtNoBuktiMD.Visible = False

                    Call ShowPanel(pnlPMedis, False)
                Else
                    lblNoBuktiRj.Text = "No. Bukti Penunjang Medis"
                    txtNoBuktiRj.Visible = False
                    txtNoBuktiMD.Visible = True

                    Call ShowPanel(pnlPMedis, True)
                End If

                txtNoResep.Text = .Noresep.Value
                txtShift.Text = .Shift.Value.Trim()
                txtTanggal.Text = Format(.Tglresep.Value, "dd-MM-yyyy")
                ' Jamresep holds the time as four HHmm characters; "0930" is shown as "09:30", and
                ' _save reverses this.
                txtJam.Text = Left(.Jamresep.Value, 2) & ":" & Right(.Jamresep.Value, 2)
                SelectListItem(ddlJenisResep, Trim(.Tiperesep.Value))

                txtNoReg.Text = .Noreg.Value.Trim()
                _noreg = .Noreg.Value.Trim()
                _OpenRegistrasi()

                txtKodeDokter.Text = .Dokter.Value.Trim()
                Me.txtCatatanklinis.Text = .CatatanKlinis.Value.Trim
                Call ShowPanel(Me.pnlTxtCatatanKlinis, Len(.CatatanKlinis.Value.Trim) > 0)

                _OpenDokter()
                OpenResep()
                SelectListItem(ddlPoliklinik, Trim(.Kdpoli.Value))
                SelectListItem(Me.ddlPMedis, Trim(.KdPMedis.Value))
                SelectListItem(ddlJenisPenjualan, Trim(.JnJual.Value))
                SelectListItem(ddlJenisPasien, Trim(.Tipepasien.Value))
                SelectListItem(ddlTipePenjualanResep, Trim(.TipePenjualanResep.Value))

                ' The company panel shows only when the payer code in the label equals the
                ' configured company payer code.
                If lblKdJaminBayar.Text = Trim(DRAVANIX.Common.HisConfiguration.SetVar_KdJmBayarPerusahaan) Then
                    Call ShowPanel(pnlInstansi, True)
                Else
                    Call ShowPanel(pnlInstansi, False)
                End If

                txtKodeGudang.Text = .Kdgudang.Value.Trim
                _OpenGudang()

                ' During an update the location list keeps its current items and selection instead
                ' of being rebuilt from the warehouse.
                If Not bupdate Then
                    SetDropDownLisToLokasi(ddlLokasi, Trim(txtKodeGudang.Text), False)
                End If

                chkPPn.Checked = .PPn.Value
                lblKetPPn.Text = CStr(.FPPn.Value)
                chkPosting.Checked = .Posting.Value
                ' A posted record becomes read-only here: recalculation and adding rows are
                ' disabled, the first two grid columns are hidden, and the toolbar offers only
                ' Void.
                If chkPosting.Checked Then
                    Me.btnReCalculate.Enabled = False
                    Me.btnAddNewRow.Enabled = False
                    Me.gridResep.Columns(0).Visible = False
                    Me.gridResep.Columns(1).Visible = False


                    Call ShowPanel(pnlPosting, True)
                    With Me.CSSToolbar
                        .VisibleButton(CSSToolbarItem.tidApprove) = False
                        .VisibleButton(CSSToolbarItem.tidSave) = False
                        .VisibleButton(CSSToolbarItem.tidDelete) = False
                        .VisibleButton(CSSToolbarItem.tidVoid) = True
                    End With
                Else
                    btnReCalculate.Enabled = True
                    Me.btnAddNewRow.Enabled = True
                    Me.gridResep.Columns(0).Visible = True
                    Me.gridResep.Columns(1).Visible = True


                    Call ShowPanel(pnlPosting, False)
                    setToolbarVisibleButton()
                End If
            Else
                ' No row was found. Only a CurrentRecord request falls through to clear the form
                ' for a new prescription.
                If recStatus <> DRAVANIXRecStatus.CurrentRecord Then
                    fView.Dispose()
                    Exit Sub
                End If
                txtNoResep.Text = String.Empty
                txtTanggal.Text = Format(Now(), "dd-MM-yyyy")
                txtJam.Text = Format(Now(), "HH:mm")
                ' The current time goes to GetShift as an HHmm integer, so 14:05 becomes 1405.
                txtShift.Text = Trim(GetShift(CInt(Format(Now(), "HHmm"))))
                txtNoReg.Text = String.Empty
                txtTglReg.Text = Format(Now(), "dd-MM-yyyy")
                txtKodeDokter.Text = String.Empty
                lblNamaDokter.Text = String.Empty
                ' New entries start in the warehouse given by the "gdrj" setting.
                txtKodeGudang.Text = GetSettingParameter("gdrj", HisConfiguration.AppId)
                _OpenGudang()

                lbtnNamaPasienInfo.Text = String.Empty
                lblNoRm.Text = String.Empty
                lbtnNamaPasien.Text = String.Empty
                lbtnkdseks.Text = String.Empty
                lbtnAlamat.Text = String.Empty
                lblTelp.Text = String.Empty
                lbtnTglLahir.Text = String.Empty
                lblTipeKunjungan.Text = String.Empty
                lblKdJaminBayar.Text = String.Empty
                lblNmJaminBayar.Text = String.Empty
                lblKodePerusahaan.Text = String.Empty
                lblPerusahaan.Text = String.Empty
                chkPPn.Checked = True
                chkPosting.Checked = False
                lblTotal.Text = "0.00"
                lblTotalSelisih.Text = "0.00"
                lblPPn.Text = "0.00"
                txtHdDiskonRp.Text = "0.00"
                txtHdDiskonPc.Text = "0.00"
                ' The tax rate label comes from the "ppnjual" setting, which is the same setting
                ' _save stores in FPPn.
                lblKetPPn.Text = GetSettingParameter("ppnjual", HisConfiguration.AppId)
                Call initField()
                Call clearAddNewRow()
                setToolbarVisibleButton()
                Me.gridResep.Columns(0).Visible = True
                Me.gridResep.Columns(1).Visible = True

                Call ShowPanel(pnlPosting, False)
                Me.btnReCalculate.Enabled = False
            End If
        End With
        fView.Dispose()
        fView = Nothing
        ' Both branches finish the same way: bind the page, refresh the item grid, and point the
        ' patient banner at the registration and job order now in the form.
        Me.Page.DataBind()
        UpdateViewGridResep()
        Me.PatientBanner.RegistrationNo = Me.txtNoReg.Text.Trim
        Me.PatientBanner.AppID = "RJ_"
        Me.PatientBanner.JobOrderNo = txtNoJO.Text.Trim
        Me.PatientBanner.GetPatientBannerInformation()
    End Sub

    ''' <summary>
    ''' Returns False, and leaves the form as it is, when neither proof number matches a header. On
    ''' a match it fills the registration, the doctor and either the clinic or the medical-support
    ''' unit, and it switches the proof boxes and the label.
    ''' </summary>
    Private Function OpenByNobukti() As Boolean
        Dim fView As New resepHd
        With fView
            .NobuktiRj = New SqlString(txtNoBuktiRj.Text.Trim)
            If .SelectOneByNobukti().Rows.Count > 0 Then
                txtNoBuktiRj.Visible = True
                txtNoBuktiMD.Visible = False

                Me.txtNoBuktiMD.Text = String.Empty
                ' The other proof number and the unit choice are cleared so that _save, which
                ' writes both proof numbers, does not carry a value left over from an earlier
                ' lookup.
                Me.ddlPMedis.SelectedIndex = 0

                Me.lblNoBuktiRj.Text = "No. Bukti Rawat Jalan"
                txtNoReg.Text = .Noreg.Value.Trim()
                txtKodeDokter.Text = .Dokter.Value.Trim()
                Call ShowPanel(Me.pnlPMedis, False)
                SelectListItem(ddlPoliklinik, .Kdpoli.Value.Trim)
            Else
                .NobuktiMD = New SqlString(txtNoBuktiMD.Text.Trim)
                If .SelectOneByNobuktiMD().Rows.Count > 0 Then
                    Me.txtNoBuktiRj.Visible = False
                    ' In this branch the outpatient number is blanked instead, so only the
                    ' medical-support number remains.
                    txtNoBuktiRj.Text = String.Empty
                    txtNoBuktiMD.Visible = True

                    Me.lblNoBuktiRj.Text = "No. Bukti Penunjang Medis"
                    txtNoReg.Text = .Noreg.Value.Trim()
                    txtKodeDokter.Text = .Dokter.Value.Trim()
                    Call ShowPanel(Me.pnlPMedis, True)
                    SelectListItem(ddlPMedis, .KdPMedis.Value.Trim)
                Else
                    fView.Dispose()
                    Return False
                End If

            End If
        End With
        fView.Dispose()
        Return True
    End Function

    ''' <summary>
    ''' Does nothing when no prescription number is shown. The detail rows are removed through
    ''' _deleteAllResep before the header, and the screen is reset only when the header delete
    ''' reports success.
    ''' </summary>
    Private Sub _deleteNoResep()
        If Len(txtNoResep.Text.Trim()) = 0 Then Exit Sub
        _deleteAllResep()
        Dim fView As New resepHd
        With fView
            .Noresep = New SqlString(Trim(txtNoResep.Text))
            If .Delete Then
                Call prepareScreen()
            End If
        End With
        fView.Dispose()
        fView = Nothing
    End Sub

    ''' <summary>
    ''' fPosting is stored as Posting and also triggers posting and the work-list status "99";
    ''' bbatal is stored as Batal.
    ''' </summary>
    Private Sub _save(Optional ByVal fPosting As Boolean = False, Optional ByVal bbatal As Boolean = False,
                      Optional ByVal bupdate As Boolean = False, Optional ByVal bppn As Boolean = False)

        Me.Page.Validate()
        If Not Me.Page.IsValid Then Exit Sub

        ' The closed-location check runs only when the "stlokasi" setting is "1", using the chosen
        ' warehouse, location and code "1004".
        If GetSettingParameter("stlokasi", HisConfiguration.AppId) = "1" Then
            'cek apakah lokasi sudah ditutup
            Call cekStatusLokasi(Trim(txtKodeGudang.Text), Trim(ddlLokasi.SelectedItem.Value), Trim("1004"))
        End If
        ' Without authorisation for this warehouse and location, the user gets a message and
        ' nothing is written.
        If Not OtorisasiUserGroupGudangLokasi(Me.LoggedOnUserGroupID.Trim, Me.txtKodeGudang.Text.Trim, ddlLokasi.SelectedItem.Value.Trim, "FM_") Then
            MsgBox(Me, "Anda Tidak Memiliki Otorisasi Untuk Melakukan Transaksi Di Gudang " & lblNamaGudang.Text.Trim & " dan Lokasi " & ddlLokasi.SelectedItem.Text.Trim)
            Exit Sub
        End If

        Dim sNoResep As String = ""
        Dim iNoUrutHd As Integer = 1

        Dim cVar As New SetVar
        Dim prefix As String = cVar.GetValue("prefixRRJ", "FM_").Trim.ToUpper

        '-- save to header resep
        Dim fView As New resepHd
        Dim result As Boolean = False

        With fView
            .Noresep = New SqlString(Trim(txtNoResep.Text))
            .NobuktiRj = New SqlString(Trim(txtNoBuktiRj.Text))
            .NobuktiMD = New SqlString(Trim(txtNoBuktiMD.Text))
            ' result decides between Update and Insert. It comes from a lookup on the number as it
            ' was typed, before any new number is generated.
            result = (.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0)
            .Tglresep = New SqlDateTime(CommonFunction.CDate(txtTanggal.Text, "dd-MM-yyyy"))
            ' A blank number gets a newly generated one, which is written back to the text box so
            ' the approval check and the work list use it.
            If Len(Trim(txtNoResep.Text)) = 0 Then
                .Noresep = .GetNewNoResep
                txtNoResep.Text = .Noresep.Value.Trim()
            Else
                .Noresep = New SqlString(Trim(txtNoResep.Text))
            End If
            ' "09:30" is stored as "0930": two characters from the left and two from the right,
            ' dropping the colon.
            .Jamresep = New SqlString(Left(txtJam.Text, 2) & Right(txtJam.Text, 2))
            .Shift = New SqlString(Trim(txtShift.Text))
            .NobuktiRj = New SqlString(Trim(txtNoBuktiRj.Text))
            .NobuktiMD = New SqlString(Trim(txtNoBuktiMD.Text))
            .Noreg = New SqlString(Trim(txtNoReg.Text))
            .TglReg = New SqlDateTime(CommonFunction.CDate(Trim(txtTglReg.Text), "dd-MM-yyyy"))
            .Dokter = New SqlString(Trim(txtKodeDokter.Text))
            .Posting = New SqlBoolean(fPosting)
            .Batal = New SqlBoolean(bbatal)
            .Lupdate1 = New SqlDateTime(Date.Now)
            .Updater = New SqlString(Me.LoggedOnUserID)
            .Kdpoli = New SqlString(ddlPoliklinik.SelectedItem.Value)
            .KdPMedis = New SqlString(Me.ddlPMedis.SelectedItem.Value)
            .Tiperesep = New SqlString(ddlJenisResep.SelectedItem.Value)
            .JnJual = New SqlString(ddlJenisPenjualan.SelectedItem.Value)
            .nocm = New SqlString(Trim(Me.lblNoRm.Text))
            .kdjmbayar = New SqlString(Trim(Me.lblKdJaminBayar.Text))
            .kdinstansi = New SqlString(Trim(Me.lblKodePerusahaan.Text))
            .Kdgudang = New SqlString(Trim(Me.txtKodeGudang.Text))
            .Tipepasien = New SqlString(ddlJenisPasien.SelectedItem.Value)
            .PPn = New SqlBoolean(chkPPn.Checked)
            .FPPn = New SqlDouble(Convert.ToDouble(GetSettingParameter("ppnjual", HisConfiguration.AppId)))
            .TipePenjualanResep = New SqlString(Me.ddlTipePenjualanResep.SelectedItem.Value)
            .selesai = New SqlBoolean(False)

            If result Then
                .Update()
            Else
                .Insert()
            End If

            ' Posting happens after the header has been inserted or updated. The approval check
            ' and DoPosting can each end the save early, and then the work-list step is skipped.
            If fPosting Then
                '''' add for history
                Dim fhistory As New History
                fhistory.nomorRegistrasi = Trim(txtNoReg.Text)
                fhistory.KdDokter = Trim(txtKodeDokter.Text)
                fhistory.KdPoli = Trim(ddlPoliklinik.SelectedItem.Value)
                fhistory.KdJmBayar = Trim(lblKdJaminBayar.Text)
                fhistory.nomorBill = ""
                fhistory.updater = Me.LoggedOnUserID
                fhistory.tglTransaksi = CommonFunction.CDate(txtTanggal.Text, "dd-MM-yyyy")
                ' Whether the entry goes to payment depends on the "mskbyrrj" setting being "1".
                fhistory.MasukPembayaran = GetSettingParameter("mskbyrrj", HisConfiguration.AppId) = "1"
                ' If any item of this prescription still needs approval under "RJ", the save stops
                ' with a message and nothing is posted.
                If fhistory.SelectOneNeedApproval(Me.txtNoResep.Text.Trim, "RJ").Rows.Count > 0 Then
                    MsgBox(Me, "Ada Item Obat yang Butuh Approval terlebih dahulu")
                    fhistory.Dispose()
                    fView.Dispose()
                    Exit Sub
                End If

                ' A successful post of type penjualanResepRJ leads to TutupSementara; a failed
                ' post ends the save here.
                If fhistory.DoPosting(transType.penjualanResepRJ, Trim(.Noresep.Value)) Then
                    '-- tutup kunjugnan
                    Call TutupSementara()
                Else
                    fhistory.Dispose()
                    fView.Dispose()
                    Exit Sub
                End If
            End If

            '-- update work list jika diinginkan 
            Dim cvar2 As New SetVar
            ' The work list is updated only when the "IsOrderBecomeWorkList" setting under "RS_"
            ' converts to True. The entry is closed with status "99" when posted or "01"
            ' otherwise.
            If CBool(cvar2.GetValue("IsOrderBecomeWorkList", "RS_")) Then
                Dim fWorkList As New BussinessRules.WorkList
                With fWorkList
                    .NoJO = txtNoJO.Text.Trim
                    .KdLayan = Me.txtKdLayan.Text.Trim
                    .NoTransaksi = txtNoResep.Text.Trim
                    If fPosting Then
                        .KdStatus = "99"
                    Else
                        .KdStatus = "01"
                    End If
                    .Tutup = True
                    ' DateSerial drops the time of day, so the realisation date is today at
                    ' midnight.
                    .TglRealisasi = DateSerial(Year(Date.Now), Month(Date.Now), Day(Date.Now))
                    .UsrUpdate = Me.LoggedOnUserID.Trim
                    ' Work-list validation runs only when the status and date update succeeds.
                    If .UpdateDTStatusTglRealisasi(False) Then
                        Call _updateValidasiWorkList(True)
                    End If
                End With
                fWorkList.Dispose()
                fWorkList = Nothing
            End If
        End With
        fView.Dispose()
        fView = Nothing
    End Sub

#End Region

End Class
End Namespace
