' Runs the outpatient prescription sale screen: one toolbar handler sends Save, Approve, Delete,
' New and record navigation to the right step, and Approve, Delete and Save each check IsPosting
' first so an approved transaction cannot be saved, posted or deleted again. prepareScreen resets
' the header and then calls initField and clearAddNewRow, which rebuild the dropdowns and empty
' the item-entry row. hitungTotaldt prices one item line from the entry controls. ReadQueryString
' loads the order, receipt, prescription, service and registration keys into fields that later
' steps use. OpenResep and _updateValidasiWorkList read and update either the work list or the
' transaction record.
#Region " Imports "

Imports System.Data.SqlTypes
Imports DRAVANIX.Common.TableNames
Imports DRAVANIX.Common
Imports DRAVANIX.Medinfras.Common
Imports DRAVANIX.BussinessRules
Imports DRAVANIX.SystemFrameWork

#End Region
Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.PenjualanObatRJ
Partial Public Class reseprj
    Inherits PageBase
#Region " Member Variables "
    ''' <summary>
    ''' Set only by the Approve branch, and then passed as the first argument to _save; nothing in
    ''' this file sets it back to False.
    ''' </summary>
    Private _post As Boolean

#End Region

#Region " Controls "
    Protected WithEvents txtNoResep As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtShift As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTanggal As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtJam As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNoJO As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtKdLayan As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCatatanklinis As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNoBuktiMD As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents pnlPMedis As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents AddNewRow_txtAturanPakaiLain As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents PatientBanner As Global.DRAVANIX.PatientBanner
    Protected WithEvents pnlTxtResep As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents pnlTxtCatatanKlinis As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents rdbEtiket As Global.System.Web.UI.WebControls.RadioButtonList
#End Region

#Region " TransactionHeader "
    ''' <summary>
    ''' Recalculates the stored prices for the prescription in txtNoResep, stamping the current time
    ''' and the upper-cased user ID. The current record is reloaded only when ReCalculatePriceRJ
    ''' returns True, so the screen shows the new totals; if it fails, the screen is left as it was.
    ''' </summary>
    Private Sub btnReCalculate_Clicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReCalculate.Click
        Dim br As New HitungHargaResep
        With br
            .NoResep = New SqlString(Trim(txtNoResep.Text))
            .Lupdate1 = New SqlDateTime(DateTime.Now)
            .Updater = New SqlString(UCase(Trim(LoggedOnUserID)))

            If .ReCalculatePriceRJ() Then
                _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord, "", False)
            End If
        End With
        br.Dispose()
        br = Nothing

    End Sub

    ''' <summary>
    ''' When the chosen payer type equals the configured company payer code, the company panel is
    ''' shown and rfvInstansi is pointed at lblKodePerusahaan so a company becomes required;
    ''' otherwise the panel is hidden and the validator's target is emptied.
    ''' </summary>
    Private Sub ddlJenisPasien_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlJenisPasien.SelectedIndexChanged
        If ddlJenisPasien.SelectedItem.Value = Trim(HisConfiguration.SetVar_KdJmBayarPerusahaan) Then
            CommonFunction.ShowPanel(pnlInstansi, True)
            rfvInstansi.ControlToValidate = "lblKodePerusahaan"
        Else
            CommonFunction.ShowPanel(pnlInstansi, False)
            rfvInstansi.ControlToValidate = ""
        End If

        ' Cleared in both branches so a company picked under an earlier payer type does not carry
        ' over.
        lblKodePerusahaan.Text = String.Empty
        lblPerusahaan.Text = String.Empty

    End Sub

    ''' <summary>
    ''' Print and Void are always hidden here; Approve, Save and Delete appear only when AllowEdit
    ''' grants the current module.
    ''' </summary>
    Private Sub setToolbarVisibleButton()
        With CSSToolbar
            .VisibleButton(CSSToolbarItem.tidPrint) = False
            .VisibleButton(CSSToolbarItem.tidVoid) = False
            .VisibleButton(CSSToolbarItem.tidApprove) = AllowEdit(MODULE_ID.Trim)
            .VisibleButton(CSSToolbarItem.tidSave) = AllowEdit(MODULE_ID.Trim)
            .VisibleButton(CSSToolbarItem.tidDelete) = AllowEdit(MODULE_ID.Trim)
        End With
    End Sub

#End Region

#Region " ToolbarPanel "
    ''' <summary>
    ''' Approve, Delete and Save all call IsPosting first. If the record is already posted, Approve
    ''' and Delete show a message and call TutupSementara, while Save reloads the current record
    ''' instead. Void does something only when the record is posted, and then hands off to
    ''' btnUnposting_Click.
    ''' </summary>
    Private Sub mdlToolbar_commandBarClick(ByVal sender As Object, ByVal e As CSSToolbarItem) Handles CSSToolbar.CSSToolbarItemClick
        Select Case e
            Case CSSToolbarItem.tidApprove
                Dim x As Boolean
                x = IsPosting()
                If x Then
                    CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa diposting lagi.")
                    TutupSementara()
                    Exit Sub
                Else
                    _post = True
                    ' Approve saves with the post flag set to True; the Save branch below passes
                    ' False for the same argument.
                    _save(_post, False, False, False)
                End If
            Case CSSToolbarItem.tidDelete

                Dim x As Boolean

                x = IsPosting()

                If x Then
                    CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa dihapus.")
                    TutupSementara()
                    Exit Sub

                Else

                    ' After the delete, prepareScreen blanks the header and the entry row so the
                    ' deleted prescription no longer shows.
                    _deleteNoResep()
                    prepareScreen()

                End If

            Case CSSToolbarItem.tidNew
                CommonFunction.ShowPanel(PanelROPAddNewRow, False)
                ' The query string is read again before the reset so the order, registration and
                ' warehouse-related keys are restored for the new transaction.
                ReadQueryString()
                prepareScreen()

            Case CSSToolbarItem.tidNext
                CommonFunction.ShowPanel(PanelROPAddNewRow, False)
                ' The entry row is cleared before moving, so an item that was half typed is not
                ' left beside a different record.
                clearAddNewRow()
                _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.NextRecord, "", False)
            Case CSSToolbarItem.tidPrevious
                CommonFunction.ShowPanel(PanelROPAddNewRow, False)
                clearAddNewRow()
                _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.PreviousRecord, "", False)
            Case CSSToolbarItem.tidSave
                Dim x As Boolean

                x = IsPosting()
                If x Then
                    CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa disimpan lagi.")
                    _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord, "", False)
                    Exit Sub
                Else
                    _save(False, False, False, False)
                End If
            Case CSSToolbarItem.tidVoid
                Dim x As Boolean
                x = IsPosting()
                If x = True Then
                    btnUnposting_Click(Nothing, Nothing)
                    Exit Sub
                End If
        End Select
    End Sub

#End Region

#Region " Properties Function "
    ''' <summary>
    ''' Looks up the SATUAN standard-field entry for the given user code and returns its trimmed
    ''' name. As a side effect it writes the looked-up code into AddNewRow_Satuan_code.
    ''' </summary>
    Private Function GetSatuanFromSTDFIELDDT(ByVal kdUser As SqlString) As String
        Dim ostd As New StdfieldDT()
        With ostd
            .KdField = New SqlString("SATUAN")
            .KdUser = kdUser

            .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
            AddNewRow_Satuan_code.Text = .KdUser.Value.Trim
            GetSatuanFromSTDFIELDDT = .NmKdUser.Value.Trim
        End With
        ostd.Dispose()
    End Function
    ''' <summary>
    ''' Same lookup under the SATKADAR field. It also writes into AddNewRow_Satuan_code, so
    ''' whichever of the two lookups runs last decides that box.
    ''' </summary>
    Private Function GetSatKadarFromSTDFIELDDT(ByVal kdUser As SqlString) As String
        Dim ostd As New StdfieldDT()
        With ostd
            .KdField = New SqlString("SATKADAR")
            .KdUser = kdUser

            .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
            AddNewRow_Satuan_code.Text = .KdUser.Value.Trim
            GetSatKadarFromSTDFIELDDT = .NmKdUser.Value.Trim
        End With
        ostd.Dispose()
    End Function
    ''' <summary>
    ''' Each of the five keys must be present in the URL, because ToUpper is called directly on
    ''' every value. Returns True only when the receipt number ("nb") is not blank after trimming.
    ''' </summary>
    Private Function ReadQueryString() As Boolean
        _nojo = Request.QueryString("no").ToUpper
        _nobukti = Request.QueryString("nb").ToUpper
        _noresep = Request.QueryString("nt").ToUpper
        _kdlayan = Request.QueryString("kl").ToUpper
        _noreg = Request.QueryString("nr").ToUpper

        Return Len(Trim(_nobukti)) > 0
    End Function
#End Region

#Region " PrepareScreen "

    ''' <summary>
    ''' Fills the sale-type, prescription-type, recipe-type and patient-type lists, using field
    ''' codes taken from setting parameters, and preselects their defaults. The company panel
    ''' follows the first patient-type selection, using the same rule as
    ''' ddlJenisPasien_SelectedIndexChanged, but the validator and the company labels are left
    ''' untouched here.
    ''' </summary>
    Private Sub initField()
        CommonFunction.SetDropDownLisToStdData(ddlJenisPenjualan, GetSettingParameter("fldjnjual", AppID), False)
        CommonFunction.SelectListItem(ddlJenisPenjualan, GetSettingParameter("jnjualrj", AppID))
        CommonFunction.SetDropDownLisToStdData(ddlJenisResep, GetSettingParameter("fldjnrsp", AppID), False)
        CommonFunction.SelectListItem(ddlJenisResep, GetSettingParameter("jnrsp", AppID))

        CommonFunction.SetDropDownLisToStdData(ddlTipePenjualanResep, "TipeResep", True)
        CommonFunction.SetDropDownLisToStdData(ddlJenisPasien, GetSettingParameter("fldjnpsnrs", AppID), False)

        If ddlJenisPasien.SelectedItem.Value = Trim(HisConfiguration.SetVar_KdJmBayarPerusahaan) Then
            CommonFunction.ShowPanel(pnlInstansi, True)
        Else
            CommonFunction.ShowPanel(pnlInstansi, False)
        End If

        LoadPoliklinik()
        LoadPMedis()

    End Sub
    ''' <summary>
    ''' Resets the header for a new entry. The warehouse falls back to the "gdrj" setting only when
    ''' _kdgudang is blank, so a warehouse already held is kept.
    ''' </summary>
    Private Sub prepareScreen()


        txtNoResep.Text = String.Empty
        txtTanggal.Text = Format(Now, "dd-MM-yyyy")
        txtJam.Text = Format(Now, "HH:mm")
        ' The shift comes from the clock as HHmm; at 14:05, for example, GetShift receives "1405".
        txtShift.Text = Trim(CommonFunction.GetShift(Format(Now, "HHmm")))
        txtTglReg.Text = Format(Now(), "dd-MM-yyyy")
        If _kdgudang.Trim.Length = 0 Then
            _kdgudang = GetSettingParameter("gdrj", AppID)
        End If

        ' Must be set before clearAddNewRow runs, because that method builds the location list
        ' from txtKodeGudang.
        txtKodeGudang.Text = Trim(_kdgudang)

        _OpenGudang()
        _OpenRegistrasi()
        chkPPn.Checked = True
        chkPosting.Checked = False
        lblTotal.Text = "0.00"
        lblTotalSelisih.Text = "0.00"
        lblPPn.Text = "0.00"
        txtHdDiskonRp.Text = "0.00"
        txtHdDiskonPc.Text = "0.00"
        lblKetPPn.Text = GetSettingParameter("ppnjual", AppID)
        txtCatatanklinis.Text = String.Empty
        CommonFunction.ShowPanel(pnlTxtCatatanKlinis, False)

        ' initField runs before clearAddNewRow, so the item's dispensing-fee lookup sees a company
        ' label that is already set for the current patient type.
        initField()
        clearAddNewRow()
        UpdateViewGridResep()
        setToolbarVisibleButton()
        ' Runs after initField, so "003" overrides the default prescription type that initField
        ' chose from the "jnrsp" setting.
        CommonFunction.SelectListItem(ddlJenisResep, "003")
        gridResep.Columns(0).Visible = True
        gridResep.Columns(1).Visible = True
        CommonFunction.ShowPanel(pnlPosting, False)
        ' The user named in the "prcctrusr" setting (compared case-insensitively) can always edit
        ' price and difference. Other users can edit them only when "rubahharga" is "1", and the
        ' difference box always follows the price box.
        If UCase(Trim(LoggedOnUserID)) = UCase(DRAVANIX.Common.Methods.GetSettingParameter("prcctrusr", DRAVANIX.Common.HisConfiguration.AppId)) Then
            AddNewRow_txtHarga.ReadOnly = False
            AddNewRow_txtSelisih.ReadOnly = False
        Else
            AddNewRow_txtHarga.ReadOnly = Not (GetSettingParameter("rubahharga", AppID) = "1")
            AddNewRow_txtSelisih.ReadOnly = AddNewRow_txtHarga.ReadOnly
        End If

        btnReCalculate.Enabled = False
        btnBayar.Attributes.Remove("OnClick")

        AddNewRow_ddlKodeKemasanR.Enabled = True
        AddNewRow_txtJumlahO.ReadOnly = False
        AddNewRow_ddlKodeKemasanO.Enabled = True
        txtNoBuktiMD.Visible = False

        CommonFunction.ShowPanel(pnlPMedis, False)
        chkdiskon.Checked = False

        '---Patient Banner---
        PatientBanner.RegistrationNo = _noreg.Trim
        ' Filled last, using _noreg and whatever txtNoJO holds at this point, since this method
        ' does not clear txtNoJO.
        PatientBanner.AppID = "RJ_"
        PatientBanner.JobOrderNo = txtNoJO.Text.Trim
        PatientBanner.GetPatientBannerInformation()
    End Sub

    ''' <summary>
    ''' Returns every item-entry control to its default: non-stock off, compounded on, quantity
    ''' 0.00, one outer package, and the default wrapping from the "embalace" setting.
    ''' </summary>
    Private Sub clearAddNewRow()
        txtCounter.Text = String.Empty
        ddlLokasi.Enabled = True
        ddlLokasi.Items.Clear()
        ' Items are cleared first so the location list holds only the locations of the current
        ' warehouse, with the "lkrj" setting preselected.
        CommonFunction.SetDropDownLisToLokasi(ddlLokasi, txtKodeGudang.Text.Trim, False)
        CommonFunction.SelectListItem(ddlLokasi, GetSettingParameter("lkrj", AppID))
        CommonFunction.SetDropDownLisToStdData(AddNewRow_ddlUangR, GetSettingParameter("flduangr", AppID), False)
        ' The dispensing fee depends on the selected fee item and the current company code.
        AddNewRow_lblUangR.Text = CommonFunction.GetUangR(AddNewRow_ddlUangR, lblKodePerusahaan.Text)
        chkR.Checked = True
        CommonFunction.ShowPanel(PanelPilihResep, False)
        CommonFunction.ShowPanel(PanelSubsObat, False)
        CommonFunction.ShowPanel(pnlUangR, True)
        CommonFunction.ShowPanel(pnlJmlKemasR, True)
        CommonFunction.ShowPanel(pnlJmlKemasO, True)
        ddlR.Items.Clear()
        AddNewRow_txtKodeBarang.Enabled = True
        AddNewRow_txtKodeBarang.Text = String.Empty
        AddNewRow_txtSubsBarang.Text = String.Empty
        chkNonStock.Checked = False
        chkJamin.Enabled = False
        chkJamin.Checked = False
        AddNewRow_lblNamaBarang.Text = String.Empty
        lblKadar.Text = "0"
        lblKdSatuan.Text = String.Empty
        lblSatuanKc.Text = String.Empty
        lblPotong.Text = "0"
        lblLabel.Text = String.Empty
        AddNewRow_rbtnSatuan.Enabled = True
        AddNewRow_rbtnKadar.Enabled = True
        AddNewRow_rbtnSatuan.Checked = True
        AddNewRow_rbtnKadar.Checked = False
        AddNewRow_txtJumlahObat.Text = "0.00"
        AddNewRow_Satuan.Text = String.Empty
        AddNewRow_Satuan_code.Text = String.Empty
        AddNewRow_txtJumlahR.Text = "0.00"
        lblErrorJmlR.Text = String.Empty
        CommonFunction.SetDropDownLisToEmbalace(AddNewRow_ddlKodeKemasanR, True)
        AddNewRow_lblNamaKemasanR.Text = String.Empty
        AddNewRow_lblHargaKemasanR.Text = "0.00"
        AddNewRow_txtJumlahO.Text = "1.00"
        CommonFunction.SetDropDownLisToEmbalace(AddNewRow_ddlKodeKemasanO, True)
        CommonFunction.SelectListItem(AddNewRow_ddlKodeKemasanO, GetSettingParameter("embalace", AppID))
        AddNewRow_lblNamaKemasanO.Text = String.Empty
        AddNewRow_lblHargaKemasanO.Text = "0.00"
        AddNewRow_Hasil.Text = "0.00"
        AddNewRow_QtyStock.Text = "0.00"
        lblError.Text = String.Empty
        AddNewRow_TglExpired.Text = String.Empty
        AddNewRow_txtDiskon.Text = "0.00"
        AddNewRow_txtDiskon.ReadOnly = False
        chkdiskon.Checked = False
        AddNewRow_txtHarga.Text = "0.00"
        AddNewRow_txtSelisih.Text = "0.00"
        AddNewRow_chkCito.Checked = False
        AddNewRow_txtTotal.Text = "0.00"
        AddNewRow_txtAturanPakai.Text = String.Empty
        AddNewRow_lblAturanPakai.Text = String.Empty
        AddNewRow_txtQtyDitagih.Text = "0.00"
        AddNewRow_txtHpr.Text = "0.00"
        AddNewRow_txtHargaDsr.Text = "0.00"
        AddNewRow_txtMarkUp.Text = "0.00"
        AddNewRow_txtCoverage.Text = "0.00"
        ' Adding rows is disabled while the posted checkbox is ticked.
        If chkPosting.Checked = True Then
            btnAddNewRow.Enabled = False
        Else
            btnAddNewRow.Enabled = True
        End If
        AddNewRow_ddlKodeKemasanR.Enabled = True
        AddNewRow_txtJumlahO.ReadOnly = False
        AddNewRow_ddlKodeKemasanO.Enabled = True
        AddNewRow_txtAturanPakaiLain.Text = String.Empty


    End Sub

#End Region

#Region " DataBinding "



    ''' <summary>
    ''' Reloads the registration and warehouse descriptions, in the reverse order to prepareScreen.
    ''' </summary>
    Private Sub GetKeterangan()
        _OpenRegistrasi()
        _OpenGudang()

    End Sub

#End Region

#Region " DataSaving "
    ''' <summary>
    ''' Every text and label read here must hold numeric text, because the values go straight
    ''' through CDbl and CDec.
    ''' </summary>
    Private Sub hitungTotaldt()
        Dim QtyKcl As Double
        Dim Harga, Selisih As Decimal
        Dim Diskon As Double
        Dim HrgKemasR, HrgKemasO, uangR, HargaR As Double

        QtyKcl = CDbl(AddNewRow_Hasil.Text)
        Harga = CDec(AddNewRow_txtHarga.Text)
        Selisih = CDec(AddNewRow_txtSelisih.Text)
        Diskon = CDbl(AddNewRow_txtDiskon.Text)
        HrgKemasR = CDbl(AddNewRow_lblHargaKemasanR.Text)
        HrgKemasO = CDbl(AddNewRow_lblHargaKemasanO.Text)
        uangR = CommonFunction.GetUangR(AddNewRow_ddlUangR, lblKodePerusahaan.Text)
        ' Price and difference are each discounted, then passed separately through pbulat with 50.
        ' For example, 10 units at 1,000 with a 10% discount gives pbulat(9000, 50), plus
        ' pbulat(0, 50) when the difference is 0.
        HargaR = CommonFunction.pbulat((QtyKcl * CDbl(Harga)) * (1 - (Diskon / 100)), 50) + CommonFunction.pbulat((QtyKcl * CDbl(Selisih)) * (1 - (Diskon / 100)), 50)

        ' Package charges and the fee are added after the rounding, so with a 500 compound package
        ' the line becomes pbulat(9000, 50) + pbulat(0, 50) + 500.
        HargaR = HargaR + HrgKemasR + HrgKemasO + uangR

        AddNewRow_txtTotal.Text = Format(HargaR, "#,##0.00")
        AddNewRow_lblUangR.Text = uangR
    End Sub


    Private Sub hitungTotal()
    End Sub

    ''' <summary>
    ''' Returns True when the item is not compounded (chkR unticked), or when the compound quantity
    ''' is above zero. A ticked chkR with 0.00 gives False.
    ''' </summary>
    Private Function CekRacikan() As Boolean
        Dim jmlR As Double
        Dim racikan As Boolean
        Dim hasilCek As Boolean

        jmlR = CDbl(AddNewRow_txtJumlahR.Text)
        racikan = chkR.Checked

        hasilCek = False

        If jmlR > 0 Or racikan = False Then
            hasilCek = True
        Else
            hasilCek = False
        End If

        Return hasilCek
    End Function

    ''' <summary>
    ''' Binds the label-printer options: each item shows "keterangan" and carries "nmkduser" as its
    ''' value.
    ''' </summary>
    Private Sub GetEtiketList()
        Dim br As New stdfield()
        With br
            rdbEtiket.DataTextField = "keterangan"
            rdbEtiket.DataValueField = "nmkduser"
            rdbEtiket.DataSource = .GetPrinterEtiketList
            rdbEtiket.DataBind()
        End With
        br.Dispose()
        br = Nothing
    End Sub

    ''' <summary>
    ''' The "IsOrderBecomeWorkList" setting for "RS_" chooses the source: the work list, looked up
    ''' by order number and service code, or the outpatient transaction, looked up by receipt and
    ''' registration number.
    ''' </summary>
    Private Sub OpenResep()
        With New SetVar()
            If .GetValue("IsOrderBecomeWorkList", "RS_") Then
                Dim brWorkList As New BussinessRules.WorkList
                With brWorkList
                    .NoJO = txtNoJO.Text.Trim
                    .KdLayan = txtKdLayan.Text.Trim
                    If .SelectOneDT.Rows.Count > 0 Then
                        txtCatatanklinis.Text = .CatatanKlinis.Trim
                        CommonFunction.ShowPanel(pnlTxtCatatanKlinis, Len(.CatatanKlinis.Trim) > 0)

                        ' The prescription type is changed only when the work list has one;
                        ' otherwise the current selection stays.
                        If .KdTipeResep.Trim.Length > 0 Then
                            CommonFunction.SelectListItem(ddlTipePenjualanResep, .KdTipeResep.Trim)
                        End If

                        txtResepPasien.Text = .Resep.Trim
                        CommonFunction.ShowPanel(pnlTxtResep, Len(.Resep.Trim) > 0)
                    Else
                        ' With no work-list row, the note and the prescription text are emptied,
                        ' the type goes back to the first item, and both panels are hidden.
                        txtCatatanklinis.Text = String.Empty
                        ddlTipePenjualanResep.SelectedIndex = 0

                        txtResepPasien.Text = String.Empty
                        CommonFunction.ShowPanel(pnlTxtResep, False)
                        CommonFunction.ShowPanel(pnlTxtCatatanKlinis, False)
                    End If
                End With
                brWorkList.Dispose()
                brWorkList = Nothing
            Else
                Dim brTransaksi As New dttransaksiFM()
                With brTransaksi
                    .nobukti = New SqlString(txtNoBuktiRj.Text.Trim)
                    .noreg = New SqlString(txtNoReg.Text.Trim)
                    ' This branch loads only the prescription text, so the clinical note and its
                    ' panel keep their earlier state.
                    If .SelectOneRJ.Rows.Count > 0 Then
                        txtResepPasien.Text = .Resep.Value.Trim
                        CommonFunction.ShowPanel(pnlTxtResep, Len(.Resep.Value.Trim) > 0)

                    Else
                        txtResepPasien.Text = String.Empty
                        CommonFunction.ShowPanel(pnlTxtResep, False)
                    End If
                End With
                brTransaksi.Dispose()
                brTransaksi = Nothing
            End If
        End With
    End Sub

    ''' <summary>
    ''' Writes the validation flag for the work-list entry that has the order number in txtNoJO,
    ''' recording the current user as the updater.
    ''' </summary>
    Private Sub _updateValidasiWorkList(ByVal Validasi As Boolean)
        Dim br As New BussinessRules.WorkList
        With br
            .NoJO = txtNoJO.Text.Trim
            .Validasi = Validasi
            .UsrUpdate = LoggedOnUserID.Trim
            .UpdateValidasiByNoJO()
        End With
        br.Dispose()
        br = Nothing
    End Sub

#End Region

End Class
End Namespace
