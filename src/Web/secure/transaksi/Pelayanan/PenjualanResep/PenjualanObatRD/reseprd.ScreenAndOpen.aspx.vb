' Drives a pharmacy sales screen that creates, opens, navigates, approves and deletes prescription
' header records held by resepHd, and resets the entry row used to add items. Toolbar clicks are
' dispatched in mdlToolbar_commandBarClick to the save, open, delete and lookup routines. _Open
' fills the header controls from the stored record and turns editing on or off from its Posting
' flag. prepareScreen and clearAddNewRow reset the header and the item-entry row to defaults read
' through GetSettingParameter. The routines share page fields such as _noreg and _kdgudang, so
' ReadQueryString must run before prepareScreen for the registration number from the URL to
' appear.
#Region " Imports "

Imports System.Data.SqlClient
Imports DRAVANIX.Common.HisConfiguration
Imports DRAVANIX.Common.Methods
Imports DRAVANIX.Common.Security
Imports DRAVANIX.SystemFrameWork.QDXMLMan
Imports DRAVANIX.Web.sharedLibs.CommonFunction
Imports DRAVANIX.BussinessRules
Imports DRAVANIX.BussinessRules.RawatDarurat
Imports DRAVANIX.BussinessRules.Pelayanan
Imports DRAVANIX.Web.PageBase
Imports Telerik.Web.UI
Imports System.Data.SqlTypes

#End Region

Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.PenjualanObatRD
    Partial Class reseprd
        Inherits PageBase
#Region "PROCEDURE"
        ''' <summary>
        ''' Print and Void are always hidden here; Save and Approve follow AllowEdit and Delete
        ''' follows AllowDelete for the module. _Open shows Void only on posted records.
        ''' </summary>
        Private Sub setToolbarVisibleButton()
            With CSSToolbar
                .VisibleButton(CSSToolbarItem.tidPrint) = False
                .VisibleButton(CSSToolbarItem.tidVoid) = False
                .VisibleButton(CSSToolbarItem.tidSave) = AllowEdit(MODULE_ID.Trim)
                .VisibleButton(CSSToolbarItem.tidApprove) = AllowEdit(MODULE_ID.Trim)
                .VisibleButton(CSSToolbarItem.tidDelete) = AllowDelete(MODULE_ID.Trim)
            End With
            btnBayar.Enabled = AllowEdit(MODULE_ID)
            btnAddNewRow.Enabled = AllowEdit(MODULE_ID)
        End Sub
#End Region

#Region "Toolbar events"
        ''' <summary>
        ''' Approve, Delete and Save each check IsPosting first, so a record that is already posted
        ''' is never posted, deleted or saved again from this screen.
        ''' </summary>
        Private Sub mdlToolbar_commandBarClick(ByVal sender As Object, ByVal e As CSSToolbarItem) Handles CSSToolbar.CSSToolbarItemClick
            Select Case e
                Case CSSToolbarItem.tidApprove
                    If IsPosting() Then
                        MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa diposting lagi.")
                        TutupSementara()
                    Else
                        ' _post is set to True and passed as the first argument of _save. The Save
                        ' branch below passes False in that position.
                        _post = True
                        _save(_post, False, False, False)
                    End If

                Case CSSToolbarItem.tidVoid
                    _Void()

                Case CSSToolbarItem.tidDelete
                    If IsPosting() Then
                        MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa dihapus.")
                        TutupSementara()
                    Else
                        ' prepareScreen runs here whether or not the delete succeeded.
                        ' _deleteNoResep also calls it itself when Delete returns True.
                        _deleteNoResep()
                        prepareScreen()
                    End If

                Case CSSToolbarItem.tidNew
                    ' ReadQueryString refills the page fields from the URL before prepareScreen
                    ' copies _noreg into the form. OpenByNobukti may replace txtNoReg and
                    ' txtKodeDokter, so registration and doctor details are reopened after it
                    ' returns True.
                    ReadQueryString()
                    prepareScreen()
                    _OpenRegistrasi()
                    If OpenByNobukti() Then
                        _OpenRegistrasi()
                        OpenResep()
                        _OpenDokter()
                    End If

                Case CSSToolbarItem.tidNext
                    ' The entry row is hidden and cleared before moving, so half-typed item data
                    ' is not carried to the neighbouring record.
                    ShowPanel(PanelROPAddNewRow, False)
                    clearAddNewRow()
                    _Open(DRAVANIXRecStatus.NextRecord)

                Case CSSToolbarItem.tidPrevious
                    ShowPanel(PanelROPAddNewRow, False)
                    clearAddNewRow()
                    _Open(DRAVANIXRecStatus.PreviousRecord)

                Case CSSToolbarItem.tidSave
                    If IsPosting() Then
                        MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa disimpan lagi.")
                        ' On a posted record the stored state is reloaded, which drops any edits
                        ' made on screen.
                        _Open(DRAVANIXRecStatus.CurrentRecord)
                    Else
                        _save(False, False, False, False)
                    End If
            End Select
        End Sub

#End Region

#Region "SetStandarDatafield"
        ''' <summary>
        ''' Reads the StdfieldDT entry for field "SATUAN" and the given user code. As a side effect
        ''' it writes the code into AddNewRow_Satuan_code, and it returns the trimmed NmKdUser. The
        ''' lookup must fill both values, because SqlString.Value throws SqlNullValueException on a
        ''' null value.
        ''' </summary>
        Private Function GetSatuanFromSTDFIELDDT(ByVal kdUser As SqlString) As String
            Dim ostd As New DRAVANIX.BussinessRules.StdfieldDT()
            With ostd
                .KdField = New SqlString("SATUAN")
                .KdUser = kdUser
                .SelectOne(DRAVANIXRecStatus.CurrentRecord)
                AddNewRow_Satuan_code.Text = .KdUser.Value.Trim
                Return .NmKdUser.Value.Trim
            End With
        End Function

        ''' <summary>
        ''' Same lookup with field "SATKADAR". It writes into the same AddNewRow_Satuan_code control
        ''' as the unit lookup, so whichever of the two runs last wins.
        ''' </summary>
        Private Function GetSatKadarFromSTDFIELDDT(ByVal kdUser As SqlString) As String
            Dim ostd As New DRAVANIX.BussinessRules.StdfieldDT()
            With ostd
                .KdField = New SqlString("SATKADAR")
                .KdUser = kdUser
                .SelectOne(DRAVANIXRecStatus.CurrentRecord)
                AddNewRow_Satuan_code.Text = .KdUser.Value.Trim
                Return .NmKdUser.Value.Trim
            End With
        End Function
#End Region

#Region "initialize controls & data"
        ''' <summary>
        ''' Each parameter is upper-cased, so a missing key (QueryString returns Nothing) throws
        ''' NullReferenceException; all five keys must be present. The result is True only when "nb"
        ''' is non-blank. Otherwise the function ends without Return and yields False.
        ''' </summary>
        Private Function ReadQueryString() As Boolean
            _nojo = Request.QueryString("no").ToUpper
            _nobukti = Request.QueryString("nb").ToUpper
            _noresep = Request.QueryString("nt").ToUpper
            _kdlayan = Request.QueryString("kl").ToUpper
            _noreg = Request.QueryString("nr").ToUpper
            If Len(Trim(_nobukti)) > 0 Then
                Return True
            End If
        End Function

        Private Sub initField()
            ' The list contents and the default selections both come from setting keys, so the
            ' codes shown depend on configuration and not on this code.
            SetDropDownLisToStdData(ddlJenisPenjualan, GetSettingParameter("fldjnjual", DRAVANIX.Common.HisConfiguration.AppId), False)
            SelectListItem(ddlJenisPenjualan, GetSettingParameter("jnjualrd", DRAVANIX.Common.HisConfiguration.AppId))

            SetDropDownLisToStdData(ddlJenisResep, GetSettingParameter("fldjnrsp", DRAVANIX.Common.HisConfiguration.AppId), False)
            SelectListItem(ddlJenisResep, GetSettingParameter("jnrsp", DRAVANIX.Common.HisConfiguration.AppId))

            SetDropDownLisToStdData(ddlJenisPasien, GetSettingParameter("fldjnpsnrs", DRAVANIX.Common.HisConfiguration.AppId), False)

            SetDropDownLisToStdData(ddlTipePenjualanResep, "TipeResep", True)

            ' ddlJenisPasien receives no explicit selection here, so the test uses whatever item
            ' is selected after binding. _Open decides the same panel from lblKdJaminBayar
            ' instead.
            If ddlJenisPasien.SelectedItem.Value = Trim(SetVar_KdJmBayarPerusahaan) Then
                ShowPanel(pnlInstansi, True)
            Else
                ShowPanel(pnlInstansi, False)
            End If

            LoadPMedis()

        End Sub

        ''' <summary>
        ''' Resets the header to a blank record stamped with the current date and time. Example: at
        ''' 14:05 txtJam shows "14:05" and GetShift receives "1405".
        ''' </summary>
        Private Sub prepareScreen()
            txtNoResep.Text = String.Empty
            txtTanggal.Text = Format(Now, "dd-MM-yyyy")
            txtJam.Text = Format(Now, "HH:mm")
            txtShift.Text = Trim(GetShift(Format(Now, "HHmm")))
            txtNoReg.Text = _noreg.Trim
            txtTglReg.Text = Format(Now, "dd-MM-yyyy")
            ' The setting "gdrd" is used only when _kdgudang is empty, so a warehouse already held
            ' in the field survives a reset.
            If _kdgudang.Trim.Length = 0 Then _kdgudang = GetSettingParameter("gdrd", DRAVANIX.Common.HisConfiguration.AppId)
            txtKodeGudang.Text = Trim(_kdgudang)
            _OpenGudang()
            txtKodeDokter.Text = GetSettingParameter("dokterfm", DRAVANIX.Common.HisConfiguration.AppId)
            _OpenDokter()
            txtResepPasien.Text = String.Empty
            txtStatusPasien.Text = String.Empty
            txtAlergiPasien.Text = String.Empty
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
            lblKetPPn.Text = GetSettingParameter("ppnjual", DRAVANIX.Common.HisConfiguration.AppId)
            txtCatatanklinis.Text = String.Empty

            ' initField must come before clearAddNewRow so that the dropdowns exist.
            ' clearAddNewRow then reads txtKodeGudang, which was set above, and lblKodePerusahaan,
            ' which was cleared above, when it computes UangR.
            initField()
            clearAddNewRow()
            UpdateViewGridResep()
            setToolbarVisibleButton()

            ' This overrides the "jnrsp" default that initField just selected, so a new record
            ' always starts with resep type "003".
            SelectListItem(ddlJenisResep, "003")
            gridResep.Columns(0).Visible = True
            gridResep.Columns(1).Visible = True
            ShowPanel(pnlPosting, False)
            ' The user named by setting "prcctrusr" may always edit price and selisih. Other users
            ' may edit them only when "rubahharga" is "1", and selisih is always locked or
            ' unlocked together with price.
            If Trim(UCase(LoggedOnUserID)) = UCase(GetSettingParameter("prcctrusr", DRAVANIX.Common.HisConfiguration.AppId)) Then
                AddNewRow_txtHarga.ReadOnly = False
                AddNewRow_txtSelisih.ReadOnly = False
            Else
                AddNewRow_txtHarga.ReadOnly = (GetSettingParameter("rubahharga", DRAVANIX.Common.HisConfiguration.AppId) <> "1")
                AddNewRow_txtSelisih.ReadOnly = AddNewRow_txtHarga.ReadOnly
            End If
            btnReCalculate.Enabled = False
            btnBayar.Attributes.Remove("OnClick")

            AddNewRow_ddlKodeKemasanR.Enabled = True
            AddNewRow_txtJumlahO.ReadOnly = False
            AddNewRow_ddlKodeKemasanO.Enabled = True
            AddNewRow_txtAturanPakaiLain.Text = String.Empty

            txtNoBuktiMD.Visible = False
            ShowPanel(pnlPMedis, False)

            chkDiskon.Checked = False

            ' txtNoJO is not cleared in this method, so the banner is built from the reset
            ' registration number and any job order text left on the page.
            PatientBanner.RegistrationNo = txtNoReg.Text.Trim
            PatientBanner.AppID = "RD_"
            PatientBanner.JobOrderNo = txtNoJO.Text.Trim
            PatientBanner.GetPatientBannerInformation()
        End Sub

        ''' <summary>
        ''' Rebuilds the item-entry row. The location list is reloaded for the warehouse in
        ''' txtKodeGudang, so that textbox must already hold the right code. Numeric boxes are set
        ''' to "0.00" (packaging quantity "1.00"), which keeps the CDbl/CDec conversions in
        ''' hitungTotaldt and CekRacikan from failing on empty text.
        ''' </summary>
        Private Sub clearAddNewRow()
            txtCounter.Text = String.Empty
            ddlLokasi.Enabled = True
            ddlLokasi.Items.Clear()
            SetDropDownLisToLokasi(ddlLokasi, txtKodeGudang.Text.Trim, False)
            SelectListItem(ddlLokasi, GetSettingParameter("lkrd", DRAVANIX.Common.HisConfiguration.AppId))
            SetDropDownLisToStdData(AddNewRow_ddlUangR, GetSettingParameter("flduangr", DRAVANIX.Common.HisConfiguration.AppId), False)
            ' UangR depends on the company code, so its value follows whatever lblKodePerusahaan
            ' holds when this runs.
            AddNewRow_lblUangR.Text = GetUangR(AddNewRow_ddlUangR, lblKodePerusahaan.Text)
            chkR.Checked = True

            ShowPanel(PanelPilihResep, False)
            ShowPanel(PanelSubsObat, False)

            ShowPanel(pnlUangR, True)
            ShowPanel(pnlJmlKemasR, True)
            ShowPanel(pnlJmlKemasO, True)
            ddlR.Items.Clear()
            AddNewRow_txtKodeBarang.Enabled = True
            AddNewRow_txtKodeBarang.Text = String.Empty
            AddNewRow_txtSubsBarang.Enabled = True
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
            SetDropDownLisToEmbalace(AddNewRow_ddlKodeKemasanR, True)
            AddNewRow_lblNamaKemasanR.Text = String.Empty
            AddNewRow_lblHargaKemasanR.Text = "0.00"
            AddNewRow_txtJumlahO.Text = "1.00"
            SetDropDownLisToEmbalace(AddNewRow_ddlKodeKemasanO, True)
            SelectListItem(AddNewRow_ddlKodeKemasanO, GetSettingParameter("embalace", DRAVANIX.Common.HisConfiguration.AppId))
            AddNewRow_lblNamaKemasanO.Text = String.Empty
            AddNewRow_lblHargaKemasanO.Text = "0.00"
            AddNewRow_Hasil.Text = "0.00"
            AddNewRow_QtyStock.Text = "0.00"
            lblError.Text = String.Empty
            AddNewRow_TglExpired.Text = String.Empty
            AddNewRow_txtDiskon.Text = "0.00"
            AddNewRow_txtDiskon.ReadOnly = True
            chkDiskon.Checked = False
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
            ' btnAddNewRow follows chkPosting, so callers must set chkPosting before calling this
            ' method. _Open sets the button again on its own afterwards.
            If chkPosting.Checked Then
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

#Region "Retrieve data and copy to controls"
        ''' <summary>
        ''' Reloads registration details first and warehouse details second from the current textbox
        ''' values.
        ''' </summary>
        Private Sub GetKeterangan()
            _OpenRegistrasi()
            _OpenGudang()
        End Sub
#End Region

#Region "Hitung Total"
        ''' <summary>
        ''' Line total = pbulat(qty × price × (1 − disc/100), 50) + pbulat(qty × selisih × (1 −
        ''' disc/100), 50) + both packaging prices + UangR. Example: qty 3, price 1000, selisih 0,
        ''' discount 10 gives 2700, which is passed to pbulat with 50 before the packaging and UangR
        ''' amounts are added. Every input box must hold a number, or the conversions throw
        ''' InvalidCastException.
        ''' </summary>
        Private Sub hitungTotaldt()
            Dim JumlahR As Double
            Dim HargaR As Decimal
            Dim SelisihR As Decimal
            Dim ToPc As Double
            Dim HGR As Double
            Dim HGO As Double
            Dim total As Double
            Dim UangR As Double

            JumlahR = CDbl(AddNewRow_Hasil.Text)
            HargaR = CDec(AddNewRow_txtHarga.Text)
            SelisihR = CDec(AddNewRow_txtSelisih.Text)
            ToPc = CDbl(AddNewRow_txtDiskon.Text)
            HGR = CDbl(AddNewRow_lblHargaKemasanR.Text)
            HGO = CDbl(AddNewRow_lblHargaKemasanO.Text)
            ' UangR is fetched again here instead of read from the label, so a change of company
            ' or dropdown since the last reset is reflected in the total.
            UangR = GetUangR(AddNewRow_ddlUangR, lblKodePerusahaan.Text)

            total = ((pbulat((JumlahR * HargaR * (1 - ToPc / 100)), 50) + pbulat((JumlahR * SelisihR * (1 - ToPc / 100)), 50))) + HGR + HGO + UangR
            AddNewRow_txtTotal.Text = Format(total, "#,##0.00")
            AddNewRow_lblUangR.Text = UangR
        End Sub

        Private Sub hitungTotal()
        End Sub
#End Region

#Region "CekRacikan"
        ''' <summary>
        ''' Returns True when the item is not marked as racikan (chkR unchecked) or when the racikan
        ''' quantity is positive. Example: chkR checked with quantity 0 returns False. Because Or
        ''' does not short-circuit, the quantity is always converted, so a non-numeric value throws
        ''' even when chkR is unchecked.
        ''' </summary>
        Private Function CekRacikan() As Boolean
            Dim JumlahR As Double
            Dim isRacik As Boolean
            Dim isTrue As Boolean = False

            JumlahR = CDbl(AddNewRow_txtJumlahR.Text)
            isRacik = chkR.Checked
            If JumlahR > 0 Or Not isRacik Then
                isTrue = True
            Else
                isTrue = False
            End If
            Return isTrue
        End Function
#End Region

#Region "LoadPMedis"
        Private Sub LoadPMedis()
            SetDropDownLisToPMedis(ddlPMedis, True)
        End Sub

#End Region

#Region "Print Etiket"
        ''' <summary>
        ''' Binds the printer list to rdbEtiket, showing "keterangan" and submitting "nmkduser".
        ''' DataBind runs before Dispose, so the list is filled from the data source before the
        ''' business object is released.
        ''' </summary>
        Private Sub GetEtiketList()
            Dim myDataObject As New DRAVANIX.BussinessRules.stdfield()
            With myDataObject
                rdbEtiket.DataTextField = "keterangan"
                rdbEtiket.DataValueField = "nmkduser"
                rdbEtiket.DataSource = .GetPrinterEtiketList()
                rdbEtiket.DataBind()
            End With
            myDataObject.Dispose()
        End Sub
#End Region

#Region "Open record"
        ''' <summary>
        ''' Max, when non-blank, replaces the number in txtNoResep as the key. recStatus picks the
        ''' current, next or previous record relative to that key. When bupdate is True, the
        ''' location list is not rebuilt, which keeps the current location selection.
        ''' </summary>
        Private Sub _Open(ByVal recStatus As DRAVANIXRecStatus, Optional ByVal Max As String = "", Optional ByVal bupdate As Boolean = False)
            Dim cls As New DRAVANIX.BussinessRules.RawatDarurat.resepHd()
            With cls
                If Len(Trim(Max)) = 0 Then
                    .Noresep = New SqlString(txtNoResep.Text.Trim)
                Else
                    .Noresep = New SqlString(Trim(Max))
                End If

                If .SelectOne(recStatus).Rows.Count > 0 Then
                    ' initField runs before the SelectListItem calls below so the dropdowns hold
                    ' their items when the stored codes are selected.
                    initField()

                    txtNoJO.Text = .NoJO.Value.Trim
                    OpenResep()
                    txtNoBuktiRd.Text = .NoBuktiRd.Value.Trim
                    txtNoResep.Text = .Noresep.Value.Trim
                    txtShift.Text = .Shift.Value.Trim
                    txtTanggal.Text = Format(.Tglresep.Value, "dd-MM-yyyy")
                    ' Jamresep is expected as four characters. For example, "0930" becomes
                    ' "09:30".
                    txtJam.Text = Left(.Jamresep.Value, 2) & ":" & Right(.Jamresep.Value, 2)
                    SelectListItem(ddlJenisResep, Trim(.Tiperesep.Value))
                    txtNoReg.Text = .Noreg.Value.Trim
                    _OpenRegistrasi()
                    txtKodeDokter.Text = .Dokter.Value.Trim
                    txtCatatanklinis.Text = .CatatanKlinis.Value.Trim
                    ShowPanel(pnlTxtCatatanKlinis, Len(.CatatanKlinis.Value.Trim) > 0)
                    _OpenDokter()
                    SelectListItem(ddlJenisPenjualan, Trim(.JnJual.Value))
                    SelectListItem(ddlJenisPasien, Trim(.Tipepasien.Value))
                    SelectListItem(ddlTipePenjualanResep, Trim(.TipePenjualanResep.Value))
                    ' lblKdJaminBayar is filled by _OpenRegistrasi above, so that call must stay
                    ' before this test.
                    If lblKdJaminBayar.Text = Trim(SetVar_KdJmBayarPerusahaan) Then
                        ShowPanel(pnlInstansi, True)
                    Else
                        ShowPanel(pnlInstansi, False)
                    End If
                    txtKodeGudang.Text = .Kdgudang.Value.Trim
                    _OpenGudang()
                    If Not bupdate Then
                        SetDropDownLisToLokasi(ddlLokasi, Trim(txtKodeGudang.Text), False)
                    End If
                    chkPPn.Checked = .PPn.Value
                    lblKetPPn.Text = .FPPn.Value
                    chkPosting.Checked = .Posting.Value

                    ' A posted record is read-only. Recalculate, add-row and the first two grid
                    ' columns are disabled or hidden, and Void replaces Approve, Save and Delete
                    ' on the toolbar.
                    If chkPosting.Checked Then
                        btnReCalculate.Enabled = False
                        btnAddNewRow.Enabled = False
                        gridResep.Columns(0).Visible = False
                        gridResep.Columns(1).Visible = False
                        ShowPanel(pnlPosting, True)
                        With CSSToolbar
                            .VisibleButton(CSSToolbarItem.tidApprove) = False
                            .VisibleButton(CSSToolbarItem.tidSave) = False
                            .VisibleButton(CSSToolbarItem.tidDelete) = False
                            .VisibleButton(CSSToolbarItem.tidVoid) = True
                        End With
                    Else
                        btnReCalculate.Enabled = True
                        btnAddNewRow.Enabled = True
                        gridResep.Columns(0).Visible = True
                        gridResep.Columns(1).Visible = True
                        ShowPanel(pnlPosting, False)
                        setToolbarVisibleButton()
                    End If
                Else
                    ' With Next or Previous and no record in that direction, the screen is left
                    ' untouched and the method returns early, skipping the rebind and the banner
                    ' refresh.
                    If recStatus <> DRAVANIXRecStatus.CurrentRecord Then
                        cls.Dispose()
                        Exit Sub
                    End If

                    ' Only a failed CurrentRecord lookup reaches this point. Unlike prepareScreen,
                    ' it also clears registration and doctor, and it always takes the warehouse
                    ' from "gdrd", ignoring _kdgudang.
                    txtNoResep.Text = String.Empty
                    txtTanggal.Text = Format(Now, "dd-MM-yyyy")
                    txtJam.Text = Format(Now, "HH:mm")
                    txtShift.Text = Trim(GetShift(Format(Now, "HHmm")))
                    txtNoReg.Text = String.Empty
                    txtTglReg.Text = Format(Now, "dd-MM-yyyy")
                    txtKodeDokter.Text = String.Empty
                    lblNamaDokter.Text = String.Empty
                    txtKodeGudang.Text = GetSettingParameter("gdrd", DRAVANIX.Common.HisConfiguration.AppId)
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
                    txtCatatanklinis.Text = String.Empty
                    lblKetPPn.Text = GetSettingParameter("ppnjual", DRAVANIX.Common.HisConfiguration.AppId)

                    initField()
                    clearAddNewRow()
                    UpdateViewGridResep()
                    setToolbarVisibleButton()
                    gridResep.Columns(0).Visible = True
                    gridResep.Columns(1).Visible = True
                    ShowPanel(pnlPosting, False)
                    btnReCalculate.Enabled = False

                End If
            End With
            cls.Dispose()
            ' The page DataBind runs before the grid refresh, and the banner is rebuilt from
            ' whatever registration and job order the branch above left in the textboxes.
            Me.Page.DataBind()
            UpdateViewGridResep()

            PatientBanner.RegistrationNo = txtNoReg.Text.Trim
            PatientBanner.AppID = "RD_"
            PatientBanner.JobOrderNo = txtNoJO.Text.Trim
            PatientBanner.GetPatientBannerInformation()
        End Sub

        ''' <summary>
        ''' Looks up the header first by the emergency proof number in txtNoBuktiRd and, if none
        ''' matches, by the penunjang medis number in txtNoBuktiMD. Only the matching proof field
        ''' stays visible. Returns False when neither matches. It only sets registration and doctor
        ''' text, so the caller reopens their details.
        ''' </summary>
        Private Function OpenByNobukti() As Boolean
            Dim cls As New DRAVANIX.BussinessRules.RawatDarurat.resepHd()
            With cls
                ' prepareScreen does not clear txtNoBuktiRd or txtNoBuktiMD, so the lookup uses
                ' whatever the page still holds.
                .NoBuktiRd = New SqlString(txtNoBuktiRd.Text.Trim)
                If .SelectOneByNobukti().Rows.Count > 0 Then
                    txtNoBuktiRd.Visible = True
                    txtNoBuktiMD.Visible = False
                    txtNoBuktiMD.Text = String.Empty
                    ddlPMedis.SelectedIndex = 0
                    lblNoBuktiRD.Text = "No. Bukti Rawat Darurat"
                    txtNoReg.Text = .Noreg.Value.Trim
                    txtKodeDokter.Text = .Dokter.Value.Trim
                Else
                    .NoBuktiMD = New SqlString(txtNoBuktiMD.Text.Trim)
                    If .SelectOneByNobuktiMD().Rows.Count > 0 Then
                        txtNoBuktiRd.Visible = False
                        txtNoBuktiRd.Text = String.Empty
                        txtNoBuktiMD.Visible = True
                        lblNoBuktiRD.Text = "No. Bukti Penunjang Medis"
                        txtNoReg.Text = .Noreg.Value.Trim
                        txtKodeDokter.Text = .Dokter.Value.Trim
                        ShowPanel(pnlPMedis, True)
                        SelectListItem(ddlPMedis, .KdPMedis.Value.Trim)
                    Else
                        cls.Dispose()
                        Return False
                    End If
                End If
                cls.Dispose()
                Return True
            End With
        End Function

        ''' <summary>
        ''' Does nothing when no prescription number is shown. Detail rows are removed through
        ''' _deleteAllResep before the header row with the same number. The screen is reset only
        ''' when the header delete reports success.
        ''' </summary>
        Private Sub _deleteNoResep()
            If Len(txtNoResep.Text.Trim) = 0 Then
                Return
            End If
            _deleteAllResep()
            Dim cls As New DRAVANIX.BussinessRules.RawatDarurat.resepHd
            With cls
                .Noresep = New SqlString(Trim(txtNoResep.Text))
                If .Delete() Then
                    prepareScreen()
                End If
            End With
            cls.Dispose()
        End Sub


#End Region
    End Class
End Namespace
