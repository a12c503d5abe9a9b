Imports System.web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports DRAVANIX.BussinessRules
Imports DRAVANIX.Common

Namespace Web.secure.transaksi.Farmasi.Pembelian.PembelianTunai
Public Class pembelianCash
    Inherits PageBase
    ''' <summary>
    ''' Key for every permission check on this page: the page indexer test in Page_Load, the toolbar
    ''' menu lookup, and the AllowEdit/AllowDelete calls that decide which toolbar buttons are
    ''' shown.
    ''' </summary>
    Dim MODULE_ID As String = "82301"
    Private _searchKey As Boolean
    Private _currentBrowseType As String
    ''' <summary>
    ''' Set to True only by the Approve toolbar command, just before it is passed to _save as the
    ''' posting flag.
    ''' </summary>
    Private _post As Boolean
    ''' <summary>
    ''' Holds the unit picked in the unit dropdown. _PilihSatuan compares it with the item's large
    ''' and small units to choose a price. The page object is rebuilt for each request, so the value
    ''' exists only within the request that sets it.
    ''' </summary>
    Private _satuan As String
    Private _kdbarang As String

#Region " Generated Designer "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub
#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' On postback the permission test runs in Load, before the control and toolbar event
        ' handlers fire. A user without rights is stopped before any save, delete or grid command
        ' runs.
        If IsPostBack AndAlso Not Me(MODULE_ID) Then
            Throw New Exception("ACCESS DENIED<br/>You might not have permission to view this directory or page.<br/>If you believe you should be able to view this directory or page, please contact your System Administrator.")
        End If
        ' Everything below runs only on the first request. After that, control values and
        ' visibility come back through view state.
        If IsPostBack Then Exit Sub

        ' The toolbar must know the user group and menu before setToolbarVisibleButton applies the
        ' per-module edit and delete rights.
        CSSToolbar.UserGroupID = LoggedOnUserGroupID
        CSSToolbar.MenuID = MODULE_ID.Trim
        setToolbarVisibleButton()

        If Me(MODULE_ID) = False Then
            Throw New Exception("ACCESS DENIED<br/>You might not have permission to view this directory or page.<br/>If you believe you should be able to view this directory or page, please contact your System Administrator.")
        Else
            ' The header panel is shown, but the line-entry panel stays hidden until the grid's
            ' "_AddNewRow" or "Edit" command opens it.
            CommonFunction.ShowPanel(panelHeader, True)
            CommonFunction.ShowPanel(panelPembBebasAddNewRow, False)

            Dim IsRedirectByOtherPage As Boolean = ReadQueryString() '// Baca Query String
            If IsRedirectByOtherPage Then
            Else
                ' Fills the form with defaults for a new transaction when ReadQueryString returns
                ' False.
                prepareScreen()
            End If

            ' Handel Link Button
            lBtnNoBukti.Attributes.Add("OnClick", "ShowDialogPembBebas('" & txtNoBukti.ClientID & "');")
            ' Each lookup link passes the ClientID of the text box it fills. When that box's
            ' TextChanged event fires, the matching handler below loads the warehouse, supplier or
            ' item details.
            lbtnKodeGudang.Attributes.Add("OnClick", "ShowDialogGudang('" & txtKodeGudang.ClientID & "');")
            lbtnKodeSupplier.Attributes.Add("OnClick", "ShowDialogSupplier('" & txtKodeSupplier.ClientID & "');")
            lBtnKodeItem.Attributes.Add("OnClick", "ShowDialogItem('" & PembBebas_AddNewRow_txtKodeItem.ClientID & "');")

            ' Evaluates the page's data-binding expressions once, on the first request.
            Me.DataBind()
        End If
    End Sub

#Region ""
    Private Sub txtNoBukti_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNoBukti.TextChanged
        ' Reloads the whole header, its lines and its totals for the number now in txtNoBukti,
        ' using the number itself rather than its neighbour.
        _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
    End Sub

    Private Sub txtKodeGudang_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtKodeGudang.TextChanged
        ' Refreshes the warehouse name, then rebuilds the location list for the new warehouse
        ' code. Any location chosen before is dropped.
        _OpenGudang()
        CommonFunction.SetDropDownLisToLokasi(ddlLokasi, txtKodeGudang.Text, False)
    End Sub

    Private Sub PembBebas_AddNewRow_txtKodeItem_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PembBebas_AddNewRow_txtKodeItem.TextChanged
        If Len(PembBebas_AddNewRow_txtKodeItem.Text) > 0 Then
            ' Order matters here. _OpenItem fills and selects the unit list, and _OpenFaktor then
            ' reads the selected unit to look up its conversion factor.
            _OpenItem(DRAVANIXRecStatus.CurrentRecord)
            _OpenFaktor(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
        Else
            ' An empty item code clears the name, units, quantity, price, PPN flag and discount.
            ' The factor field is left unchanged.
            PembBebas_AddNewRow_lblNamaItem.Text = String.Empty
            PembBebas_AddNewRow_ddlSatuan.Items.Clear()
            PembBebas_AddNewRow_txtKuantitas.Text = String.Empty
            PembBebas_AddNewRow_txtharga.Text = String.Empty
            PembBebas_AddNewRow_chkPPN.Checked = False
            PembBebas_AddNewRow_txtDiskon.Text = String.Empty
        End If
    End Sub

    Private Sub PembBebas_AddNewRow_txtKodeSupplier_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtKodeSupplier.TextChanged
        ' Besides the supplier's name and address, _openSupplier also sets the header PPN checkbox
        ' from the supplier record.
        _openSupplier()
    End Sub

    ''' <summary>
    ''' Handles the grid row commands. Each command that changes data first asks the database
    ''' whether the transaction is posted, instead of trusting the screen.
    ''' </summary>
    Private Sub gridPembBebas_ItemCommand(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles gridPembBebas.ItemCommand
        Dim lbl As Label
        System.Diagnostics.Debug.WriteLine(e.CommandName)
        Dim isPPN As CheckBox
        Dim lblDiskon As Label
        Dim lblHarga As Label
        Dim lblKodeItem As Label
        Dim lblKuantitas As Label
        Dim lblNamaItem As Label
        Dim lblSatuan As Label
        Dim SubTotal As Label
        Dim lblexpired As Label
        Select Case e.CommandName
            Case "_AddNewRow"
                ' The Approved check reads the stored posting flag through IsPosting. If it is
                ' set, _Open reloads the record, which hides the row-command columns and disables
                ' adding.
                If IsPosting() = True Then
                    CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa ditambah lagi.")
                    _Open(DRAVANIXRecStatus.CurrentRecord)
                    Exit Select
                End If

                CommonFunction.ShowPanel(panelPembBebasAddNewRow, True)
                clearAddNewRow()
                ' A new line starts with the same PPN flag as the header.
                If chkPPn.Checked = True Then
                    PembBebas_AddNewRow_chkPPN.Checked = True
                Else
                    PembBebas_AddNewRow_chkPPN.Checked = False
                End If

            Case "__delete"
                If IsPosting() = True Then
                    CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa dihapus.")
                    _Open(DRAVANIXRecStatus.CurrentRecord)
                    Exit Select
                End If

                lbl = CType(e.Item.FindControl("_lblKodeItem"), Label)
                ' The row's GUID key from DataKeys is parked in the hidden counter box, because
                ' _deletePembBebas reads the key from there. The label text only decides whether
                ' the delete runs at all.
                PembBebas_AddNewRow_txtCounter.Text = CType(gridPembBebas.DataKeys(e.Item.ItemIndex), System.Guid).ToString
                If Not lbl Is Nothing Then _deletePembBebas(lbl.Text)

            Case "Edit"
                If IsPosting() = True Then
                    CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa diubah.")
                    _Open(DRAVANIXRecStatus.CurrentRecord)
                    Exit Select
                End If

                '// Enable Panel
                CommonFunction.ShowPanel(panelPembBebasAddNewRow, True)

                ' The values are copied from the row template's labels rather than re-read from
                ' the database.
                lblKodeItem = CType(e.Item.FindControl("_lblKodeItem"), Label)
                lblNamaItem = CType(e.Item.FindControl("_lblNamaItem"), Label)
                lblKuantitas = CType(e.Item.FindControl("_lblKuantitas"), Label)
                lblSatuan = CType(e.Item.FindControl("_lblSatuan"), Label)
                lblHarga = CType(e.Item.FindControl("_lblHarga"), Label)
                isPPN = CType(e.Item.FindControl("_chkPPN"), CheckBox)
                lblDiskon = CType(e.Item.FindControl("_lblDiskon"), Label)
                SubTotal = CType(e.Item.FindControl("_lblSubTotal"), Label)
                lblexpired = CType(e.Item.FindControl("_lblExpired"), Label)

                ' A non-empty counter makes AddNewPembBebas update this row instead of inserting a
                ' new one.
                PembBebas_AddNewRow_txtCounter.Text = CType(gridPembBebas.DataKeys(e.Item.ItemIndex), System.Guid).ToString
                PembBebas_AddNewRow_txtKodeItem.Text = Trim(lblKodeItem.Text)
                ' Rebuilds the unit list from the item master. This must happen before
                ' SelectListItem on the stored unit, or there would be nothing to select.
                loadSatuanItem(DRAVANIXRecStatus.CurrentRecord)
                ' The item code is locked during an edit so the updated row keeps the same item.
                ' clearAddNewRow unlocks it again.
                PembBebas_AddNewRow_txtKodeItem.Enabled = False
                PembBebas_AddNewRow_lblNamaItem.Text = Trim(lblNamaItem.Text)
                PembBebas_AddNewRow_txtKuantitas.Text = Trim(lblKuantitas.Text)
                PembBebas_AddNewRow_txtharga.Text = Trim(lblHarga.Text)
                PembBebas_AddNewRow_chkPPN.Checked = isPPN.Checked
                PembBebas_AddNewRow_txtDiskon.Text = Trim(lblDiskon.Text)
                CommonFunction.SelectListItem(PembBebas_AddNewRow_ddlSatuan, Trim(lblSatuan.Text))
                ' Looks up the factor for the unit just selected. The stored expiry date is
                ' restored afterwards from the row label.
                _OpenFaktor(DRAVANIXRecStatus.CurrentRecord)
                PembBebas_AddNewRow_txtExpired.Text = Trim(lblexpired.Text)

        End Select
    End Sub

    Private Sub PembBebas_btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PembBebas_btnDone.Click
        ' Only hides the entry panel. Nothing is saved and the fields keep their values.
        CommonFunction.ShowPanel(panelPembBebasAddNewRow, False)
    End Sub

    Private Sub PembBebas_btnAddNewRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PembBebas_btnAddNewRow.Click
        Page.Validate()
        If Page.IsValid = False Then
        Else
            ' After page validation, the user group must be authorised for the chosen warehouse
            ' and location before a line is saved. "FM_" is passed through as given.
            If DRAVANIX.Common.Methods.OtorisasiUserGroupGudangLokasi(LoggedOnUserGroupID.Trim, txtKodeGudang.Text.Trim, ddlLokasi.SelectedItem.Value.Trim, "FM_") = False Then
                CommonFunction.MsgBox(Me, "Anda Tidak Memiliki Otorisasi Untuk Melakukan Transaksi Di Gudang " & lblNamaGudang.Text.Trim & " dan Lokasi " & ddlLokasi.SelectedItem.Text.Trim)
            Else
                AddNewPembBebas()
            End If
        End If
    End Sub

    Private Sub gridPembBebas_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridPembBebas.ItemCreated
        Dim btndelete As ImageButton

        Select Case e.Item.ItemType
            Case ListItemType.AlternatingItem, ListItemType.Item
                ' Only data rows get the delete script. Whether the delete postback goes ahead
                ' depends on what dlgDeleteRecordInGrid returns on the client.
                btndelete = CType(e.Item.FindControl("__ibtnDelete"), ImageButton)
                If Not btndelete Is Nothing Then
                    btndelete.Attributes.Add("OnClick", "javascript:return dlgDeleteRecordInGrid();")
                End If
        End Select
    End Sub

    Private Sub PembBebas_AddNewRow_ddlSatuan_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PembBebas_AddNewRow_ddlSatuan.SelectedIndexChanged
        ' The chosen unit is stored in _satuan for _PilihSatuan in this same request. The factor
        ' is then re-read for that unit.
        _satuan = PembBebas_AddNewRow_ddlSatuan.SelectedItem.Value.Trim
        _kdbarang = PembBebas_AddNewRow_txtKodeItem.Text.ToString
        _PilihSatuan(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
        _OpenFaktor(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
    End Sub

    Private Sub chkPPn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPPn.CheckedChanged
        ' Recomputes only the PPN amount and the total after PPN, working from the subtotal and
        ' discount labels already on screen.
        hitungTotal()
    End Sub

#End Region

    ''' <summary>
    ''' Print is always hidden. Save, Approve and Void follow the edit right, and Delete follows the
    ''' delete right. _Open calls this again to restore the buttons after a posted record has hidden
    ''' some of them.
    ''' </summary>
    Private Sub setToolbarVisibleButton()
        With CSSToolbar
            .VisibleButton(CSSToolbarItem.tidPrint) = False
            .VisibleButton(CSSToolbarItem.tidSave) = Me.AllowEdit(MODULE_ID.Trim)
            .VisibleButton(CSSToolbarItem.tidApprove) = AllowEdit(MODULE_ID.Trim)
            .VisibleButton(CSSToolbarItem.tidDelete) = Me.AllowDelete(MODULE_ID.Trim)
            .VisibleButton(CSSToolbarItem.tidVoid) = Me.AllowEdit(MODULE_ID.Trim)
        End With
    End Sub

    Private Sub mdlToolbar_commandBarClick(ByVal sender As Object, ByVal e As CSSToolbarItem) Handles CSSToolbar.CSSToolbarItemClick
        Select Case e
            Case CSSToolbarItem.tidApprove
                ' Approving twice is refused. The toolbar is then locked again in the posted
                ' layout.
                If IsPosting() = True Then
                    CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa diposting lagi.")
                    _initToolbarAfterPosting()
                    Exit Select
                End If
                _post = True
                ' Saves the header and then posts it through History.DoPosting under the stored
                ' number.
                _save(_post)
            Case CSSToolbarItem.tidVoid
                ' If the transaction is already posted, _void throws. The exception is not caught
                ' here, so the reload below does not run in that case.
                _void()
                _Open(DRAVANIXRecStatus.CurrentRecord)
            Case CSSToolbarItem.tidDelete
                If IsPosting() = True Then
                    CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa dihapus.")
                    _initToolbarAfterPosting()
                    Exit Select
                End If
                _deleteNoBukti()
            Case CSSToolbarItem.tidNew
                prepareScreen()

            Case CSSToolbarItem.tidNext
                ' Navigation clears the line-entry fields first. _Open leaves the screen untouched
                ' when there is no next or previous record.
                clearAddNewRow()
                _Open(DRAVANIXRecStatus.NextRecord)

            Case CSSToolbarItem.tidPrevious
                clearAddNewRow()
                _Open(DRAVANIXRecStatus.PreviousRecord)

            Case CSSToolbarItem.tidSave
                If IsPosting() = True Then
                    CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa disimpan lagi.")
                    _Open(DRAVANIXRecStatus.CurrentRecord)
                    Exit Select
                End If
                _save()
        End Select
    End Sub

    ''' <summary>
    ''' Rebuilds the unit list for an item. The small unit always comes first, and the large unit is
    ''' added only when it differs. For example, small "TAB" and large "BOX" give [TAB, BOX], while
    ''' "TAB"/"TAB" gives [TAB]. The list stays as it was if the item is not found.
    ''' </summary>
    Private Sub loadSatuanItem(ByVal recStatus As DRAVANIX.BussinessRules.DRAVANIXRecStatus)
        Dim ItemDb As New BussinessRules.inventoryItem
        With ItemDb
            .KdBarang = PembBebas_AddNewRow_txtKodeItem.Text
            If .SelectOne(recStatus).Rows.Count > 0 Then
                If PembBebas_AddNewRow_ddlSatuan.Items.Count > 0 Then PembBebas_AddNewRow_ddlSatuan.Items.Clear()
                If .Satuanbs.Value.Trim = .Satuankc.Value.Trim Then
                    PembBebas_AddNewRow_ddlSatuan.Items.Add(.Satuankc.Value.Trim)
                Else
                    PembBebas_AddNewRow_ddlSatuan.Items.Add(.Satuankc.Value.Trim)
                    PembBebas_AddNewRow_ddlSatuan.Items.Add(.Satuanbs.Value.Trim)
                End If
            End If

        End With
        ItemDb.Dispose()
        ItemDb = Nothing
    End Sub

    ''' <summary>
    ''' Uses the subtotal and discount amounts already shown. lblDiskon holds an amount, not a
    ''' percent. Example: subtotal 20,000, discount 2,000 and a PPN rate of 11 give PPN (18,000 ×
    ''' 11) / 100 = 1,980 and a total of 19,980. With PPN unchecked, the rate is 0 and the total is
    ''' 18,000.
    ''' </summary>
    Private Sub hitungTotal()
        Dim subtotal As Double = 0
        Dim diskon As Double = 0
        Dim nilaidiskon As Double = 0
        Dim nilaippn As Double = 0
        Dim isppn As Boolean = False
        Dim nilaippt As Double = 0

        subtotal = CDbl(lblTotal.Text)
        diskon = CDbl(lblDiskon.Text)
        isppn = False

        nilaidiskon = 0
        nilaippn = 0
        nilaippt = 0

        isppn = chkPPn.Checked
        ' lblKetPPn is read as a percentage rate, not as an amount.
        If isppn = False Then nilaippn = 0 Else nilaippn = CDbl(lblKetPPn.Text)

        nilaippt = ((subtotal - diskon) * nilaippn) / 100
        ' Despite its name, nilaidiskon holds the grand total after the discount and PPN.
        nilaidiskon = (subtotal - diskon) + nilaippt

        lblPPn.Text = Format(nilaippt, "#,##0.00")
        lblTotalAftPPn.Text = Format(nilaidiskon, "#,##0.00")
    End Sub

    Private Function ReadQueryString() As Boolean

    End Function

    ''' <summary>
    ''' Resets the form to a blank new transaction. The default warehouse and location come from the
    ''' "gdcash" and "lkcash" settings, and the location is selected only after the list has been
    ''' filled for that warehouse.
    ''' </summary>
    Private Sub prepareScreen()
        ' Default Value 
        txtNoBukti.Text = String.Empty
        txtTanggal.Text = Format(Now, "dd-MM-yyyy")
        txtKodeGudang.Text = DRAVANIX.Common.Methods.GetSettingParameter("gdcash", DRAVANIX.Common.HisConfiguration.AppId)
        _OpenGudang()

        ' init dropdown
        ddlLokasi.Items.Clear()
        ddlKeterangan.Items.Clear()
        ' Fills the location list and the status list from "STATUSPO" standard data.
        InitField()

        ' init textbox
        CommonFunction.SetDropDownLisToLokasi(ddlLokasi, Trim(txtKodeGudang.Text), False)
        ' Selects the configured default location, if it appears in the list just built.
        CommonFunction.SelectListItem(ddlLokasi, DRAVANIX.Common.Methods.GetSettingParameter("lkcash", DRAVANIX.Common.HisConfiguration.AppId))
        txtNoFPajak.Text = String.Empty
        txtTglFPajak.Text = String.Empty
        chkPPn.Checked = False
        chkPosting.Checked = False

        lblTotal.Text = "0.00"
        lblDiskon.Text = "0.00"
        lblPPn.Text = "0.00"
        ' Shows the configured PPN rate. hitungTotal and UpdateViewGridPembBebas divide it by 100
        ' when they compute the tax.
        lblKetPPn.Text = DRAVANIX.Common.HisConfiguration.SetVar_PPn


        txtKodeSupplier.Text = String.Empty

        lblInformasiSupplier.Text = "Informasi supplier : undefined"
        lblNamaSupplier.Text = String.Empty
        lblAlamat.Text = String.Empty
        lblKota.Text = String.Empty
        lblTelepon.Text = String.Empty
        lblFax.Text = String.Empty
        lblKodePos.Text = String.Empty
        lblContact.Text = String.Empty

        clearAddNewRow()
        ' Rebinds the grid and recomputes all four totals for the now-empty transaction number.
        UpdateViewGridPembBebas()

        setToolbarVisibleButton()

        ' Columns 0 and 1 are hidden whenever the record is posted or void, and shown again here
        ' for a new transaction.
        gridPembBebas.Columns(0).Visible = True
        gridPembBebas.Columns(1).Visible = True
        CommonFunction.ShowPanel(pnlPosting, False)
        CommonFunction.ShowPanel(pnlVoid, False)
    End Sub

    ''' <summary>
    ''' Resets the entry row to quantity 1.00, price 0.00, factor 1.00 and discount 0.00. Clearing
    ''' the counter means the next save of a line inserts a new row.
    ''' </summary>
    Private Sub clearAddNewRow()
        ' Default Value 
        PembBebas_AddNewRow_txtKodeItem.Enabled = True
        PembBebas_AddNewRow_txtKodeItem.Text = String.Empty
        PembBebas_AddNewRow_lblNamaItem.Text = String.Empty
        PembBebas_AddNewRow_ddlSatuan.Items.Clear()
        PembBebas_AddNewRow_txtKuantitas.Text = "1.00"
        PembBebas_AddNewRow_txtharga.Text = "0.00"
        PembBebas_AddNewRow_txtFaktor.Text = "1.00"
        PembBebas_AddNewRow_chkPPN.Checked = False
        PembBebas_AddNewRow_txtDiskon.Text = "0.00"
        PembBebas_AddNewRow_txtExpired.Text = String.Empty
        PembBebas_AddNewRow_txtCounter.Text = String.Empty

        ' init textbox
        If chkPosting.Checked = False And pnlVoid.Visible = False Then
            PembBebas_btnAddNewRow.Enabled = True
        Else
            PembBebas_btnAddNewRow.Enabled = False
        End If

    End Sub

    Private Sub InitField()
        ' Fills the location list for the current warehouse code and the status list from standard
        ' data.
        CommonFunction.SetDropDownLisToLokasi(ddlLokasi, txtKodeGudang.Text, False)
        CommonFunction.SetDropDownLisToStdData(ddlKeterangan, "STATUSPO", False)
    End Sub

    Private Sub getKeterangan()
        ' Refreshes the warehouse name and the supplier details. Loading the supplier also
        ' overwrites the header PPN checkbox.
        _OpenGudang()
        _openSupplier()
    End Sub

    ''' <summary>
    ''' Reads the posting flag from the stored header each time it is called. An empty or unknown
    ''' number gives False.
    ''' </summary>
    Private Function IsPosting() As Boolean
        Dim rh As New BussinessRules.cashHd
        With rh
            .Nobukti = txtNoBukti.Text.Trim
            If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                IsPosting = .Posting.Value
            Else
                IsPosting = False
            End If
        End With
        rh.Dispose()
        rh = Nothing
    End Function

    ''' <summary>
    ''' Puts the screen into the posted layout: no adding, row-command columns hidden, the posted
    ''' panel shown, and Approve, Save and Delete hidden.
    ''' </summary>
    Private Sub _initToolbarAfterPosting()
        PembBebas_btnAddNewRow.Enabled = False
        gridPembBebas.Columns(0).Visible = False
        gridPembBebas.Columns(1).Visible = False

        CommonFunction.ShowPanel(pnlPosting, True)
        CommonFunction.ShowPanel(pnlVoid, False)
        With CSSToolbar
            .VisibleButton(CSSToolbarItem.tidApprove) = False
            .VisibleButton(CSSToolbarItem.tidSave) = False
            .VisibleButton(CSSToolbarItem.tidDelete) = False
        End With
    End Sub

#Region "open form - PembBebas"
    ''' <summary>
    ''' Max, when given, replaces the number in txtNoBukti as the lookup key. _save passes a freshly
    ''' generated number this way. For NextRecord or PreviousRecord, the lookup moves relative to
    ''' that key.
    ''' </summary>
    Private Sub _Open(ByVal recStatus As DRAVANIX.BussinessRules.DRAVANIXRecStatus, Optional ByVal Max As String = "")
        InitField()
        Dim rh As New BussinessRules.cashHd
        With rh
            If Len(Trim(Max)) = 0 Then
                .Nobukti = Trim(txtNoBukti.Text)
            Else
                .Nobukti = Trim(Max)
            End If

            ' When a record is found, every header field is overwritten from it, and the posted
            ' and void flags then decide the layout.
            If .SelectOne(recStatus).Rows.Count > 0 Then
                txtNoBukti.Text = Trim(.Nobukti.Value)
                txtTanggal.Text = Format(.Tgl.Value, "dd-MM-yyyy")
                txtKodeGudang.Text = Trim(.Kdgudang.Value)
                ddlLokasi.Items.Clear()
                ddlKeterangan.Items.Clear()
                txtNoFPajak.Text = .NoFPajak.Value
                txtTglFPajak.Text = .TglFPajak.Value

                ' The dropdowns are cleared and refilled for the loaded warehouse before the
                ' stored location and status are selected.
                InitField()
                CommonFunction.SelectListItem(ddlLokasi, Trim(.Kdlokasi.Value))
                CommonFunction.SelectListItem(ddlKeterangan, Trim(.Ket.Value))
                txtKodeSupplier.Text = Trim(.Kdsupplier.Value)

                ' getKeterangan sets chkPPn from the supplier, so the stored PPN flag is applied
                ' after it. Reversing the order would show the supplier's default instead.
                getKeterangan()
                chkPosting.Checked = .Posting.Value
                chkPPn.Checked = .Ppn.Value
                ' The rate shown is the one saved with the record, not the current configuration.
                lblKetPPn.Text = .FPPn.Value.ToString()

                If .Posting.Value = True Then
                    PembBebas_btnAddNewRow.Enabled = False
                    gridPembBebas.Columns(0).Visible = False
                    gridPembBebas.Columns(1).Visible = False

                    CommonFunction.ShowPanel(pnlPosting, True)
                    CommonFunction.ShowPanel(pnlVoid, False)
                    With CSSToolbar
                        .VisibleButton(CSSToolbarItem.tidApprove) = False
                        .VisibleButton(CSSToolbarItem.tidSave) = False
                        .VisibleButton(CSSToolbarItem.tidDelete) = False
                    End With
                Else
                    PembBebas_btnAddNewRow.Enabled = True
                    gridPembBebas.Columns(0).Visible = True
                    gridPembBebas.Columns(1).Visible = True
                    CommonFunction.ShowPanel(pnlPosting, False)
                    CommonFunction.ShowPanel(pnlVoid, False)
                    setToolbarVisibleButton()
                End If
                ' The void check runs after the posted check, so a void record always ends up in
                ' the void layout. Void also hides the Void button.
                If .Batal.Value = True Then
                    PembBebas_btnAddNewRow.Enabled = False
                    gridPembBebas.Columns(0).Visible = False
                    gridPembBebas.Columns(1).Visible = False
                    CommonFunction.ShowPanel(pnlPosting, False)
                    CommonFunction.ShowPanel(pnlVoid, True)
                    With CSSToolbar
                        .VisibleButton(CSSToolbarItem.tidApprove) = False
                        .VisibleButton(CSSToolbarItem.tidVoid) = False
                        .VisibleButton(CSSToolbarItem.tidSave) = False
                        .VisibleButton(CSSToolbarItem.tidDelete) = False
                    End With
                End If
            Else
                ' Navigating past the first or last record leaves the screen as it is.
                If recStatus <> DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord Then
                    rh.Dispose()
                    Exit Sub
                End If
                ' If the number is not found, the form is cleared much as in prepareScreen, but
                ' the warehouse code is emptied instead of defaulted.
                txtTanggal.Text = Format(Now, "dd-MM-yyyy")
                txtNoBukti.Text = String.Empty
                ddlLokasi.Items.Clear()
                txtKodeGudang.Text = String.Empty
                ddlKeterangan.Items.Clear()
                txtNoFPajak.Text = String.Empty
                txtTglFPajak.Text = String.Empty
                chkPPn.Checked = False
                chkPosting.Checked = False

                txtKodeSupplier.Text = String.Empty
                lblNamaSupplier.Text = String.Empty
                lblAlamat.Text = String.Empty
                lblKota.Text = String.Empty
                lblTelepon.Text = String.Empty
                lblFax.Text = String.Empty
                lblKodePos.Text = String.Empty
                lblContact.Text = String.Empty

                lblTotal.Text = "0.00"
                lblPPn.Text = "0.00"
                lblKetPPn.Text = DRAVANIX.Common.HisConfiguration.SetVar_PPn

                InitField()
                clearAddNewRow()
                UpdateViewGridPembBebas()
                getKeterangan()

                setToolbarVisibleButton()
                gridPembBebas.Columns(0).Visible = True
                gridPembBebas.Columns(1).Visible = True
                CommonFunction.ShowPanel(pnlPosting, False)
                CommonFunction.ShowPanel(pnlVoid, False)
            End If
        End With
        ' The conversion popup's URL carries the current item code. The code is URL-encoded first
        ' and then escaped for the JavaScript string literal.
        btnKonversiSatuan.Attributes.Add("OnClick", "javascript:hwnd=window.open('" & UrlBase & "/secure/master/InventoryItem/MasterItem/konversi_satuan.aspx?i=" & HttpUtility.JavaScriptStringEncode(HttpUtility.UrlEncode(Trim(PembBebas_AddNewRow_txtKodeItem.Text))) & "','_konvsat', 'height=550,width=800, status=no,toolbar=no,menubar=no,location=no,resizable=no,scrollbars=yes');hwnd.focus();window.event.returnValue=false;")
        rh.Dispose()
        rh = Nothing
        Me.Page.DataBind()
        ' Rebinding the grid last also recomputes the totals with the PPN flag and rate just
        ' loaded.
        UpdateViewGridPembBebas()
    End Sub
#End Region

#Region "delete form - PembBebas"
    ''' <summary>
    ''' The detail rows are removed before the header. The screen is reset only if the header delete
    ''' returns True.
    ''' </summary>
    Private Sub _deleteNoBukti()
        If Len(Trim(txtNoBukti.Text)) = 0 Then
        Else
            _deleteAllPemb()
            Dim rh As New BussinessRules.cashHd
            With rh
                .Nobukti = Trim(txtNoBukti.Text)
                If .Delete Then
                    prepareScreen()
                End If
            End With
            rh.Dispose()
            rh = Nothing
        End If
    End Sub
#End Region

#Region "save form - PembBebas"
    ''' <summary>
    ''' Saves the header. The row-existence check uses the number on screen, so an empty or unknown
    ''' number leads to Insert, and an empty one first gets a generated number.
    ''' </summary>
    Private Sub _save(Optional ByVal fposting As Boolean = False)
        Page.Validate()
        If Page.IsValid = False Then
        ElseIf Page.IsValid = True Then
            ' When the "stlokasi" setting is "1", the warehouse and location status is checked for
            ' module 1003 before anything is written.
            If DRAVANIX.Common.Methods.GetSettingParameter("stlokasi", DRAVANIX.Common.HisConfiguration.AppId) = "1" Then
                Dim ls_ModulID As String = "1003" 'Penerimaan Barang
                CommonFunction.cekStatusLokasi(Trim(txtKodeGudang.Text), Trim(ddlLokasi.SelectedItem.Value), Trim(ls_ModulID))
            End If

            Dim informasi As String = ""
            Dim counter As Integer = 1 '//counter no bukti
            Dim retVal As Boolean
            Dim oRH As New BussinessRules.cashHd
            With oRH
                retVal = False
                .Nobukti = Trim(txtNoBukti.Text)
                ' Existence is checked before any new number is assigned. A blank number therefore
                ' always finds no row.
                retVal = .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0
                If Len(Trim(txtNoBukti.Text)) = 0 Then
                    ' informasi stays empty when an existing number is edited. _Open then falls
                    ' back to txtNoBukti and the same record is reopened.
                    informasi = .NewTransactionNumber(Now).ToString.Trim
                    .Nobukti = Trim(informasi)
                Else
                    .Nobukti = Trim(txtNoBukti.Text)
                End If

                ' The date is parsed with the same dd-MM-yyyy pattern that prepareScreen and _Open
                ' use to write it.
                .Tgl = CommonFunction.CDate(txtTanggal.Text, "dd-MM-yyyy")
                .Jam = "0000"
                .Kdsupplier = Trim(txtKodeSupplier.Text)

                .Kdgudang = Trim(txtKodeGudang.Text)
                .Kdlokasi = ddlLokasi.SelectedItem.Value
                .NoFPajak = Trim(txtNoFPajak.Text)
                .TglFPajak = Trim(txtTglFPajak.Text)
                .Ppn = chkPPn.Checked
                ' The current configured rate is stored on every save. Reopening the record then
                ' shows that stored rate, not a later configuration value.
                .FPPn = DRAVANIX.Common.HisConfiguration.SetVar_PPn
                .Ket = ddlKeterangan.SelectedItem.Value

                ' The header is always written as not posted. The posted state comes only from
                ' DoPosting below.
                .Posting = False

                .Updater = LoggedOnUserID
                .Lupdate1 = Date.Now

                If retVal = True Then
                    .Update()
                Else
                    .Insert()
                End If

                If fposting = True Then
                    Dim myH As New BussinessRules.History
                    myH.updater = Trim(LoggedOnUserID)
                    ' Posting runs after Update or Insert, so it acts on the header just written.
                    myH.DoPosting(DRAVANIX.BussinessRules.transType.pembelianCash, Trim(.Nobukti.Value))
                End If
            End With
            oRH.Dispose()
            oRH = Nothing

            ' Reopening through _Open loads the new number into txtNoBukti. AddNewPembBebas relies
            ' on this when a line is added to a transaction that has not been saved yet.
            _Open(DRAVANIXRecStatus.CurrentRecord, informasi)
        End If
    End Sub
#End Region

#Region "void form - PembBeliINV"
    ''' <summary>
    ''' A posted transaction throws before anything is written. Otherwise the record is marked void
    ''' and not posted. The Finally block disposes rh even when the exception is thrown.
    ''' </summary>
    Private Sub _void()
        Dim rh As New BussinessRules.cashHd
        Try
        With rh
            .Nobukti = Trim(txtNoBukti.Text)
            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                If .Posting.Value Then
                    Throw New Exception("Tidak dapat melakukan void transaksi karena transaksi ini sudah diposting")
                End If
            End If
            .Batal = True
            .Posting = False
            .Void()
        End With
        Finally
            rh.Dispose()
            rh = Nothing
        End Try
    End Sub
#End Region

#Region "delete form - grid "
    Private Sub _deletePembBebas(ByVal ItemID As String)
        Dim dt As New BussinessRules.cashDt
        With dt
            .Nobukti = Trim(txtNoBukti.Text)
            ' The row key is parsed from the hidden counter box, which the "__delete" command
            ' filled just before. Text that is not a GUID throws at this point.
            .Counter = New System.Data.SqlTypes.SqlGuid(Trim(PembBebas_AddNewRow_txtCounter.Text))
            .Delete()
        End With
        dt.Dispose()
        dt = Nothing
        ' After the delete, the entry row is cleared and the grid and totals are rebuilt from the
        ' database.
        clearAddNewRow()
        UpdateViewGridPembBebas()
    End Sub
    ''' <summary>
    ''' Removes every detail row of the current number. Nothing happens when the number is empty.
    ''' </summary>
    Private Sub _deleteAllPemb()
        If Len(Trim(txtNoBukti.Text)) = 0 Then
        Else
            Dim dt As New BussinessRules.cashDt
            With dt
                .Nobukti = Trim(txtNoBukti.Text)
                .DeleteByNoBukti()
            End With
            dt.Dispose()
            dt = Nothing
        End If
    End Sub

#End Region

#Region "save form - Pembelian"

    ''' <summary>
    ''' _save runs first, so a brand-new transaction receives its number (through _Open) before the
    ''' line is written under txtNoBukti. The line is then updated when the counter names an
    ''' existing row, and inserted otherwise.
    ''' </summary>
    Private Sub AddNewPembBebas(Optional ByVal fpostingdt As Boolean = False)
        Page.Validate()
        If Page.IsValid = False Then
        Else
            _save()
            Dim rd As New BussinessRules.cashDt
            Dim retVal As Boolean = False
            Dim updated As Boolean = False
            With rd

                .Nobukti = Trim(txtNoBukti.Text)
                ' An empty counter means a new line. A counter whose row no longer exists also
                ' falls through to Insert.
                If Len(Trim(PembBebas_AddNewRow_txtCounter.Text)) = 0 Then
                    updated = False
                Else
                    .Nobukti = Trim(txtNoBukti.Text)
                    .Counter = New System.Data.SqlTypes.SqlGuid(Trim(PembBebas_AddNewRow_txtCounter.Text))
                    updated = .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0
                End If
                .Nobukti = Trim(txtNoBukti.Text)
                .Kdbarang = Trim(PembBebas_AddNewRow_txtKodeItem.Text)
                .Satuan = Trim(PembBebas_AddNewRow_ddlSatuan.SelectedItem.Value)
                ' CDbl and CDec throw InvalidCastException on text they cannot convert, such as an
                ' empty quantity or price.
                .Faktor = CDbl(PembBebas_AddNewRow_txtFaktor.Text)
                .Harga = CDec(PembBebas_AddNewRow_txtharga.Text)
                .Qty = CDbl(PembBebas_AddNewRow_txtKuantitas.Text)
                .Diskon = CDbl(PembBebas_AddNewRow_txtDiskon.Text)
                .Ppn = PembBebas_AddNewRow_chkPPN.Checked
                ' The expiry text is parsed with the same dd-MM-yyyy pattern as the header date.
                .Expired = CommonFunction.CDate(PembBebas_AddNewRow_txtExpired.Text, "dd-MM-yyyy")

                ' False unless a caller passes True. The add-line button handler passes nothing.
                .Posting = fpostingdt

                If updated Then
                    .Counter = New System.Data.SqlTypes.SqlGuid(PembBebas_AddNewRow_txtCounter.Text)
                    retVal = .Update()
                Else
                    retVal = .Insert()
                End If
                ' Only a successful write refreshes the grid and clears the entry row. On failure,
                ' the typed values stay on screen.
                If retVal Then
                    UpdateViewGridPembBebas()
                    clearAddNewRow()
                End If
            End With
            rd.Dispose()
            rd = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Loads the lines of the current number, adds a computed subtotal column and sums the totals.
    ''' Line discounts are percentages of qty × price. The resulting view is kept in session so the
    ''' grid can be sorted later.
    ''' </summary>
    Private Sub UpdateViewGridPembBebas()
        Dim oDt As New BussinessRules.cashDt
        Dim dtb As DataTable
        Dim currsubtotal, subtotal, subtotaldisc As Double

        subtotal = 0
        subtotaldisc = 0
        With oDt
            .Nobukti = Trim(txtNoBukti.Text)
            dtb = .SelectByNoBukti(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
        End With
        oDt.Dispose()
        oDt = Nothing

        ' DataTable column lookup ignores case when no two names differ only in case, so the
        ' "subTotal" writes below fill this "subtotal" column.
        dtb.Columns.Add("subtotal", GetType(Decimal))
        Dim x As DataRow() = dtb.Select()

        ' With no lines, the labels are not reset here, but the formatting further down writes
        ' zeros to all four.
        If x.Length > 0 Then
            Dim i As Integer = 1
            Dim qty, hrg, disc As Double
            lblTotal.Text = "0.00"
            lblDiskon.Text = "0.00"
            lblPPn.Text = "0.00"
            lblTotalAftPPn.Text = "0.00"

            qty = 0
            hrg = 0
            disc = 0

            ' Example: qty 2, price 10,000 and discount 10 add 20,000 to subtotal and 2,000 to
            ' subtotaldisc. The row's subtotal column gets 20,000, before the discount.
            Do While (i <= x.Length)
                qty = CDbl(x(i - 1)("qty"))
                hrg = CDbl(x(i - 1)("harga"))
                disc = CDbl(x(i - 1)("diskon"))

                subtotal = subtotal + (qty * hrg)
                subtotaldisc = subtotaldisc + ((qty * hrg) * (disc / 100))

                currsubtotal = qty * hrg
                x(i - 1)("subTotal") = currsubtotal

                i = i + 1
            Loop
        End If

        'hitung total
        Dim ppn As Boolean = False
        Dim nilaiPpn As Double = 0
        Dim nilaiDiskon As Double = 0
        Dim nilaiPpt As Double = 0

        ppn = chkPPn.Checked
        If ppn = False Then nilaiPpn = 0 Else nilaiPpn = CDbl(lblKetPPn.Text)

        ' Same formula as hitungTotal: PPN is charged on the amount after the discount.
        ' nilaiDiskon here holds the grand total.
        nilaiPpt = ((subtotal - subtotaldisc) * nilaiPpn) / 100
        nilaiDiskon = (subtotal - subtotaldisc) + nilaiPpt

        lblTotal.Text = Format(subtotal, "#,##0.00")
        lblDiskon.Text = Format(subtotaldisc, "#,##0.00")
        lblPPn.Text = Format(nilaiPpt, "#,##0.00")
        lblTotalAftPPn.Text = Format(nilaiDiskon, "#,##0.00")

        gridPembBebas.DataSource = dtb.DefaultView
        gridPembBebas.DataBind()
        ' BindDataGrid sorts this stored view, so sorting shows the lines as of the last rebuild.
        Session("DictatedDV") = dtb.DefaultView
    End Sub

    ''' <summary>
    ''' Loads an item into the entry row. The large unit is preselected and priced with Hargadsrb,
    ''' the small unit with Hargadsr. The quantity is set to 1 and the PPN flag copied from the
    ''' header. The discount is the item's own, unless a supplier-specific discount exists.
    ''' </summary>
    Private Sub _OpenItem(ByVal recStatus As DRAVANIX.BussinessRules.DRAVANIXRecStatus)
        Dim opdiskon As Double
        If Len(PembBebas_AddNewRow_txtKodeItem.Text.Trim()) = 0 Then
            PembBebas_AddNewRow_lblNamaItem.Text = String.Empty
            PembBebas_AddNewRow_ddlSatuan.Items.Clear()
            PembBebas_AddNewRow_txtKuantitas.Text = String.Empty
            PembBebas_AddNewRow_txtharga.Text = String.Empty
            PembBebas_AddNewRow_chkPPN.Checked = False
            PembBebas_AddNewRow_txtDiskon.Text = String.Empty
        Else
            Dim rh As New BussinessRules.inventoryItem
            With rh
                .KdBarang = PembBebas_AddNewRow_txtKodeItem.Text
                If .SelectOne(recStatus).Rows.Count > 0 Then
                    ' For NextRecord or PreviousRecord, the found item's code replaces what was
                    ' typed.
                    If recStatus <> DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord Then
                        PembBebas_AddNewRow_txtKodeItem.Text = .KdBarang.Value
                    End If
                    PembBebas_AddNewRow_lblNamaItem.Text = .Nmdesc1.Value.Trim
                    If PembBebas_AddNewRow_ddlSatuan.Items.Count > 0 Then PembBebas_AddNewRow_ddlSatuan.Items.Clear()
                    If .Satuanbs.Value.Trim = .Satuankc.Value.Trim Then
                        PembBebas_AddNewRow_ddlSatuan.Items.Add(.Satuankc.Value.Trim)
                    Else
                        PembBebas_AddNewRow_ddlSatuan.Items.Add(.Satuankc.Value.Trim)
                        PembBebas_AddNewRow_ddlSatuan.Items.Add(.Satuanbs.Value.Trim)
                    End If
                    CommonFunction.SelectListItem(PembBebas_AddNewRow_ddlSatuan, Trim(.Satuanbs.Value))
                    ' The price follows whichever unit ended up selected. When both units are the
                    ' same, the first branch applies.
                    If PembBebas_AddNewRow_ddlSatuan.SelectedItem.Value.Trim = .Satuankc.Value.Trim Then
                        PembBebas_AddNewRow_txtharga.Text = Format(.Hargadsr.Value, "#,##0.00")
                    ElseIf PembBebas_AddNewRow_ddlSatuan.SelectedItem.Value.Trim = .Satuanbs.Value.Trim Then
                        PembBebas_AddNewRow_txtharga.Text = Format(.Hargadsrb.Value, "#,##0.00")
                    End If

                    PembBebas_AddNewRow_txtKuantitas.Text = "1"
                    If chkPPn.Checked = True Then
                        PembBebas_AddNewRow_chkPPN.Checked = True
                    Else
                        PembBebas_AddNewRow_chkPPN.Checked = False
                    End If
                    opdiskon = 0
                    ' The item master discount is the fallback. A diskonSupplier row for this
                    ' supplier and item overrides it, for example 5 from the item and 7.5 from the
                    ' supplier shows 7.50.
                    opdiskon = .Discount.Value

                    Dim oDtSup As New BussinessRules.diskonSupplier
                    With oDtSup
                        .KdSupplier = Trim(txtKodeSupplier.Text)
                        .KdBarang = Trim(PembBebas_AddNewRow_txtKodeItem.Text)
                        If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                            opdiskon = .Diskon.Value
                        End If
                    End With
                    oDtSup.Dispose()
                    oDtSup = Nothing
                    PembBebas_AddNewRow_txtDiskon.Text = Format(opdiskon, "#,##0.00")

                Else
                    ' An item missing during navigation leaves the entry row unchanged. A missing
                    ' item for CurrentRecord clears it.
                    If recStatus <> DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord Then Exit Sub
                    PembBebas_AddNewRow_lblNamaItem.Text = String.Empty
                    PembBebas_AddNewRow_ddlSatuan.Items.Clear()
                    PembBebas_AddNewRow_txtKuantitas.Text = String.Empty
                    PembBebas_AddNewRow_txtharga.Text = String.Empty
                    PembBebas_AddNewRow_chkPPN.Checked = False
                    PembBebas_AddNewRow_txtDiskon.Text = String.Empty
                End If

            End With
            rh.Dispose()
            rh = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Reprices the entry row for the unit in _satuan, which the unit dropdown handler sets in the
    ''' same request. If _satuan matches neither unit, the price is left as it was.
    ''' </summary>
    Private Sub _PilihSatuan(ByVal recStatus As DRAVANIX.BussinessRules.DRAVANIXRecStatus)
        If Len(Trim(PembBebas_AddNewRow_txtKodeItem.Text)) = 0 Then
        Else
            Dim rh As New BussinessRules.inventoryItem
            With rh
                .KdBarang = Trim(PembBebas_AddNewRow_txtKodeItem.Text)
                If .SelectOne(recStatus).Rows.Count > 0 Then
                    If recStatus <> DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord Then
                        PembBebas_AddNewRow_txtKodeItem.Text = .KdBarang.Value
                    End If

                    If _satuan = .Satuanbs.Value.Trim Then
                        PembBebas_AddNewRow_txtharga.Text = Format(.Hargadsrb.Value, "#,##0.00")
                    ElseIf _satuan = .Satuankc.Value.Trim Then
                        PembBebas_AddNewRow_txtharga.Text = Format(.Hargadsr.Value, "#,##0.00")
                    End If
                Else
                    If recStatus <> DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord Then Exit Sub
                    PembBebas_AddNewRow_ddlSatuan.Items.Clear()
                    PembBebas_AddNewRow_txtharga.Text = String.Empty
                End If
            End With
            rh.Dispose()
            rh = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Fills the factor for the item and selected unit from the faktor table. When no row exists,
    ''' opfaktor (default 1) is used. Nothing happens when the code is empty or no unit is selected.
    ''' </summary>
    Private Sub _OpenFaktor(ByVal recStatus As DRAVANIX.BussinessRules.DRAVANIXRecStatus, Optional ByVal opfaktor As Double = 1)
        If Len(PembBebas_AddNewRow_txtKodeItem.Text.Trim()) = 0 Then
        Else
            If IsNothing(PembBebas_AddNewRow_ddlSatuan.SelectedItem) Then
                Return
            End If
            Dim rh As New BussinessRules.faktor
            With rh
                .KdBarang = PembBebas_AddNewRow_txtKodeItem.Text.Trim()
                .Satuanalt = PembBebas_AddNewRow_ddlSatuan.SelectedItem.Value.Trim()
                If .SelectOne(recStatus).Rows.Count > 0 Then
                    PembBebas_AddNewRow_txtFaktor.Text = Format(.Faktor.Value, "#,##0.00")
                Else
                    ' Assigning the Double converts it implicitly, so the default shows as "1"
                    ' rather than the "1.00" format used above.
                    PembBebas_AddNewRow_txtFaktor.Text = opfaktor
                End If
            End With
            rh.Dispose()
            rh = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Shows the supplier's details and copies its PPN flag into the header checkbox. An unknown or
    ''' empty code clears the details and unchecks PPN.
    ''' </summary>
    Private Sub _openSupplier()
        Dim rh As New BussinessRules.supplier
        With rh
            .KdSupplier = txtKodeSupplier.Text
            If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                chkPPn.Checked = .Ppn.Value
                lblNamaSupplier.Text = .NamaSupplier.Value.Trim
                lblInformasiSupplier.Text = "Informasi supplier : " & .NamaSupplier.Value.Trim
                lblAlamat.Text = .Alamat.Value.Trim
                lblKota.Text = .Kota.Value.Trim
                lblTelepon.Text = .Telepon.Value.Trim
                lblFax.Text = .Faximili.Value.Trim
                lblKodePos.Text = .Kodepos.Value.Trim
                lblContact.Text = .Cperson.Value.Trim
            Else
                chkPPn.Checked = False
                lblNamaSupplier.Text = String.Empty
                lblInformasiSupplier.Text = "Informasi supplier: undefined"
                lblAlamat.Text = String.Empty
                lblKota.Text = String.Empty
                lblTelepon.Text = String.Empty
                lblFax.Text = String.Empty
                lblKodePos.Text = String.Empty
                lblContact.Text = String.Empty
            End If
        End With
        rh.Dispose()
        rh = Nothing
    End Sub

    ''' <summary>
    ''' Shows the warehouse name for the code typed, or blanks it when the code is not found.
    ''' </summary>
    Private Sub _OpenGudang()
        Dim rh As New BussinessRules.gudang
        With rh
            .KdGudang = Trim(txtKodeGudang.Text)
            If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                lblNamaGudang.Text = Trim(.NmGudang.Value)
            Else
                lblNamaGudang.Text = String.Empty
            End If
        End With
        rh.Dispose()
        rh = Nothing
    End Sub

#End Region

    ''' <summary>
    ''' Clicking a new column sorts it ascending. Clicking the same column again toggles between
    ''' "asc" and "desc". The column and direction are kept in session across postbacks.
    ''' </summary>
    Private Sub gridPembBebas_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridPembBebas.SortCommand
        Dim strSortExp As String
        Dim strSortDir As String
        strSortExp = Session("SortExp")
        strSortDir = Session("SortDir")
        If (strSortExp <> e.SortExpression) Then
            strSortExp = e.SortExpression
            strSortDir = "asc"
        Else
            If (strSortDir = "asc") Then
                strSortDir = "desc"
            Else
                strSortDir = "asc"
            End If
        End If

        Session("SortExp") = strSortExp
        Session("SortDir") = strSortDir

        BindDataGrid(strSortExp & " " & strSortDir)
    End Sub

    ''' <summary>
    ''' Rebinds the grid from the view saved in session by UpdateViewGridPembBebas. The sort is set
    ''' on that same view, so it stays in effect there until the view is replaced.
    ''' </summary>
    Private Sub BindDataGrid(ByVal sortExpression As String)
        Dim dv As DataView = CType(Session("DictatedDV"), DataView)
        If sortExpression.Length > 0 Then
            dv.Sort = sortExpression
            Session("DictatedDV") = dv
        End If

        gridPembBebas.DataSource = dv
        gridPembBebas.DataBind()
    End Sub

    Private Sub btnRightPanelPrint_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnRightPanelPrint.Click
        ' Only the "ctkPembelianTunai" choice prints. Any other selection does nothing.
        Dim pilihCetakan As String = rdbCetakan.SelectedValue
        Select Case pilihCetakan
            Case "ctkPembelianTunai"
                Dim myReport As New DRAVANIX.Common.BussinessRules.MyReport
                With myReport
                    .ReportCode = "89007"
                    .AddParameters(txtNoBukti.Text.Trim, False)
                    ' Report 89007 takes the transaction number as its parameter. Whatever
                    ' UrlPrintPreview returns is written straight into the response.
                    Response.Write(.UrlPrintPreview(Context.Request.Url.Host, "medicalrecord"))
                End With
                myReport.Dispose()
                myReport = Nothing
        End Select
    End Sub
End Class
End Namespace
