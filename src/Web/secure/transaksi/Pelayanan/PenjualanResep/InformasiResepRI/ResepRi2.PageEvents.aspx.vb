' Checks module access on every request and, on the first request only, sets up the toolbar,
' panels and client-side lookup dialogs; every later postback is routed from text boxes, lists,
' check boxes and grid commands to helper methods of the class. The query string decides whether
' the header boxes are filled and, through _jnfilter, which dialog the lbtnNoResep link opens.
' PanelROPAddNewRow is shared by the add and edit paths: the grid's _AddNewRow command opens it
' empty, Edit fills it from the clicked row, btnAddNewRow recomputes and calls AddNewResep, and
' btnDone hides and clears it. Opening a record from txtNoResep, from txtNoBuktiResep or after
' unposting each runs _Open, then _initToolbarAfterOpen, then UpdateViewGridResep, in that order.
#Region "Custom Imports"
Imports DRAVANIX.Common
Imports DRAVANIX.BussinessRules
Imports System.Data.SqlTypes
Imports System.Web.UI.WebControls
#End Region

Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.InformasiResepRI
    Partial Class ResepRi2
        Inherits PageBase
#Region "Page Events"

        ''' <summary>
        ''' A denied check throws instead of redirecting, so the request ends before any control is
        ''' touched and no handler below runs.
        ''' </summary>
        Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

            ' The access check runs on every request, postbacks included.
            Dim canAccess As Boolean = Me(MODULE_ID)
            If Not canAccess Then
                ' The message holds <br/> tags, so it reads as separate lines only where the
                ' exception text is rendered as HTML.
                Throw New Exception("ACCESS DENIED<br/>You might not have permission to view this directory or page.<br/>" + _
                                    "If you believe you should be able to view this directory or page, " + _
                                    "please contact your System Administrator.")
            End If

            ' The setup below runs once per visit; postbacks skip it and reach the event handlers
            ' with control state carried over from the previous request.
            If Not IsPostBack Then

                CSSToolbar.UserGroupID = LoggedOnUserGroupID
                CSSToolbar.MenuID = MODULE_ID.Trim

                setToolbarVisibleButton()

                ' Both panels start hidden; PanelROPAddNewRow is shown only by the grid's
                ' _AddNewRow and Edit commands, and PanelPilihResep only by the unchecked chkR
                ' paths.
                CommonFunction.ShowPanel(PanelROPAddNewRow, False)
                CommonFunction.ShowPanel(PanelPilihResep, False)
                Dim canOpen As Boolean = ReadQueryString()
                prepareScreen()
                ' setToolbarVisibleButton runs a second time here, so the final button state
                ' reflects whatever ReadQueryString and prepareScreen changed.
                setToolbarVisibleButton()
                ' When canOpen is False the header boxes stay empty and none of the lookup links
                ' gets its OnClick script.
                If canOpen Then
                    txtTanggal.Text = _tgl.Trim
                    txtNoReg.Text = _noreg.Trim
                    txtNoResep.Text = _noresep.Trim

                    ' _jnfilter picks the dialog and its second argument: "tgl" passes txtTanggal,
                    ' "reg" passes txtNoReg, "rsp" passes txtNoResep itself, and any other value,
                    ' empty included, opens ShowDialogResepRInap with only the target id. Each
                    ' argument is read with getElementById in the browser at click time, not fixed
                    ' when the page is rendered.
                    Select Case _jnfilter
                        Case "tgl"
                            lbtnNoResep.Attributes.Add("OnClick", "ShowDialogResepRI_ByTanggal('" & txtNoResep.ClientID & "'," & _
                                                       " document.getElementById('" & txtTanggal.ClientID & "').value);")
                        Case "reg"
                            lbtnNoResep.Attributes.Add("OnClick", "ShowDialogResepRI('" & txtNoResep.ClientID & "'," & _
                                                       " document.getElementById('" & txtNoReg.ClientID & "').value);")
                            ' For "reg" the registration is also loaded at once, the same call
                            ' txtNoReg_TextChanged makes.
                            _OpenRegistrasiRI()
                        Case "rsp"
                            lbtnNoResep.Attributes.Add("OnClick", "ShowDialogResepRI_PerResep('" & txtNoResep.ClientID & "'," & _
                                                       " document.getElementById('" & txtNoResep.ClientID & "').value);")
                            ' For "rsp" the whole open sequence of txtNoResep_TextChanged runs
                            ' immediately; that handler uses neither argument, so Nothing is
                            ' passed for both.
                            txtNoResep_TextChanged(Nothing, Nothing)
                        Case Else
                            lbtnNoResep.Attributes.Add("OnClick", "ShowDialogResepRInap('" & txtNoResep.ClientID & "');")
                    End Select
                    ' Set for every filter type; it passes txtNoResep's live value as the second
                    ' argument.
                    lbtnNoBuktiResep.Attributes.Add("OnClick", "ShowDialogResepFM_All('" & txtNoBuktiResep.ClientID & "'," & _
                                               " document.getElementById('" & txtNoResep.ClientID & "').value);")

                    ' These lookups get only the client id of their target box, with no second
                    ' value.
                    lbtnKodeInstansi.Attributes.Add("OnClick", "ShowDialogPerusahaan('" & lblKodePerusahaan.ClientID & "');")
                    lbtnDokter.Attributes.Add("OnClick", "ShowDialogDokter('" & txtKodeDokter.ClientID & "');")
                    lbtnKodeGudang.Attributes.Add("OnClick", "ShowDialogGudang('" & txtKodeGudang.ClientID & "');")
                    ' sDlgBrgByGL also reads txtKodeGudang and the selected ddlLokasi value in the
                    ' browser, so the item lookup follows whatever is chosen at click time.
                    lbtnKodeBarang.Attributes.Add("OnClick", "sDlgBrgByGL('" & AddNewRow_txtKodeBarang.ClientID & "',document.getElementById('" & txtKodeGudang.ClientID & "').value,document.getElementById('" & ddlLokasi.ClientID & "').value);")
                    lbtnAturanPakai.Attributes.Add("OnClick", "ShowDialogAturan('" & AddNewRow_txtAturanPakai.ClientID & "');")
                    ' Returning the result of checksubmit() lets that script cancel the postback
                    ' by returning false.
                    btnAddNewRow.Attributes.Add("OnClick", "return checksubmit();")

                Else
                End If

            End If

        End Sub

        ''' <summary>
        ''' Wired to lblKodePerusahaan, the control whose client id the ShowDialogPerusahaan link
        ''' passes; _OpenInstansi gets it together with lblPerusahaan.
        ''' </summary>
        Private Sub txtKodeInstansi_TextChanged(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles lblKodePerusahaan.TextChanged
            _OpenInstansi(lblKodePerusahaan, lblPerusahaan)
        End Sub

        ''' <summary>
        ''' Both radio buttons share this handler, but it fires only for user changes; code that
        ''' sets Checked, as in Edit, must call CekSatuan itself.
        ''' </summary>
        Private Sub rbtnTipe_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddNewRow_rbtnSatuan.CheckedChanged, AddNewRow_rbtnKadar.CheckedChanged
            CekSatuan()
        End Sub

        ''' <summary>
        ''' Same order as btnAddNewRow_Click: HitungHasil first, then hitungTotaldt.
        ''' </summary>
        Private Sub AddNewRow_txtJumlahObat_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddNewRow_txtJumlahObat.TextChanged
            HitungHasil()
            hitungTotaldt()
        End Sub

        ''' <summary>
        ''' Calls _HitungEmbalaceR directly, without the FM_ setting lookup that
        ''' AddNewRow_ddlKodeKemasanR_SelectedIndexChanged does before choosing a routine.
        ''' </summary>
        Private Sub AddNewRow_txtJumlahR_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddNewRow_txtJumlahR.TextChanged
            _HitungEmbalaceR()
        End Sub

        ''' <summary>
        ''' Only the O packaging price is recomputed; totals are left as they are.
        ''' </summary>
        Private Sub AddNewRow_txtJumlahO_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddNewRow_txtJumlahO.TextChanged
            _HitungEmbalaceO()
        End Sub

        ''' <summary>
        ''' ItemCreated runs whenever grid rows are built, postbacks included, so the confirm script
        ''' is attached again each time; header, footer and other row types are skipped, as are rows
        ''' with no __ibtnDelete control.
        ''' </summary>
        Private Sub gridResep_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridResep.ItemCreated
            Select Case e.Item.ItemType
                Case ListItemType.Item, ListItemType.AlternatingItem
                    Dim imgDeleteButton As ImageButton = CType(e.Item.FindControl("__ibtnDelete"), ImageButton)
                    If Not imgDeleteButton Is Nothing Then
                        ' The return value of dlgDeleteRecordInGrid decides whether the delete
                        ' postback goes ahead.
                        imgDeleteButton.Attributes.Add("OnClick", "javascript:return dlgDeleteRecordInGrid();")
                    End If
            End Select
        End Sub

        Private Sub txtNoResep_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNoResep.TextChanged
            ' txtNoBuktiResep is set before _Open is called; assigning Text in code does not raise
            ' txtNoBuktiResep_TextChanged, so the open sequence runs only once.
            txtNoBuktiResep.Text = _OpenNomorfmUtama()
            _Open(DRAVANIXRecStatus.CurrentRecord, "", False)
            _initToolbarAfterOpen()
            UpdateViewGridResep()
        End Sub

        Private Sub txtNoBuktiResep_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNoBuktiResep.TextChanged
            ' Same sequence as txtNoResep_TextChanged without the number refresh, so the number in
            ' txtNoBuktiResep is kept as entered.
            _Open(DRAVANIXRecStatus.CurrentRecord, "", False)
            _initToolbarAfterOpen()
            UpdateViewGridResep()
        End Sub

        Private Sub txtKodeGudang_TextChanged(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles txtKodeGudang.TextChanged
            _OpenGudang()
            ' The location list is rebuilt from the trimmed code after _OpenGudang, so it follows
            ' the current txtKodeGudang value.
            CommonFunction.SetDropDownLisToLokasi(ddlLokasi, txtKodeGudang.Text.Trim, False)
        End Sub

        Private Sub ddlLokasi_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlLokasi.SelectedIndexChanged
            ' SelectedItem is read without a null check, so ddlLokasi must have a selection
            ' whenever it posts back; the item and warehouse codes go in untrimmed.
            AddNewRow_QtyStock.Text = CommonFunction.StockText(AddNewRow_txtKodeBarang.Text, txtKodeGudang.Text, ddlLokasi.SelectedItem.Value)
        End Sub

        Private Sub AddNewRow_txtKodeBarang_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddNewRow_txtKodeBarang.TextChanged
            ' An empty code skips the lookup and resets the entry fields to defaults: the Satuan
            ' radio checked and both radios enabled, numeric boxes to "0.00", lblKadar and
            ' lblPotong to "0".
            If Len(AddNewRow_txtKodeBarang.Text) > 0 Then
                ' Passes True as the second argument regardless of chkJamin, unlike the chkJamin
                ' and chkCito handlers, which pass its current state and False as the last
                ' argument.
                _OpenItem(DRAVANIXRecStatus.CurrentRecord, True, AddNewRow_chkCito.Checked, True)
            Else
                With Me
                    .AddNewRow_lblNamaBarang.Text = String.Empty                    'Nama barang
                    .lblKadar.Text = "0"                                            'Kadar
                    .lblKdSatuan.Text = String.Empty
                    .lblSatuanKc.Text = String.Empty                                'Satuan Kcl
                    .lblPotong.Text = "0"                                           'lblPotong
                    .AddNewRow_rbtnSatuan.Enabled = True                          'rbtn Satuan 
                    .AddNewRow_rbtnKadar.Enabled = True                           'rbtn Kadar
                    .AddNewRow_rbtnSatuan.Checked = True                          'rbtn Satuan 
                    .AddNewRow_rbtnKadar.Checked = False                          'rbtn Kadar
                    .AddNewRow_txtJumlahObat.Text = "0.00"                       'Jumlah Obat
                    .AddNewRow_txtJumlahR.Enabled = True
                    .AddNewRow_txtJumlahR.Text = "0.00"
                    .AddNewRow_Satuan.Text = String.Empty
                    .AddNewRow_txtDiskon.Text = "0.00"                            'diskon
                    .AddNewRow_txtHarga.Text = "0.00"
                    .AddNewRow_txtSelisih.Text = "0.00"
                    .AddNewRow_txtJumlahR.Text = "0.00"
                    .AddNewRow_Hasil.Text = "0.00"
                    .AddNewRow_txtTotal.Text = "0.00"
                    .AddNewRow_txtHpr.Text = "0.00"
                    .AddNewRow_txtHargaDsr.Text = "0.00"
                    .AddNewRow_txtMarkUp.Text = "0.00"
                    .AddNewRow_txtCoverage.Text = "0.00"
                End With
            End If
        End Sub

        Private Sub gridResep_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles gridResep.ItemCommand
            ' Debug.WriteLine is compiled only into builds with DEBUG defined, so this has no
            ' effect in release builds.
            Debug.WriteLine(e.CommandName)
            ' All labels are declared up front, but each branch looks up only the controls it uses
            ' from e.Item.
            Dim _lblKodeItem, _lblCounter, _lblAturan, _lblExpired, _lblNamaItem, _lblSatuanObat, _lblHasil, _lblDiskon, _lblEmbalaceR, _lblKodeKemasanR, _lblEmbalaceO, _lblKodeKemasanO, _lblHarga, _lblQtySatuan, _lblQtyResep, _lblQtyKemasO, _lblQtyDitagih, _lblIkutObat, _lblTipe, _lblKdUangR, _lblSelisih, _lblSubTotal, _lblHpr, _lblHargaDsr, _lblMarkUp, _lblCoverage As System.Web.UI.WebControls.Label
            Dim _lblLokasi As Label
            Dim _chkResep, _chkJamin, _chkKurang As CheckBox
            Select Case e.CommandName
                Case "_AddNewRow"
                    ' Validation gates the _AddNewRow command; when the page is invalid the panel
                    ' stays hidden and nothing is cleared.
                    Me.Page.Validate()
                    If Not Me.Page.IsValid Then
                        Exit Sub
                    End If
                    CommonFunction.ShowPanel(PanelROPAddNewRow, True)
                    clearAddNewRow()
                Case "__delete"
                    _lblKodeItem = CType(e.Item.FindControl("_lblKodeItem"), System.Web.UI.WebControls.Label)

                    ' The row's DataKeys entry, found by ItemIndex, must be a Guid or the cast
                    ' throws; txtCounter is set before _deleteResep runs, while the item code is
                    ' passed as the argument. If _lblKodeItem is missing, txtCounter is still
                    ' changed but nothing is deleted.
                    txtCounter.Text = CType(gridResep.DataKeys(CType(e.Item.ItemIndex, Integer)), Guid).ToString

                    If Not _lblKodeItem Is Nothing Then
                        _deleteResep(_lblKodeItem.Text)
                    End If

                Case "Edit"
                    ' Clearing first keeps fields that are not filled from the row from holding
                    ' values of an earlier edit.
                    clearAddNewRow()
                    CommonFunction.ShowPanel(PanelROPAddNewRow, True)
                    ' The controls found here are used below without null checks, so the item
                    ' template must contain them; _lblKdUangR is read only when chkR is checked
                    ' and _lblIkutObat only when it is not.
                    _lblCounter = CType(e.Item.FindControl("_lblCounter"), System.Web.UI.WebControls.Label)
                    _lblLokasi = CType(e.Item.FindControl("_lblLokasi"), Label)
                    _chkResep = CType(e.Item.FindControl("_chkResep"), CheckBox)
                    _lblTipe = CType(e.Item.FindControl("_lblTipe"), Label)
                    _lblKodeItem = CType(e.Item.FindControl("_lblKodeItem"), System.Web.UI.WebControls.Label)
                    _lblExpired = CType(e.Item.FindControl("_lblExpired"), System.Web.UI.WebControls.Label)
                    _lblNamaItem = CType(e.Item.FindControl("_lblNamaItem"), System.Web.UI.WebControls.Label)
                    _lblQtySatuan = CType(e.Item.FindControl("_lblQtySatuan"), System.Web.UI.WebControls.Label)
                    _lblSatuanObat = CType(e.Item.FindControl("_lblSatuanObat"), System.Web.UI.WebControls.Label)
                    _lblQtyResep = CType(e.Item.FindControl("_lblQtyResep"), System.Web.UI.WebControls.Label)
                    _lblHasil = CType(e.Item.FindControl("_lblHasil"), System.Web.UI.WebControls.Label)
                    _lblDiskon = CType(e.Item.FindControl("_lblDiskon"), System.Web.UI.WebControls.Label)
                    _lblHarga = CType(e.Item.FindControl("_lblHarga"), System.Web.UI.WebControls.Label)
                    _lblSelisih = CType(e.Item.FindControl("_lblSelisih"), System.Web.UI.WebControls.Label)
                    _lblSubTotal = CType(e.Item.FindControl("_lblSubTotal"), System.Web.UI.WebControls.Label)
                    _lblEmbalaceR = CType(e.Item.FindControl("_lblEmbalaceR"), System.Web.UI.WebControls.Label)
                    _lblKodeKemasanR = CType(e.Item.FindControl("_lblKodeKemasanR"), System.Web.UI.WebControls.Label)
                    _lblQtyKemasO = CType(e.Item.FindControl("_lblQtyKemasO"), System.Web.UI.WebControls.Label)
                    _lblEmbalaceO = CType(e.Item.FindControl("_lblEmbalaceO"), System.Web.UI.WebControls.Label)
                    _lblKodeKemasanO = CType(e.Item.FindControl("_lblKodeKemasanO"), System.Web.UI.WebControls.Label)
                    _lblAturan = CType(e.Item.FindControl("_lblAturan"), System.Web.UI.WebControls.Label)
                    _lblQtyDitagih = CType(e.Item.FindControl("_lblQtyDitagih"), System.Web.UI.WebControls.Label)
                    _lblIkutObat = CType(e.Item.FindControl("_lblIkutObat"), System.Web.UI.WebControls.Label)
                    _chkJamin = CType(e.Item.FindControl("_chkJamin"), CheckBox)
                    _chkKurang = CType(e.Item.FindControl("_chkKurang"), CheckBox)
                    _lblKdUangR = CType(e.Item.FindControl("_lblKdUangR"), System.Web.UI.WebControls.Label)
                    _lblHpr = CType(e.Item.FindControl("_lblHpr"), System.Web.UI.WebControls.Label)
                    _lblHargaDsr = CType(e.Item.FindControl("_lblHargaDsr"), System.Web.UI.WebControls.Label)
                    _lblMarkUp = CType(e.Item.FindControl("_lblMarkUp"), System.Web.UI.WebControls.Label)
                    _lblCoverage = CType(e.Item.FindControl("_lblCoverage"), System.Web.UI.WebControls.Label)

                    txtCounter.Text = Trim(_lblCounter.Text)
                    CommonFunction.SelectListItem(ddlLokasi, Trim(_lblLokasi.Text))
                    chkR.Checked = _chkResep.Checked
                    ' Repeats the panel layout of chkR_CheckedChanged, which does not fire when
                    ' Checked is set in code, but restores the row's saved choices instead of
                    ' defaults. Checked: AddNewRow_ddlUangR is filled from the "flduangr" setting,
                    ' the row's code is selected and AddNewRow_lblUangR is set from GetUangRBbs.
                    ' Unchecked: ddlR is filled for the current txtNoResep and the row's
                    ' _lblIkutObat value is selected.
                    If chkR.Checked = True Then
                        CommonFunction.ShowPanel(PanelPilihResep, False)
                        CommonFunction.ShowPanel(pnlUangR, True)
                        CommonFunction.ShowPanel(pnlJmlKemasR, True)
                        CommonFunction.ShowPanel(pnlJmlKemasO, True)
                        ddlR.Items.Clear()
                        CommonFunction.SetDropDownLisToStdData(AddNewRow_ddlUangR, Trim(Methods.GetSettingParameter("flduangr", HisConfiguration.AppId)), False)
                        CommonFunction.SelectListItem(AddNewRow_ddlUangR, Trim(_lblKdUangR.Text))
                        AddNewRow_lblUangR.Text = CStr(CommonFunction.GetUangRBbs(AddNewRow_ddlUangR))
                    Else
                        CommonFunction.ShowPanel(PanelPilihResep, True)
                        CommonFunction.ShowPanel(pnlUangR, False)
                        CommonFunction.ShowPanel(pnlJmlKemasR, True)
                        CommonFunction.ShowPanel(pnlJmlKemasO, True)
                        AddNewRow_ddlUangR.Items.Clear()
                        CommonFunction.SetDropDownLisToResepRI(ddlR, Trim(txtNoResep.Text), False)

                        ' The row value is upper-cased before it is matched against ddlR.
                        CommonFunction.SelectListItem(ddlR, Trim(_lblIkutObat.Text.ToUpper))
                    End If
                    ' "1" selects Satuan and "2" selects Kadar; any other value leaves the radios
                    ' as clearAddNewRow set them.
                    If _lblTipe.Text = "1" Then
                        AddNewRow_rbtnSatuan.Checked = True
                        AddNewRow_rbtnKadar.Checked = False
                    ElseIf _lblTipe.Text = "2" Then
                        AddNewRow_rbtnSatuan.Checked = False
                        AddNewRow_rbtnKadar.Checked = True
                    End If
                    ' Location and item code are locked during an edit; assigning the code does
                    ' not raise its TextChanged, so _OpenItem does not run and the row's stored
                    ' prices stay in the boxes.
                    ddlLokasi.Enabled = False
                    AddNewRow_txtKodeBarang.Enabled = False
                    AddNewRow_txtKodeBarang.Text = Trim(_lblKodeItem.Text)
                    ' The item record is read only for its Label; when no row matches, lblLabel is
                    ' emptied. The object is disposed right after use.
                    Dim Obat As New inventoryItem
                    With Obat
                        .KdBarang = Trim(_lblKodeItem.Text)
                        If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                            lblLabel.Text = Trim(.Label.Value.Trim)
                        Else
                            lblLabel.Text = String.Empty
                        End If
                    End With
                    Obat.Dispose()
                    Obat = Nothing

                    AddNewRow_TglExpired.Text = Trim(_lblExpired.Text)
                    AddNewRow_lblNamaBarang.Text = Trim(_lblNamaItem.Text)
                    ' Runs after the item code is set and before the quantity boxes are filled
                    ' from the row.
                    _KadarObat(Trim(AddNewRow_txtKodeBarang.Text))
                    AddNewRow_txtJumlahObat.Text = Trim(_lblQtySatuan.Text)                                  'Jumlah Obat
                    AddNewRow_Satuan.Text = Trim(_lblSatuanObat.Text)
                    AddNewRow_txtJumlahR.Text = Trim(_lblQtyResep.Text)
                    AddNewRow_Hasil.Text = Trim(_lblHasil.Text)
                    AddNewRow_txtDiskon.Text = Trim(_lblDiskon.Text)
                    AddNewRow_txtHarga.Text = Trim(_lblHarga.Text)
                    AddNewRow_txtSelisih.Text = Trim(_lblSelisih.Text)
                    AddNewRow_txtTotal.Text = Trim(_lblSubTotal.Text)
                    ' Both packaging lists are refilled before the row's codes are selected; their
                    ' SelectedIndexChanged handlers do not fire from code, so the price labels
                    ' take the row's stored values rather than recalculated ones.
                    CommonFunction.SetDropDownLisToEmbalace(AddNewRow_ddlKodeKemasanR, True)
                    CommonFunction.SelectListItem(AddNewRow_ddlKodeKemasanR, Trim(_lblKodeKemasanR.Text))
                    CommonFunction.SetDropDownLisToEmbalace(AddNewRow_ddlKodeKemasanO, True)
                    CommonFunction.SelectListItem(AddNewRow_ddlKodeKemasanO, Trim(_lblKodeKemasanO.Text))
                    AddNewRow_txtJumlahO.Text = Trim(_lblQtyKemasO.Text)
                    AddNewRow_lblHargaKemasanR.Text = Trim(_lblEmbalaceR.Text)
                    AddNewRow_lblHargaKemasanO.Text = Trim(_lblEmbalaceO.Text)
                    AddNewRow_txtAturanPakai.Text = Trim(_lblAturan.Text)
                    ' Called by hand because assigning Text does not raise TextChanged.
                    AddNewRow_txtAturanPakai_TextChanged(Nothing, Nothing)
                    AddNewRow_txtQtyDitagih.Text = Trim(_lblQtyDitagih.Text)
                    AddNewRow_txtHpr.Text = Trim(_lblHpr.Text)
                    AddNewRow_txtHargaDsr.Text = Trim(_lblHargaDsr.Text)
                    AddNewRow_txtMarkUp.Text = Trim(_lblMarkUp.Text)
                    AddNewRow_txtCoverage.Text = Trim(_lblCoverage.Text)
                    ' chkJamin is enabled only when Jamin returns True for the company code and
                    ' item; otherwise it is forced unchecked whatever the row stored.
                    If Jamin(Trim(lblKodePerusahaan.Text), Trim(AddNewRow_txtKodeBarang.Text)) Then
                        chkJamin.Enabled = True
                        chkJamin.Checked = _chkJamin.Checked
                    Else
                        chkJamin.Enabled = False
                        chkJamin.Checked = False
                    End If
                    ' Runs last so it sees the final radio state and item fields.
                    CekSatuan()
            End Select

        End Sub

        Private Sub btnAddNewRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddNewRow.Click
            Page.Validate()
            If Not Page.IsValid Then
                Exit Sub
            End If
            ' Both packaging prices and then both totals are recomputed from the current inputs
            ' just before saving, in the same order as the individual handlers.
            AddNewRow_ddlKodeKemasanR_SelectedIndexChanged(sender, e)
            AddNewRow_ddlKodeKemasanO_SelectedIndexChanged(sender, e)

            HitungHasil()
            hitungTotaldt()

            If Not chkNonStock.Checked Then
                ' Unless chkNonStock is ticked, stock is checked for the trimmed item, warehouse
                ' and location with the Hasil quantity; the result is not used here, so any effect
                ' on the save comes from cekStock itself.
                CommonFunction.cekStock(Trim(AddNewRow_txtKodeBarang.Text), Trim(txtKodeGudang.Text), Trim(ddlLokasi.SelectedItem.Value), CDbl(AddNewRow_Hasil.Text))
            End If

            If Not chkR.Checked Then
                ' With chkR unchecked, a zero quantity stops the save with a message: "0.00" gives
                ' CDbl 0 and exits, while "2.00" clears lblErrorJmlR and goes on. CDbl throws on
                ' text it cannot parse, such as an empty box.
                If CDbl(Trim(AddNewRow_txtJumlahR.Text)) = 0 Then
                    lblErrorJmlR.Text = "Jumlah Resep harus lebih dari Nol dan sama dengan obat pokoknya !"
                    Exit Sub
                Else
                    lblErrorJmlR.Text = String.Empty
                End If
            End If

            AddNewResep(False)
        End Sub

        Private Sub btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDone.Click
            ' Hides the entry panel and clears it, so the next add or edit starts from defaults.
            CommonFunction.ShowPanel(PanelROPAddNewRow, False)
            clearAddNewRow()
        End Sub

        Private Sub txtNoReg_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNoReg.TextChanged
            _OpenRegistrasiRI()
        End Sub

        Private Sub txtKodeDokter_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKodeDokter.TextChanged
            _OpenDokter()
        End Sub

        Private Sub chkR_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkR.CheckedChanged
            ' Checked: the O packaging code is preselected from the "embalace" setting, ddlR is
            ' emptied, AddNewRow_ddlUangR is filled from "flduangr", quantities become R "0.00"
            ' and O "1.00", the aturan box is emptied and made editable, and the packaging
            ' controls are unlocked.
            If chkR.Checked = True Then
                CommonFunction.ShowPanel(PanelPilihResep, False)
                CommonFunction.ShowPanel(pnlUangR, True)
                CommonFunction.ShowPanel(pnlJmlKemasR, True)
                CommonFunction.ShowPanel(pnlJmlKemasO, True)
                CommonFunction.SelectListItem(AddNewRow_ddlKodeKemasanO, Methods.GetSettingParameter("embalace", HisConfiguration.AppId))
                ddlR.Items.Clear()
                CommonFunction.SetDropDownLisToStdData(AddNewRow_ddlUangR, Trim(Methods.GetSettingParameter("flduangr", HisConfiguration.AppId)), False)
                AddNewRow_txtJumlahR.Text = "0.00"
                AddNewRow_txtJumlahO.Text = "1.00"
                hitungTotaldt()
                AddNewRow_txtAturanPakai.ReadOnly = False
                AddNewRow_txtAturanPakai.Text = String.Empty
                AddNewRow_txtAturanPakai_TextChanged(Nothing, Nothing)
                AddNewRow_ddlKodeKemasanR.Enabled = True
                AddNewRow_txtJumlahO.ReadOnly = False
                AddNewRow_ddlKodeKemasanO.Enabled = True
            Else
                ' Unchecked: the packaging controls are locked, AddNewRow_ddlUangR is emptied and
                ' ddlR is reloaded; when it has entries, the O quantity becomes "1.00" and the
                ' quantity and aturan of the entry ddlR selects are copied in.
                CommonFunction.ShowPanel(PanelPilihResep, True)
                CommonFunction.ShowPanel(pnlUangR, False)
                CommonFunction.ShowPanel(pnlJmlKemasR, True)
                CommonFunction.ShowPanel(pnlJmlKemasO, True)
                CommonFunction.SelectListItem(AddNewRow_ddlKodeKemasanO, String.Empty)
                AddNewRow_ddlKodeKemasanR.Enabled = False
                AddNewRow_txtJumlahO.ReadOnly = True
                AddNewRow_ddlKodeKemasanO.Enabled = False
                AddNewRow_ddlUangR.Items.Clear()
                loadPilihResep()
                ' An empty ddlR leaves no line to pick, so chkR is ticked again and the user gets
                ' the checked-state defaults.
                If ddlR.Items.Count > 0 Then
                    AddNewRow_txtJumlahO.Text = "1.00"
                    hitungTotaldt()
                    ddlR_SelectedIndexChanged(Nothing, Nothing)
                Else
                    ' Setting Checked in code does not rerun this handler, so it is called again
                    ' to restore the panels, locks and lists of a chkR line.
                    chkR.Checked = True
                    chkR_CheckedChanged(sender, e)
                    ' Leaving here keeps the ReadOnly = False set by the call above from being
                    ' overwritten below.
                    Exit Sub
                End If
                AddNewRow_txtAturanPakai.ReadOnly = True
            End If
        End Sub

        Private Sub AddNewRow_txtQtyDitagih_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddNewRow_txtQtyDitagih.TextChanged
        End Sub

        Private Sub AddNewRow_txtDiskon_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddNewRow_txtDiskon.TextChanged
        End Sub

        Private Sub AddNewRow_txtHarga_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddNewRow_txtHarga.TextChanged
            ' A price edit recomputes only the total; HitungHasil is not rerun.
            hitungTotaldt()
        End Sub

        Private Sub AddNewRow_txtSelisih_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddNewRow_txtSelisih.TextChanged
            ' Same as a price edit: only hitungTotaldt runs.
            hitungTotaldt()
        End Sub

        Private Sub AddNewRow_ddlKodeKemasanR_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddNewRow_ddlKodeKemasanR.SelectedIndexChanged
            ' An empty list clears the name and sets the price to "0.00". Otherwise the price
            ' routine depends on the company code: only a trimmed SetVar value of "1" for that
            ' code with prefix "FM_" uses _HitungEmbalaceRAsKes; a null value, any other value or
            ' an empty company code uses _HitungEmbalaceR.
            If Not IsNothing(AddNewRow_ddlKodeKemasanR.SelectedItem) Then
                _OpenKemasan(AddNewRow_ddlKodeKemasanR, AddNewRow_lblNamaKemasanR)
                Dim kodePerusahaan As String = lblKodePerusahaan.Text.Trim
                If kodePerusahaan.Trim <> String.Empty Then
                    Dim setvarPrefix As New SetVar
                    Dim prefix As String = "FM_"
                    setvarPrefix.GetValue(kodePerusahaan, prefix)
                    ' GetValue is called on the instance, but the result is read from the shared
                    ' SetVar.nilai, so GetValue must store it there.
                    If SetVar.nilai.IsNull Then
                        _HitungEmbalaceR()
                    Else
                        If SetVar.nilai.Value.Trim = "1" Then
                            _HitungEmbalaceRAsKes()
                        Else
                            _HitungEmbalaceR()
                        End If
                    End If
                Else
                    _HitungEmbalaceR()
                End If
            Else
                AddNewRow_lblNamaKemasanR.Text = String.Empty
                AddNewRow_lblHargaKemasanR.Text = "0.00"
            End If
        End Sub

        Private Sub AddNewRow_ddlKodeKemasanO_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddNewRow_ddlKodeKemasanO.SelectedIndexChanged
            ' Unlike the R list, the O price has no company-dependent routine.
            If Not IsNothing(AddNewRow_ddlKodeKemasanO.SelectedItem) Then
                _OpenKemasan(AddNewRow_ddlKodeKemasanO, AddNewRow_lblNamaKemasanO)
                _HitungEmbalaceO()
            Else
                AddNewRow_lblNamaKemasanO.Text = String.Empty
                AddNewRow_lblHargaKemasanO.Text = "0.00"
            End If
        End Sub

        Private Sub chkPPn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPPn.CheckedChanged

        End Sub

        Private Sub chkJamin_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkJamin.CheckedChanged
            ' Reruns _OpenItem with the current state of both check boxes and False as the last
            ' argument; chkCito_CheckedChanged makes the same call.
            _OpenItem(DRAVANIXRecStatus.CurrentRecord, chkJamin.Checked, AddNewRow_chkCito.Checked, False)
        End Sub

        Private Sub chkCito_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddNewRow_chkCito.CheckedChanged
            ' Same call as the chkJamin handler, so either toggle produces the same result.
            _OpenItem(DRAVANIXRecStatus.CurrentRecord, chkJamin.Checked, AddNewRow_chkCito.Checked, False)
        End Sub

        Private Sub btnUnposting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnposting.Click
            Dim hist As New History
            With hist
                ' SelectedItem is read without a null check, so ddlJenisPenjualan must have a
                ' selection.
                .KdPenjualan = Trim(ddlJenisPenjualan.SelectedItem.Value)
                .noBuktiRi = txtNoBuktiRi.Text.Trim
                .updater = LoggedOnUserID
                .NomorFm = txtNoBuktiResep.Text.Trim
                ' The page reopens only when DoUnposting returns True; here _Open runs before
                ' txtNoBuktiResep is refreshed, the reverse of txtNoResep_TextChanged.
                If .DoUnposting(transType.unpostingResepRI, txtNoResep.Text) Then
                    _Open(DRAVANIXRecStatus.CurrentRecord, "", False)
                    txtNoBuktiResep.Text = _OpenNomorfmUtama()
                    _initToolbarAfterOpen()
                    UpdateViewGridResep()
                End If
            End With
        End Sub

        Private Sub ddlR_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlR.SelectedIndexChanged
            Dim dResep As New ResepRiDt
            With dResep
                .Noresep = txtNoResep.Text.Trim
                ' ddlR values must be Guid text, or New SqlGuid throws.
                .Counter = New SqlGuid(ddlR.SelectedItem.Value)
                .Nomorfm = txtNoBuktiResep.Text.Trim
                ' The detail is selected by txtNoResep, the Guid counter and txtNoBuktiResep; the
                ' result is not checked, so Qtyresep and Aturan are read without a null check.
                .SelectOne(DRAVANIXRecStatus.CurrentRecord)
                ' "#,##0.00" gives two decimals with thousands grouping, such as 1234.5 becoming
                ' "1,234.50" where the culture uses those separators.
                AddNewRow_txtJumlahR.Text = Format(.Qtyresep.Value, "#,##0.00")
                AddNewRow_txtAturanPakai.Text = .Aturan.Value.Trim
                ' Called by hand because assigning Text does not raise TextChanged.
                AddNewRow_txtAturanPakai_TextChanged(Nothing, Nothing)
            End With
        End Sub
#End Region

    End Class
End Namespace
