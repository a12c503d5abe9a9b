#Region " Imports "
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.BussinessRules
Imports DRAVANIX.Common

Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.IO
Imports Telerik.Web.UI
#End Region
Namespace Web.Permintaan
''' <summary>
''' Web page that edits one PermintaanBarangHD record, keyed by nominta and shown in txtNoBukti,
''' together with its PermintaanBarangDT rows listed in gridPermintaan. Rows are added one at a time
''' through panelPermintaanAddNewRow, or several at once through the PanelCLPermintaan checklist.
''' Both paths call _save first, so the PermintaanBarangHD record exists and has a number before any
''' PermintaanBarangDT row is written. chkPosting decides which toolbar buttons, grid columns and
''' add buttons are available.
''' </summary>
Public Class PermintaanBarang
    Inherits PageBase

#Region " Private Const "
    ''' <summary>
    ''' Key passed to the page's permission checks (the default indexer, AllowEdit, AllowDelete) and
    ''' used as the toolbar's MenuID.
    ''' </summary>
    Private MODULE_ID As String = "83012"
#End Region

#Region " Form Elements "
    Private _kdlokasi As String = String.Empty
    Private _kdgudang As String = String.Empty
    Private _kdpemakai As String = String.Empty
    Private _satuan As String = String.Empty
    Private _kdbarang As String = String.Empty
    ''' <summary>
    ''' Set to True only by the Approve toolbar button and then passed to _save as the posting flag.
    ''' Page fields are rebuilt on every request, so this value never carries over from one postback
    ''' to the next.
    ''' </summary>
    Private _post As Boolean = False
#End Region



#Region " Web Form Designer Generated Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

#Region " Event Handlers "

    ''' <summary>
    ''' The permission check runs on every request, postbacks included. The setup below runs only on
    ''' the first load. InitField must fill the drop-down lists before prepareScreen or _Open try to
    ''' select values in them.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Access is refused by throwing, so no part of the page is rendered for a user without
        ' permission on MODULE_ID.
        If Not Me(MODULE_ID) Then
            Throw New Exception("ACCESS DENIED<br/>You might not have permission to view this directory or page.<br/>If you believe you should be able to view this directory or page, please contact your System Administrator.")
        End If
        If Not IsPostBack Then
            Me.CSSToolbar.UserGroupID = LoggedOnUserGroupID.Trim
            Me.CSSToolbar.MenuID = MODULE_ID.Trim

            setToolbarVisibleButton()

            InitField()

            ' A non-blank ID in the query string means an existing document should be opened
            ' instead of a blank form.
            Dim _isOpen As Boolean = ReadQueryString()

            If _isOpen Then
                ' prepareScreen blanks txtNoBukti, so the requested ID has to be written after it
                ' and before _Open reads it.
                prepareScreen()
                txtNoBukti.Text = Trim(Request.QueryString("ID"))
                _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
            Else
                prepareScreen()
            End If

            ' The add-row panel starts hidden. The grid's _AddNewRow and __edit commands show it.
            CommonFunction.ShowPanel(panelPermintaanAddNewRow, False)

            ' The client dialog writes the chosen number into txtNoBukti. Its TextChanged handler
            ' then reloads the document on the next postback.
            lbtnNoBukti.Attributes.Add("OnClick", "ShowDialogMintaBarang('" & txtNoBukti.ClientID & "');")

            ' On key down, the current textbox value and the lookup key 'nominta' are handed to
            ' the client-side HookKeyCode helper.
            txtNoBukti.Attributes.Add( _
                "OnKeyDown", _
                 "HookKeyCode(urlbmintabarang," & _
                 "document.getElementById('" + txtNoBukti.ClientID & "').value," & _
                 "'" + txtNoBukti.ClientID & "','nominta');" _
                )

            lbtnGudang.Attributes.Add("OnClick", "ShowDialogGudang('" & txtKodeGudang.ClientID & "');")
            txtKodeGudang.Attributes.Add( _
                "OnKeyDown", _
                 "HookKeyCode(urlbgudang," & _
                 "document.getElementById('" + txtKodeGudang.ClientID & "').value," & _
                 "'" + txtKodeGudang.ClientID & "','kdgudang');" _
            )
            ' The warehouse and location are read in the browser when the button is clicked, so
            ' the item lookup follows whatever is on screen at that moment, not the values at page
            ' load.
            lBtnKodeItem.Attributes.Add("OnClick", "sDlgBrgByGL('" & txtKodeItem.ClientID & "',document.getElementById('" & txtKodeGudang.ClientID & "').value,document.getElementById('" & ddlLokasi.ClientID & "').value);")

            ' The client dialog's return value is returned from OnClick, so a false answer cancels
            ' the postback and _Void never runs.
            btnUnposting.Attributes.Add("OnClick", "return dlgUnpostData();")

            ' Binds every data-bound expression on the page once. After that, _Open rebinds the
            ' page each time a document is loaded.
            Me.DataBind()
        End If
    End Sub

    ''' <summary>
    ''' Rewires the item lookup so it is filtered by the selected line. The existing handlers are
    ''' removed and then replaced. The line value is JavaScript-encoded because it is placed inside
    ''' single-quoted script text.
    ''' </summary>
    Private Sub ddlLineItem_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlLineItem.SelectedIndexChanged
        lBtnKodeItem.Attributes.Remove("OnClick")
        txtKodeItem.Attributes.Remove("OnKeyDown")
        If ddlLineItem.SelectedItem.Value.Trim.Length > 0 Then
            lBtnKodeItem.Attributes.Add("OnClick", "ShowDialogItemPerLine('" & txtKodeItem.ClientID & "', '" & System.Web.HttpUtility.JavaScriptStringEncode(ddlLineItem.SelectedItem.Value) & "');")
            txtKodeItem.Attributes.Add( _
            "OnKeyDown", _
             "HookKeyCode(urlbitemperline, document.getElementById('" + txtKodeItem.ClientID + "').value, '" + txtKodeItem.ClientID + "', 'kditem', '&gp=" + System.Web.HttpUtility.JavaScriptStringEncode(ddlLineItem.SelectedItem.Value) + "');" _
             )
        Else
            ' With no line selected, '%' is sent in place of a line code, both to the dialog and
            ' in the '&gp=' argument.
            lBtnKodeItem.Attributes.Add("OnClick", "ShowDialogItemPerLine('" & txtKodeItem.ClientID & "', '%');")
            txtKodeItem.Attributes.Add( _
                        "OnKeyDown", _
                         "HookKeyCode(urlbitemperline, document.getElementById('" + txtKodeItem.ClientID + "').value, '" + txtKodeItem.ClientID + "', 'kditem', '&gp=%');" _
                         )
        End If
    End Sub

    ''' <summary>
    ''' The location list is rebuilt for the new warehouse code, so any location selected before is
    ''' lost. The warehouse name label is then refreshed.
    ''' </summary>
    Private Sub txtKodeGudang_TextChanged(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles txtKodeGudang.TextChanged
        CommonFunction.SetDropDownLisToLokasi(ddlLokasi, txtKodeGudang.Text.Trim, False)
        _openGudang()
    End Sub

    ''' <summary>
    ''' Hides the add-row panel, so a row being edited for the previous number is not left on screen
    ''' while another document loads.
    ''' </summary>
    Private Sub txtNoBukti_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNoBukti.TextChanged
        CommonFunction.ShowPanel(panelPermintaanAddNewRow, False)
        _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
    End Sub

    ''' <summary>
    ''' A blank code resets the add-row fields. Otherwise the item is looked up and its name, units,
    ''' factor and quantity are filled in.
    ''' </summary>
    Private Sub txtKodeItem_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtKodeItem.TextChanged
        If txtKodeItem.Text.Trim.Length > 0 Then
            _OpenItem(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
        Else
            clearAddNewRow()
        End If

    End Sub

    Private Sub btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDone.Click
        CommonFunction.ShowPanel(panelPermintaanAddNewRow, False)
        clearAddNewRow()
    End Sub

    ''' <summary>
    ''' Three gates run before the row is written: page validation, then the check that the user
    ''' group may transact in this warehouse and location (with the "FM_" argument), then
    ''' AddNewPermintaan's own duplicate check.
    ''' </summary>
    Private Sub btnClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddNewRow.Click
        Me.Page.Validate()
        If Not Me.Page.IsValid Then
            Exit Sub
        End If

        If Not DRAVANIX.Common.Methods.OtorisasiUserGroupGudangLokasi(LoggedOnUserGroupID.Trim, txtKodeGudang.Text.Trim, ddlLokasi.SelectedItem.Value.Trim, "FM_") Then
            CommonFunction.MsgBox(Me, "Anda Tidak Memiliki Otorisasi Untuk Melakukan Transaksi Di Gudang " & lblNamaGudang.Text.Trim & " dan Lokasi " & ddlLokasi.SelectedItem.Text.Trim)
            Exit Sub
        End If

        AddNewPermintaan()
    End Sub

    ''' <summary>
    ''' A unit change refreshes txtFaktor from the faktor table for the current item and the new
    ''' unit. When no factor row exists, it falls back to 1.
    ''' </summary>
    Private Sub ddlSatuan_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlSatuan.SelectedIndexChanged
        _satuan = Me.ddlSatuan.SelectedItem.Value.Trim
        _kdbarang = Me.txtKodeItem.Text.ToString
        _PilihSatuan(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
        _OpenFaktor(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord, 1)

    End Sub

    Private Sub btnUnposting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnposting.Click
        _Void()
    End Sub

    ''' <summary>
    ''' Bagian and Deskripsi are checked here, before the checklist opens. _save rejects both later,
    ''' and that would otherwise happen only after the user had ticked items.
    ''' </summary>
    Private Sub btnCLPermintaan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCLPermintaan.Click
        Me.Page.Validate()
        If Not Me.Page.IsValid Then
            Exit Sub
        End If

        If ddlPemakai.SelectedItem.Value.Trim = String.Empty Then
            CommonFunction.MsgBox(Me, "Bagian belum dipilih.")
            Exit Sub
        End If

        If ddlDeskripsi.SelectedItem.Value.Trim = String.Empty Then
            CommonFunction.MsgBox(Me, "Deskripsi belum dipilih.")
            Exit Sub
        End If

        ' Only one of the header and checklist panels is visible at a time.
        ' btnSavePermintaan_Click and btnCancel_Click switch back.
        CommonFunction.ShowPanel(panelHeader, False)
        CommonFunction.ShowPanel(panelPermintaanAddNewRow, False)
        CommonFunction.ShowPanel(PanelCLPermintaan, True)

        ' Fills listSearch. Its item commands go to HandleItemSearchCommand, which loads matching
        ' inventory into gridCLPermintaan.
        _GetSearchList()

    End Sub

    Private Sub btnSavePermintaan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSavePermintaan.Click
        Me.Page.Validate()
        If Not Me.Page.IsValid Then
            Exit Sub
        End If

        ' SavePermintaan throws when nothing is ticked or a ticked quantity is 0. In that case the
        ' panel switch below does not run.
        SavePermintaan()

        CommonFunction.ShowPanel(panelHeader, True)
        CommonFunction.ShowPanel(panelPermintaanAddNewRow, False)
        CommonFunction.ShowPanel(PanelCLPermintaan, False)

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        CommonFunction.ShowPanel(panelHeader, True)
        CommonFunction.ShowPanel(panelPermintaanAddNewRow, False)
        CommonFunction.ShowPanel(PanelCLPermintaan, False)
    End Sub

    ''' <summary>
    ''' Adds the row-colouring script to each checkbox in the checklist grid. Header, footer and
    ''' pager rows are skipped.
    ''' </summary>
    Private Sub gridCLPermintaan_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridCLPermintaan.ItemCreated
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            Dim _chkPesan As CheckBox = CType(e.Item.FindControl("_chkPesan"), CheckBox)
            Dim _txtQtySisa As TextBox = CType(e.Item.FindControl("txtQtySisa"), TextBox)
            Dim _lblSatuan As Label = CType(e.Item.FindControl("_lblSatuanKc"), Label)

            Dim dv As DataRowView = CType(e.Item.DataItem, DataRowView)
            ' DataItem is Nothing when rows are rebuilt from view state on a postback instead of
            ' by DataBind. The method stops early in that case.
            If dv Is Nothing Then
                Exit Sub
            End If
            _chkPesan.Attributes.Add("OnClick", "javascript:colorRow(this);")

        End If

    End Sub

    ''' <summary>
    ''' Header, pager and footer rows get nothing. Each data row's delete button gets a client
    ''' confirmation, and a false answer cancels the postback.
    ''' </summary>
    Private Sub gridItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridPermintaan.ItemCreated
        Select Case e.Item.ItemType

            Case ListItemType.Header

            Case ListItemType.Pager

            Case ListItemType.Footer

            Case ListItemType.Item, ListItemType.AlternatingItem
                'Tambahkan event JavaScript pada Button
                Dim _button As ImageButton = CType(e.Item.FindControl("__ibtnDelete"), ImageButton)
                If _button IsNot Nothing Then
                    _button.Attributes.Add("OnClick", "javascript:return dlgDeleteRecordInGrid();")
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Handles the row commands of gridPermintaan. Each command that works on an existing row first
    ''' copies that row's Guid key into txtCounter, which the delete and save paths read.
    ''' </summary>
    Private Sub gridPermintaan_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles gridPermintaan.ItemCommand
        System.Diagnostics.Debug.WriteLine(e.CommandName)
        Select Case e.CommandName
            Case "_AddNewRow"
                CommonFunction.ShowPanel(panelPermintaanAddNewRow, True)
                clearAddNewRow()
                CommonFunction.Focus(Me, txtKodeItem.ClientID)

            Case "_QuickPicks"
                ' Same checks as btnCLPermintaan_Click, reached from a grid command instead of the
                ' button.
                Me.Page.Validate()
                If Not Me.Page.IsValid Then
                    Exit Sub
                End If

                If ddlPemakai.SelectedItem.Value.Trim = String.Empty Then
                    CommonFunction.MsgBox(Me, "Bagian belum dipilih.")
                    Exit Sub
                End If

                If ddlDeskripsi.SelectedItem.Value.Trim = String.Empty Then
                    CommonFunction.MsgBox(Me, "Deskripsi belum dipilih.")
                    Exit Sub
                End If

                CommonFunction.ShowPanel(panelHeader, False)
                CommonFunction.ShowPanel(panelPermintaanAddNewRow, False)
                CommonFunction.ShowPanel(PanelCLPermintaan, True)

                _GetSearchList()

            Case "__delete"
                Dim _lblKodeItem As Label = CType(e.Item.FindControl("_lblKodeItem"), Label)
                ' DataKeys holds one Guid per row. It is stored as text in txtCounter because
                ' _deletePermintaan reads the key from there, not from the grid.
                txtCounter.Text = CType(gridPermintaan.DataKeys(e.Item.ItemIndex), Guid).ToString
                If Not _lblKodeItem Is Nothing Then
                    _deletePermintaan(_lblKodeItem.Text)
                End If

            ' Loads the row into the add-row panel for editing. Because txtCounter now holds the
            ' row's key, the next AddNewPermintaan updates this row instead of inserting a new
            ' one.
            Case "__edit"
                CommonFunction.ShowPanel(panelPermintaanAddNewRow, True)

                Dim _lblKodeSupplier As Label = CType(e.Item.FindControl("_lblKodeSupplier"), Label)
                Dim _lblNamaSupplier As Label = CType(e.Item.FindControl("_lblNamaSupplier"), Label)
                Dim _lblKodeItem As Label = CType(e.Item.FindControl("_lblKodeItem"), Label)
                Dim _lblNamaItem As Label = CType(e.Item.FindControl("_lblNamaItem"), Label)
                Dim _lblKuantitas As Label = CType(e.Item.FindControl("_lblKuantitas"), Label)
                Dim _lblSatuan As Label = CType(e.Item.FindControl("_lblSatuan"), Label)
                Dim _lblFaktor As Label = CType(e.Item.FindControl("_lblFaktor"), Label)
                Dim _lblHarga As Label = CType(e.Item.FindControl("_lblHarga"), Label)
                Dim _lblDiskon As Label = CType(e.Item.FindControl("_lblDiskon"), Label)
                Dim _lblSubTotal As Label = CType(e.Item.FindControl("_lblSubTotal"), Label)
                Dim _lblJenisItem As Label = CType(e.Item.FindControl("_lblJenisItem"), Label)
                txtCounter.Text = CType(gridPermintaan.DataKeys(e.Item.ItemIndex), Guid).ToString
                ' txtKodeItem must be set before loadSatuanItem, which reads it to fill ddlSatuan.
                ' The unit list must be filled before the row's unit is selected at the end of
                ' this branch.
                txtKodeItem.Text = Trim(_lblKodeItem.Text)

                Dim _inventoryItem As New inventoryItem
                loadSatuanItem(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
                ' The item code is locked while editing, so the row keeps its code. clearAddNewRow
                ' unlocks it again.
                txtKodeItem.Enabled = False

                txtNamaItem.Text = Trim(_lblNamaItem.Text)
                txtKuantitas.Text = Trim(_lblKuantitas.Text)
                txtFaktor.Text = Trim(_lblFaktor.Text)
                _inventoryItem.KdBarang = New SqlTypes.SqlString(txtKodeItem.Text.Trim)
                _inventoryItem.SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
                ' The item type text is looked up in the "JNITEMFM" standard field group using the
                ' inventory item's Jenis value.
                txtJenisItem.Text = CommonFunction.GetNmUserFromSTDFIELDDT("JNITEMFM", _inventoryItem.Jenis.ToSqlString)
                _inventoryItem.Dispose()
                _inventoryItem = Nothing
                CommonFunction.SelectListItem(ddlSatuan, Trim(_lblSatuan.Text))
        End Select

    End Sub

#End Region

#Region " Private Method "

    ''' <summary>
    ''' Baseline toolbar for an unposted document. Void and Print are hidden. Save and Approve
    ''' follow the edit right, and Delete follows the delete right. _Open changes this set for
    ''' posted documents.
    ''' </summary>
    Private Sub setToolbarVisibleButton()
        With Me.CSSToolbar
            .VisibleButton(CSSToolbarItem.tidVoid) = False
            .VisibleButton(CSSToolbarItem.tidPrint) = False
            .VisibleButton(CSSToolbarItem.tidSave) = Me.AllowEdit(Me.MODULE_ID.Trim)
            .VisibleButton(CSSToolbarItem.tidApprove) = Me.AllowEdit(Me.MODULE_ID.Trim)
            .VisibleButton(CSSToolbarItem.tidDelete) = Me.AllowDelete(Me.MODULE_ID.Trim)

        End With
    End Sub

    ''' <summary>
    ''' Approve saves with the posting flag set. Save keeps posting False. Next and Previous ask
    ''' SelectOne for the record next to the current nominta. When none exists, _Open leaves the
    ''' screen as it is.
    ''' </summary>
    Private Sub mdlToolbar_commandBarClick(ByVal sender As System.Object, ByVal e As CSSToolbarItem) Handles CSSToolbar.CSSToolbarItemClick
        Select Case e
            Case CSSToolbarItem.tidApprove
                _post = True
                _save(_post)

            Case CSSToolbarItem.tidVoid
                _Void()

            Case CSSToolbarItem.tidDelete
                _deleteNoBukti()

            Case CSSToolbarItem.tidNew
                CommonFunction.ShowPanel(panelPermintaanAddNewRow, False)
                prepareScreen()

            Case CSSToolbarItem.tidNext
                CommonFunction.ShowPanel(panelPermintaanAddNewRow, False)
                clearAddNewRow()
                _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.NextRecord)

            Case CSSToolbarItem.tidPrevious
                CommonFunction.ShowPanel(panelPermintaanAddNewRow, False)
                clearAddNewRow()
                _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.PreviousRecord)

            Case CSSToolbarItem.tidSave

                _save()

        End Select
    End Sub

    ''' <summary>
    ''' Returns True only when ID has a non-blank value after trimming. VB's Trim turns a missing ID
    ''' (Nothing) into an empty string, so a missing ID also gives False.
    ''' </summary>
    Private Function ReadQueryString() As Boolean
        'read query string from URL
        Dim _isOpen As String = Request.QueryString("ID")

        If Len(Trim(_isOpen)) > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Fills Bagian from the "UNITRS" group and Deskripsi from the "DESCMINTA" group, then the line
    ''' list. Runs once, on the first load.
    ''' </summary>
    Private Sub InitField()
        CommonFunction.SetDropDownLisToStdDataOrderByNmKdUser(ddlPemakai, "UNITRS", False)
        CommonFunction.SetDropDownLisToStdDataOrderByNmKdUser(ddlDeskripsi, "DESCMINTA", False)
        ddlDeskripsi.SelectedIndex = 2
        CommonFunction.SetDropDownLisToKelompokItem(ddlLineItem, True)
    End Sub

    ''' <summary>
    ''' Resets the form to a new, unsaved document. The number is blank, today's date is set, the
    ''' posting box is cleared, and the grid is reloaded for the blank number. The edit and delete
    ''' columns and the toolbar are restored for editing.
    ''' </summary>
    Private Sub prepareScreen()
        Dim _setvar As New SetVar
        txtNoBukti.Text = String.Empty

        txtKodeGudang.Text = _kdgudang.Trim
        _openGudang()
        chkPosting.Checked = False
        calTglMinta.selectedDate = Date.Now

        ' The location list can only be built once a warehouse code exists. Otherwise it is
        ' emptied so no stale locations remain.
        If txtKodeGudang.Text.Trim.Length > 0 Then
            CommonFunction.SetDropDownLisToLokasi(ddlLokasi, txtKodeGudang.Text.Trim, False)
            CommonFunction.SelectListItem(ddlLokasi, _kdlokasi.Trim)
        Else
            If ddlLokasi.Items.Count > 0 Then
                ddlLokasi.Items.Clear()
            End If
        End If

        CommonFunction.SelectListItem(ddlPemakai, _kdpemakai.Trim)
        CommonFunction.SelectListItem(ddlDeskripsi, String.Empty)

        clearAddNewRow()

        UpdateViewGridPermintaan()

        setToolbarVisibleButton()

        gridPermintaan.Columns(0).Visible = True
        gridPermintaan.Columns(1).Visible = True

        CommonFunction.ShowPanel(pnlposting, False)

        CommonFunction.ShowPanel(PanelCLPermintaan, False)
        CommonFunction.ShowPanel(panelInfopermintaanbarangbelumproses, False)

        ' The checklist entry is available only to users with the edit right on this module.
        Me.btnCLPermintaan.Enabled = Me.AllowEdit(MODULE_ID)
    End Sub

    ''' <summary>
    ''' Resets the add-row panel to the state needed for a fresh insert. An empty txtCounter makes
    ''' AddNewPermintaan insert. txtKodeItem is unlocked after an edit. Quantity goes back to 0.00
    ''' and factor to 1.00.
    ''' </summary>
    Private Sub clearAddNewRow()
        txtCounter.Text = String.Empty
        ddlLineItem.SelectedIndex = 0
        lblKodeLine.Text = String.Empty
        txtKodeItem.Text = String.Empty
        txtKodeItem.Enabled = True
        txtNamaItem.Text = String.Empty

        txtJenisItem.Text = String.Empty

        If ddlSatuan.Items.Count > 0 Then
            ddlSatuan.Items.Clear()
        End If

        txtKuantitas.Text = "0.00"
        txtFaktor.Text = "1.00"
        ' Rows can be added only while the loaded document is not posted.
        If chkPosting.Checked = False Then
            btnAddNewRow.Enabled = True
        Else
            btnAddNewRow.Enabled = False
        End If
        CommonFunction.ShowPanel(panelInfopermintaanbarangbelumproses, False)
    End Sub

    ''' <summary>
    ''' Loads the document named by Max, or by txtNoBukti when Max is blank. _save passes a newly
    ''' generated number through Max. For Next or Previous, recStatus tells SelectOne to move from
    ''' that number.
    ''' </summary>
    Private Sub _Open(ByVal recStatus As DRAVANIX.BussinessRules.DRAVANIXRecStatus, Optional ByVal Max As String = "")
        Dim _PermintaanBarangHD As New PermintaanBarangHD
        With _PermintaanBarangHD
            If Len(Trim(Max)) = 0 Then
                .nominta = txtNoBukti.Text
            Else
                .nominta = Trim(Max)
            End If

            ' The number read back from the record replaces txtNoBukti, which matters for Next and
            ' Previous, where it differs from the number that was asked for.
            If .SelectOne(recStatus).Rows.Count > 0 Then
                txtNoBukti.Text = .nominta.Value
                calTglMinta.selectedDate = .tglminta.Value.Date
                txtKodeGudang.Text = .kdgudang.Value
                ' The location list is rebuilt for the loaded warehouse before the saved location
                ' is selected in it. Otherwise the selection would not find its item.
                CommonFunction.SetDropDownLisToLokasi(ddlLokasi, Trim(txtKodeGudang.Text), False)
                _openGudang()
                CommonFunction.SelectListItem(ddlLokasi, Trim(.kdlokasi.Value))
                CommonFunction.SelectListItem(ddlPemakai, .kdPemakai.Value.Trim)
                CommonFunction.SelectListItem(ddlDeskripsi, .kdDeskripsi.Value.Trim)
                chkPosting.Checked = .posting.Value

                ' A posted document is read-only here. Adding is disabled, the edit and delete
                ' columns are hidden, and the posting panel is shown. Only Void stays on the
                ' toolbar, for users with the edit right, and the checklist is disabled.
                If chkPosting.Checked = True Then
                    btnAddNewRow.Enabled = False
                    gridPermintaan.Columns(0).Visible = False
                    gridPermintaan.Columns(1).Visible = False
                    CommonFunction.ShowPanel(pnlposting, True)
                    With Me.CSSToolbar
                        .VisibleButton(CSSToolbarItem.tidApprove) = False
                        .VisibleButton(CSSToolbarItem.tidSave) = False
                        .VisibleButton(CSSToolbarItem.tidDelete) = False
                        .VisibleButton(CSSToolbarItem.tidVoid) = Me.AllowEdit(Me.MODULE_ID.Trim)
                    End With
                    Me.btnCLPermintaan.Enabled = False

                Else
                    btnAddNewRow.Enabled = True
                    gridPermintaan.Columns(0).Visible = True
                    gridPermintaan.Columns(1).Visible = True
                    CommonFunction.ShowPanel(pnlposting, False)
                    setToolbarVisibleButton()
                    Me.btnCLPermintaan.Enabled = Me.AllowEdit(MODULE_ID)
                End If

            Else
                ' With no record found, Next and Previous stop here, so the screen, the page
                ' binding and the grid all stay as they were. A current-record lookup instead
                ' blanks the form below.
                If Not recStatus = DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord Then
                    Exit Sub
                End If

                txtNoBukti.Text = String.Empty
                txtKodeGudang.Text = String.Empty
                lblNamaGudang.Text = String.Empty
                ddlLokasi.Items.Clear()
                ddlPemakai.SelectedItem.Selected = False
                ddlDeskripsi.SelectedItem.Selected = False
                chkPosting.Checked = False
                calTglMinta.selectedDate = Date.Now

                setToolbarVisibleButton()
                gridPermintaan.Columns(0).Visible = False
                gridPermintaan.Columns(1).Visible = False
                CommonFunction.ShowPanel(pnlposting, False)
                Me.btnCLPermintaan.Enabled = Me.AllowEdit(MODULE_ID)
            End If
        End With
        _PermintaanBarangHD.Dispose()
        _PermintaanBarangHD = Nothing

        ' Rebinds the whole page, then reloads the rows for whatever number txtNoBukti holds now.
        Me.Page.DataBind()
        UpdateViewGridPermintaan()

    End Sub

    ''' <summary>
    ''' Deletes the whole document. A blank number does nothing. All PermintaanBarangDT rows for the
    ''' number go first, then the PermintaanBarangHD record. The screen resets only when that Delete
    ''' returns True.
    ''' </summary>
    Private Sub _deleteNoBukti()
        If Len(txtNoBukti.Text.Trim) = 0 Then
            Exit Sub
        End If

        _deleteAllPermintaan()
        Dim _permintaanBarangHD As New PermintaanBarangHD
        With _permintaanBarangHD
            .nominta = txtNoBukti.Text.Trim
            If .Delete = True Then
                prepareScreen()
            End If
        End With
        _permintaanBarangHD.Dispose()
        _permintaanBarangHD = Nothing
    End Sub

    ''' <summary>
    ''' Writes the PermintaanBarangHD record from the header fields. It stops with a message when
    ''' Pemakai or Deskripsi is unselected, or when the user group may not transact in the warehouse
    ''' and location. AddNewPermintaan and SavePermintaan call it before writing rows, so each row
    ''' addition also re-saves the header with posting False.
    ''' </summary>
    Private Sub _save(Optional ByVal fposting As Boolean = False, Optional ByVal fpostingtrm As Boolean = False)
        Me.Page.Validate()
        If Not Me.Page.IsValid Then
            Exit Sub
        End If

        If Me.ddlPemakai.SelectedItem.Value.Trim = String.Empty Then
            CommonFunction.MsgBox(Me, "Maaf, Pemakai belum dipilih. Penyimpanan tidak bisa dilanjutkan.")
            Exit Sub
        End If

        If Me.ddlDeskripsi.SelectedItem.Value.Trim = String.Empty Then
            CommonFunction.MsgBox(Me, "Maaf, Deskripsi belum dipilih. Penyimpanan tidak bisa dilanjutkan.")
            Exit Sub
        End If

        If Not DRAVANIX.Common.Methods.OtorisasiUserGroupGudangLokasi(LoggedOnUserGroupID.Trim, txtKodeGudang.Text.Trim, ddlLokasi.SelectedItem.Value.Trim, "FM_") Then
            CommonFunction.MsgBox(Me, "Anda Tidak Memiliki Otorisasi Untuk Melakukan Transaksi Di Gudang " & lblNamaGudang.Text.Trim & " dan Lokasi " & ddlLokasi.SelectedItem.Text.Trim)
            Exit Sub
        End If

        Dim _noBukti As String = ""
        Dim _setnolokasi As Integer = 1
        Dim _PermintaanBarangHD As New PermintaanBarangHD
        Dim _flag As Boolean = False
        With _PermintaanBarangHD
            .nominta = txtNoBukti.Text

            ' Whether a record already exists for the number as typed. This decides Update or
            ' Insert below and is worked out before any new number is generated.
            _flag = (.SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0)

            If Len(Trim(txtNoBukti.Text)) = 0 Then
                ' A blank number gets a new one from SetnoPBRG based on the current time. It is
                ' kept in _noBukti so _Open can load the new record at the end.
                _noBukti = .SetnoPBRG(System.DateTime.Now).Value
                .nominta = _noBukti.Trim
            Else
                .nominta = txtNoBukti.Text.Trim
            End If

            .tglminta = calTglMinta.selectedDate
            .posting = fposting
            .kdgudang = txtKodeGudang.Text.Trim
            .kdlokasi = ddlLokasi.SelectedItem.Value.Trim
            .Keterangan = txtKeterangan.Text.Trim.ToUpper
            .kdPemakai = ddlPemakai.SelectedItem.Value.Trim
            .kdDeskripsi = ddlDeskripsi.SelectedItem.Value.Trim
            .User = LoggedOnUserID.Trim.ToUpper


            If _flag Then
                .Update()
            Else
                .Insert()
            End If

            ' Posting is written separately through UpdateStatusPosting, after the Insert or
            ' Update.
            If fposting = True Then
                .UpdateStatusPosting()
            End If


        End With
        _PermintaanBarangHD.Dispose()
        _PermintaanBarangHD = Nothing

        ' _noBukti is non-empty only when a number was just generated. Otherwise the empty
        ' argument makes _Open use txtNoBukti.
        _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord, _noBukti)
    End Sub

    ''' <summary>
    ''' Unposts the document. This is allowed only while SelectByNoMinta_BelumProses still returns
    ''' rows for the number. With none, a message is shown and nothing changes.
    ''' </summary>
    Private Sub _Void()


        If txtNoBukti.Text.Trim.Length = 0 Then
            Exit Sub
        End If

        Dim _PermintaanBarangDT As New PermintaanBarangDT
        With _PermintaanBarangDT
            .nominta = txtNoBukti.Text.Trim
            If .SelectByNoMinta_BelumProses().Rows.Count = 0 Then
                CommonFunction.MsgBox(Me, "Maaf, Permintaan dengan No. Bukti : " & txtNoBukti.Text.Trim & " telah diproses oleh Bagian Gudang Umum; Pembatalan tidak bisa dilanjutkan.")
                _PermintaanBarangDT.Dispose()
                _PermintaanBarangDT = Nothing
                Exit Sub
            End If
        End With
        _PermintaanBarangDT.Dispose()
        _PermintaanBarangDT = Nothing

        ' Posting is cleared through UpdateStatusPosting, and the user is recorded. The reload
        ' then restores the editable toolbar and grid columns.
        Dim _PermintaanBarangHD As New PermintaanBarangHD
        With _PermintaanBarangHD
            .nominta = txtNoBukti.Text.Trim
            .posting = False
            .User = LoggedOnUserID
            .UpdateStatusPosting()
        End With
        _PermintaanBarangHD.Dispose()
        _PermintaanBarangHD = Nothing

        _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)

    End Sub

    ''' <summary>
    ''' Deletes the single PermintaanBarangDT row identified by the document number and the Guid in
    ''' txtCounter. The grid command fills txtCounter just before calling this. The add-row panel
    ''' and the grid are then refreshed.
    ''' </summary>
    Private Sub _deletePermintaan(ByVal ItemID As String)
        Dim _PermintaanBarangDT As New PermintaanBarangDT
        With _PermintaanBarangDT
            .nominta = txtNoBukti.Text
            .Counter = New SqlGuid(txtCounter.Text)
            .Delete()
        End With
        _PermintaanBarangDT.Dispose()
        _PermintaanBarangDT = Nothing
        clearAddNewRow()
        UpdateViewGridPermintaan()
    End Sub


    ''' <summary>
    ''' Deletes every PermintaanBarangDT row for the current number. _deleteNoBukti calls it before
    ''' removing the header.
    ''' </summary>
    Private Sub _deleteAllPermintaan()
        Dim _PermintaanBarangDT As New PermintaanBarangDT
        With _PermintaanBarangDT
            .nominta = Trim(txtNoBukti.Text)
            .DeleteByNoMinta()
        End With
        _PermintaanBarangDT.Dispose()
        _PermintaanBarangDT = Nothing
    End Sub

    ''' <summary>
    ''' Adds or updates one row from the add-row panel. _CekPerItem throws if the item code is
    ''' already in the document. _save then ensures the header exists and has a number. When that
    ''' number is still blank, for example because _save stopped on a missing selection, no row is
    ''' written.
    ''' </summary>
    Private Sub AddNewPermintaan(Optional ByVal fpostingdt As Boolean = False)
        Me.Page.Validate()
        If Not Me.Page.IsValid Then
            Exit Sub
        End If

        _CekPerItem()

        _save()
        If Len(Trim(txtNoBukti.Text)) = 0 Then
            Exit Sub
        End If
        Dim _PermintaanBarangDT As New PermintaanBarangDT
        Dim _isSuccess As Boolean = False
        Dim _isContinue As Boolean = False

        With _PermintaanBarangDT
            .nominta = txtNoBukti.Text.Trim

            ' An empty txtCounter means a new row. A filled one updates only when a row with that
            ' Guid still exists for this number, and otherwise inserts.
            If Len(Trim(txtCounter.Text)) = 0 Then
                _isContinue = False
            Else
                .Counter = New SqlGuid(txtCounter.Text.Trim)
                _isContinue = (.SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0)
            End If

            .nominta = txtNoBukti.Text.Trim
            .KdLine = lblKodeLine.Text.Trim
            .Kdbarang = txtKodeItem.Text.Trim.ToUpper
            .Satuan = ddlSatuan.SelectedItem.Value.Trim
            ' CDbl parses with the current culture and throws on non-numeric text. With a comma
            ' group separator, a factor shown as "1,500.00" parses to 1500.
            .Faktor = CDbl(txtFaktor.Text)
            .QtyMinta = CDbl(txtKuantitas.Text)
            .User = LoggedOnUserID.Trim.ToUpper

            If _isContinue Then
                .Counter = New SqlGuid(txtCounter.Text)
                _isSuccess = .Update
            Else
                _isSuccess = .Insert
            End If

            ' The panel is cleared only after a successful write, so a failed Insert or Update
            ' leaves the entered values on screen.
            If _isSuccess Then
                UpdateViewGridPermintaan()
                clearAddNewRow()
            End If
        End With
        _PermintaanBarangDT.Dispose()
        _PermintaanBarangDT = Nothing
    End Sub

    ''' <summary>
    ''' Loads all rows for txtNoBukti into gridPermintaan. It caches the DataView in
    ''' Session("DictatedDV") so BindDataGrid can re-sort it without another query.
    ''' </summary>
    Private Sub UpdateViewGridPermintaan()
        Dim _dtb As DataTable
        Dim _PermintaanBarangDT As New PermintaanBarangDT

        With _PermintaanBarangDT
            .nominta = txtNoBukti.Text.Trim
            _dtb = .SelectByNoMinta(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
        End With
        _PermintaanBarangDT.Dispose()
        _PermintaanBarangDT = Nothing
        gridPermintaan.DataSource = _dtb.DefaultView
        gridPermintaan.DataBind()
        Session("DictatedDV") = _dtb.DefaultView
    End Sub

    ''' <summary>
    ''' Fills the add-row panel from the inventory item in txtKodeItem. A discontinued item (Disctn
    ''' True) clears the panel instead. For a found item, the stock unit Satuankc is selected, its
    ''' factor is loaded, the quantity defaults to 1, and open requests for the same item are shown.
    ''' </summary>
    Private Sub _OpenItem(ByVal recStatus As DRAVANIX.BussinessRules.DRAVANIXRecStatus)

        If txtKodeItem.Text.Trim.Length = 0 Then
            clearAddNewRow()
            Exit Sub
        End If

        Dim _inventoryItem As New inventoryItem
        With _inventoryItem
            .KdBarang = Trim(txtKodeItem.Text)
            If .SelectOne(recStatus).Rows.Count > 0 Then

                If .Disctn.Value Then
                    clearAddNewRow()
                    _inventoryItem.Dispose()
                    _inventoryItem = Nothing
                    Exit Sub
                End If

                If Not recStatus = DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord Then
                    txtKodeItem.Text = .KdBarang.Value
                End If

                txtNamaItem.Text = .Nmdesc1.Value.Trim
                lblKodeLine.Text = .kdLine.ToString.Trim.ToUpper

                If Me.ddlSatuan.Items.Count > 0 Then
                    Me.ddlSatuan.Items.Clear()
                End If

                ' The item type text comes from the "JNITEMFM" standard field group, as in the
                ' grid's __edit command.
                txtJenisItem.Text = CommonFunction.GetNmUserFromSTDFIELDDT("JNITEMFM", .Jenis.ToSqlString)

                CommonFunction.SetDropDownLisToSatuan(ddlSatuan, Trim(txtKodeItem.Text), False)
                CommonFunction.SelectListItem(ddlSatuan, Trim(.Satuankc.Value))
                ' Loads the factor for the unit just selected, falling back to 1.
                _OpenFaktor(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord, 1)
                txtKuantitas.Text = "1"

                _GetInformasiPermintaanBlmProses()

            Else
                ' A missing item under Next or Previous leaves the panel as it is. A missing
                ' current item clears its name, units and quantity.
                If Not recStatus = DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord Then
                    Exit Sub
                End If

                txtNamaItem.Text = String.Empty
                ddlSatuan.Items.Clear()
                txtKuantitas.Text = "0.00"
            End If
        End With
        _inventoryItem.Dispose()
        _inventoryItem = Nothing
    End Sub


    ''' <summary>
    ''' Refreshes the factor after a unit change, but only when the item code still resolves to an
    ''' inventory item.
    ''' </summary>
    Private Sub _PilihSatuan(ByVal recStatus As DRAVANIX.BussinessRules.DRAVANIXRecStatus)
        If txtKodeItem.Text.Trim.Length = 0 Then
            Exit Sub
        End If

        Dim _inventoryItem As New inventoryItem
        With _inventoryItem
            .KdBarang = Trim(txtKodeItem.Text)

            If .SelectOne(recStatus).Rows.Count > 0 Then
                If Not recStatus = DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord Then
                    txtKodeItem.Text = .KdBarang.Value
                End If
                _OpenFaktor(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord, 1)
            End If
        End With
        _inventoryItem.Dispose()
        _inventoryItem = Nothing
    End Sub
    ''' <summary>
    ''' Sets txtFaktor from the faktor row for the current item and selected unit. It stops when
    ''' either one is missing. A factor of 1500 shows as "1,500.00". Without a row, opfaktor is
    ''' used, and the default 1 shows as "1".
    ''' </summary>
    Private Sub _OpenFaktor(ByVal recStatus As DRAVANIX.BussinessRules.DRAVANIXRecStatus, Optional ByVal opfaktor As Double = 1)
        If txtKodeItem.Text.Trim.Length = 0 Then
            Exit Sub
        End If

        If IsNothing(ddlSatuan.SelectedItem) Then
            Exit Sub
        End If


        Dim _faktor As New faktor
        With _faktor
            .KdBarang = txtKodeItem.Text.Trim
            .Satuanalt = ddlSatuan.SelectedItem.Value.Trim
            If .SelectOne(recStatus).Rows.Count > 0 Then
                txtFaktor.Text = Format(.Faktor.Value, "#,##0.00")
            Else
                txtFaktor.Text = opfaktor
            End If
        End With
        _faktor.Dispose()
        _faktor = Nothing
    End Sub

    Private Function _OpenFaktorSatuanBs() As Double
        If txtKodeItem.Text.Trim.Length = 0 Then
            Exit Function
        End If

        Dim _faktor As New faktor
        Dim _inventory As New inventoryItem
        Dim _SatuanBs As String

        With _faktor
            With _inventory
                .KdBarang = New SqlTypes.SqlString(txtKodeItem.Text.Trim)
                .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
                _SatuanBs = .Satuanbs.Value.Trim
            End With

            .KdBarang = New SqlTypes.SqlString(txtKodeItem.Text.Trim)
            .Satuanalt = New SqlTypes.SqlString(_SatuanBs)
            If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                Return (.Faktor.Value)
            Else
                Return 0
            End If
        End With

    End Function

    ''' <summary>
    ''' Fills the unit list for the item in txtKodeItem, and only when that item exists. The __edit
    ''' command uses it before selecting the row's saved unit.
    ''' </summary>
    Private Sub loadSatuanItem(ByVal recStatus As DRAVANIX.BussinessRules.DRAVANIXRecStatus)
        Dim _inventoryItem As New inventoryItem
        With _inventoryItem
            .KdBarang = Trim(txtKodeItem.Text)
            If .SelectOne(recStatus).Rows.Count > 0 Then
                If ddlSatuan.Items.Count > 0 Then
                    ddlSatuan.Items.Clear()
                End If
                CommonFunction.SetDropDownLisToSatuan(ddlSatuan, Trim(txtKodeItem.Text), False)
            End If
        End With
        _inventoryItem.Dispose()
        _inventoryItem = Nothing
    End Sub


    ''' <summary>
    ''' Prevents one item code from appearing twice in a document. It throws instead of returning,
    ''' so the exception stops AddNewPermintaan. A new document with a blank number is not checked.
    ''' </summary>
    Private Sub _CekPerItem()

        If Len(Trim(txtNoBukti.Text)) = 0 Then
            Exit Sub
        End If

        Dim _dtb As DataTable
        Dim _dataview As DataRow()

        Dim _i As Integer
        Dim _counter As String
        Dim _ii As Integer

        Dim _PermintaanBarangDT As New PermintaanBarangDT
        With _PermintaanBarangDT
            .nominta = Trim(txtNoBukti.Text)
            .Kdbarang = Trim(txtKodeItem.Text)

            _dtb = .SelectByKdBarang
        End With
        _PermintaanBarangDT.Dispose()
        _PermintaanBarangDT = Nothing
        ' Select with no filter returns every row returned for this number and item code.
        _dataview = _dtb.Select

        If _dataview.Length > 0 Then
            ' New row (no counter): any existing row with this item code is a duplicate.
            If Len(Trim(txtCounter.Text)) = 0 Then
                If _dataview.Length > 0 Then
                    _i = 1
                    Do While _i <= _dataview.Length
                        Throw New Exception("Anda telah memasukkan Item Permintaan Pembelian untuk Kode Item ini!")
                    Loop
                End If
            Else
                ' Editing a row: a match is allowed only when it is the row being edited. Any
                ' same-code row with a different counter throws. For example, editing row g1 with
                ' the code it already has passes.
                _ii = 1
                _counter = String.Empty

                Do While _ii <= _dataview.Length
                    _counter = _dataview(_ii - 1).Item("counter").ToString
                    If Not _counter = Trim(txtCounter.Text) Then

                        Throw New Exception("Anda telah memasukkan Item Permintaan Pembelian untuk Kode Item ini!")

                    End If
                    _ii = _ii + 1
                Loop
            End If
        End If

    End Sub

    ''' <summary>
    ''' Shows the warehouse name for txtKodeGudang, or blanks the label when the code is unknown.
    ''' </summary>
    Private Sub _openGudang()
        Dim _gudang As New gudang
        With _gudang
            .KdGudang = txtKodeGudang.Text.Trim
            If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                lblNamaGudang.Text = Trim(.NmGudang.Value)
            Else
                lblNamaGudang.Text = String.Empty
            End If
        End With
        _gudang.Dispose()
        _gudang = Nothing
    End Sub

    ''' <summary>
    ''' Lists not-yet-processed requests for the same warehouse, location and item. The info panel
    ''' is visible only when rows exist, but the grid is rebound either way, so old results never
    ''' stay on screen.
    ''' </summary>
    Private Function _GetInformasiPermintaanBlmProses() As Boolean

        Dim _PermintaanBarang As New PermintaanBarangDT
        Dim _dtb As New DataTable

        With _PermintaanBarang
            .KdGudang = txtKodeGudang.Text.Trim
            .KdLokasi = ddlLokasi.SelectedItem.Value.Trim
            .Kdbarang = txtKodeItem.Text.Trim
            _dtb = .SelectForInformasiPermintaanBlmProses

        End With

        If _dtb.Rows.Count > 0 Then
            CommonFunction.ShowPanel(panelInfopermintaanbarangbelumproses, True)
        Else
            CommonFunction.ShowPanel(panelInfopermintaanbarangbelumproses, False)
        End If

        griditembelumproses.DataSource = _dtb.DefaultView
        griditembelumproses.DataBind()

        _PermintaanBarang.Dispose()
        _PermintaanBarang = Nothing

    End Function

    ''' <summary>
    ''' Loads inventory items matching nmbarang into the checklist grid. It caches the view in
    ''' Session("DictatedDVCL") for sorting through BindDataGrid.
    ''' </summary>
    Private Sub UpdateViewGridCLPermintaan(Optional ByVal nmbarang As String = "")
        Dim _dtb As DataTable
        Dim _inventoryItem As New inventoryItem

        With _inventoryItem
            _dtb = .SelectInventoryAll(Trim(nmbarang))
            If _dtb.Rows.Count = 0 Then
                _dtb.Clear()
            End If
        End With
        _inventoryItem.Dispose()
        _inventoryItem = Nothing
        gridCLPermintaan.DataSource = _dtb.DefaultView
        gridCLPermintaan.DataBind()
        Session("DictatedDVCL") = _dtb.DefaultView
    End Sub

    ''' <summary>
    ''' Builds the table InsertPermintaan receives: line code, item code, quantity as Double, and
    ''' unit. ByRef replaces the caller's variable with the new table.
    ''' </summary>
    Private Sub createTmpTable(ByRef tbl As DataTable)
        tbl = New DataTable

        With tbl
            .Columns.Add("kdline", Type.GetType("System.String"))
            .Columns.Add("kdbarang", Type.GetType("System.String"))
            .Columns.Add("qty", Type.GetType("System.Double"))
            .Columns.Add("satuan", Type.GetType("System.String"))
        End With
    End Sub

    ''' <summary>
    ''' Collects the ticked checklist rows into the temporary table. It throws when a ticked
    ''' quantity is 0 or nothing is ticked. It then saves the header and inserts all collected rows
    ''' in one InsertPermintaan call.
    ''' </summary>
    Private Sub SavePermintaan()

        Dim i As Int32 = 0
        Dim _str As New Text.StringBuilder
        Dim _dtb As DataTable

        createTmpTable(_dtb)

        For Each item As DataGridItem In gridCLPermintaan.Items
            Dim _chkPesan As CheckBox = CType(item.FindControl("_chkPesan"), CheckBox)

            Dim _lblKodeItem As Label = CType(item.FindControl("_lblKdBarang"), Label)
            Dim _lblKodeLine As Label = CType(item.FindControl("_lblKdLine"), Label)
            Dim _txtQtySisa As TextBox = CType(item.FindControl("txtQtySisa"), TextBox)
            Dim _lblSatuanKc As Label = CType(item.FindControl("_lblSatuan"), Label)

            If _chkPesan.Checked = True Then
                i = i + 1
                Dim _dtr As DataRow
                _dtr = _dtb.NewRow
                _dtr("kdline") = Trim(_lblKodeLine.Text)
                _dtr("kdbarang") = Trim(_lblKodeItem.Text)
                ' The text is converted when it is stored in the Double column, so "2.5" becomes
                ' 2.5. Text that cannot be converted throws before the zero check.
                _dtr("qty") = Trim(_txtQtySisa.Text)

                If CDbl(_dtr("qty")) = 0 Then
                    Throw New Exception("Maaf, Qty barang yang dipilih ada yang sama dengan 0")
                End If

                _dtr("satuan") = Trim(_lblSatuanKc.Text)
                _dtb.Rows.Add(_dtr)
            End If
        Next

        If i = 0 Then
            Throw New Exception("Maaf, Anda belum memilih barang yang akan diminta !")
        End If

        CommonFunction.ShowPanel(panelHeader, True)
        CommonFunction.ShowPanel(panelPermintaanAddNewRow, False)
        CommonFunction.ShowPanel(PanelCLPermintaan, False)

        ' The same warehouse and location check as btnClick and _save. It is repeated here because
        ' the panels have already been switched back.
        If Not DRAVANIX.Common.Methods.OtorisasiUserGroupGudangLokasi(LoggedOnUserGroupID.Trim, txtKodeGudang.Text.Trim, ddlLokasi.SelectedItem.Value.Trim, "FM_") Then
            CommonFunction.MsgBox(Me, "Anda Tidak Memiliki Otorisasi Untuk Melakukan Transaksi Di Gudang " & lblNamaGudang.Text.Trim & " dan Lokasi " & ddlLokasi.SelectedItem.Text.Trim)
            Exit Sub
        End If

        ' _save creates or updates the header. For a new document it also fills txtNoBukti with
        ' the generated number that InsertPermintaan uses next.
        _save()
        Dim _PermintaanBarangDT As New PermintaanBarangDT
        With _PermintaanBarangDT
            .User = LoggedOnUserID.Trim

            .InsertPermintaan(_dtb, Trim(txtNoBukti.Text))
        End With
        _PermintaanBarangDT.Dispose()
        _PermintaanBarangDT = Nothing

        UpdateViewGridPermintaan()
    End Sub

#End Region

#Region " Interfaces "

    Function CreateDataSource() As ArrayList
        ' Create dummy data for the Repeater control
        Dim dsPaymentSearch As New ArrayList()

        dsPaymentSearch.Add("Group")
        dsPaymentSearch.Add("Pelayanan")

        Return dsPaymentSearch
    End Function

    ''' <summary>
    ''' The clicked search-list entry's CommandName becomes the nmbarang filter for the checklist
    ''' grid.
    ''' </summary>
    Sub HandleItemSearchCommand(ByVal sender As [Object], ByVal e As DataListCommandEventArgs)
        UpdateViewGridCLPermintaan(e.CommandName)
    End Sub

    ''' <summary>
    ''' Fills the search list from SelectForSearchList. Each entry's command then filters the
    ''' checklist through HandleItemSearchCommand.
    ''' </summary>
    Private Sub _GetSearchList()
        Dim _dtb As DataTable

        Dim _inventoryItem As New inventoryItem
        With _inventoryItem
            _dtb = .SelectForSearchList
        End With
        _inventoryItem.Dispose()
        _inventoryItem = Nothing
        listSearch.DataSource = _dtb
        listSearch.DataBind()
    End Sub

    ''' <summary>
    ''' Clicking the same column again toggles the direction. A new column starts ascending. For
    ''' example, two clicks on kdbarang give "kdbarang asc", then "kdbarang desc". The state is kept
    ''' in Session keys separate from the checklist grid's.
    ''' </summary>
    Private Sub gridPermintaan_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridPermintaan.SortCommand
        Dim SortField As String = Session("SortExp")
        Dim SortDir As String = Session("SortDir")

        If Not SortField = e.SortExpression Then
            SortField = e.SortExpression
            SortDir = "asc"
        Else
            If SortDir = "asc" Then
                SortDir = "desc"
            Else
                SortDir = "asc"
            End If
        End If
        Session("SortExp") = SortField
        Session("SortDir") = SortDir
        BindDataGrid(SortField & " " & SortDir, "DT")
    End Sub

    ''' <summary>
    ''' Re-sorts the DataView cached in Session by UpdateViewGridPermintaan or
    ''' UpdateViewGridCLPermintaan, without querying again. "DT" selects gridPermintaan and "CL"
    ''' selects gridCLPermintaan. Any other value does nothing.
    ''' </summary>
    Private Sub BindDataGrid(ByVal sortExpression As String, ByVal grid As String)
        If grid = "DT" Then
            Dim dv As DataView = CType(Session("DictatedDV"), DataView)
            If sortExpression.Length > 0 Then
                dv.Sort = sortExpression
                Session("DictatedDV") = dv
            End If
            gridPermintaan.DataSource = dv
            gridPermintaan.DataBind()
        ElseIf grid = "CL" Then
            Dim dv As DataView = CType(Session("DictatedDVCL"), DataView)
            If sortExpression.Length > 0 Then
                dv.Sort = sortExpression
                Session("DictatedDVCL") = dv
            End If
            gridCLPermintaan.DataSource = dv
            gridCLPermintaan.DataBind()
        End If
    End Sub

    ''' <summary>
    ''' The same toggle as gridPermintaan_SortCommand, using the checklist grid's own Session keys.
    ''' </summary>
    Private Sub gridCLPermintaan_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridCLPermintaan.SortCommand
        Dim SortField As String = Session("SortExpCL")
        Dim SortDir As String = Session("SortDirCL")

        If Not SortField = e.SortExpression Then
            SortField = e.SortExpression
            SortDir = "asc"
        Else
            If SortDir = "asc" Then
                SortDir = "desc"
            Else
                SortDir = "asc"
            End If
        End If
        Session("SortExpCL") = SortField
        Session("SortDirCL") = SortDir
        BindDataGrid(SortField & " " & SortDir, "CL")
    End Sub

    ''' <summary>
    ''' For the "ctkPermintaanBarang" choice, builds a report request with the current number as its
    ''' only parameter. Whatever UrlPrintPreview returns is written straight into the response.
    ''' </summary>
    Private Sub btnRightPanelPrint_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnRightPanelPrint.Click
        Dim _value As String = Me.rdbCetakan.SelectedValue
        Select Case _value
            Case "ctkPermintaanBarang"
                Dim _myClass As New DRAVANIX.Common.BussinessRules.MyReport
                With _myClass
                    .ReportCode = "89021"
                    .AddParameters(txtNoBukti.Text.Trim, False)

                    Response.Write(.UrlPrintPreview(Me.Context.Request.Url.Host, "medicalrecord"))
                End With
                _myClass.Dispose()
                _myClass = Nothing

        End Select
    End Sub

    ''' <summary>
    ''' Switches the item lookup button between two dialogs. When checked, the dialog is filtered by
    ''' the warehouse and location on screen, which is the same wiring Page_Load sets. When
    ''' unchecked, the plain item dialog is used. The key-down handler is left unchanged.
    ''' </summary>
    Private Sub chkItemBalanceOnly_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkItemBalanceOnly.CheckedChanged
        lBtnKodeItem.Attributes.Remove("OnClick")

        If chkItemBalanceOnly.Checked Then
            lBtnKodeItem.Attributes.Add("OnClick", "sDlgBrgByGL('" & txtKodeItem.ClientID & "',document.getElementById('" & txtKodeGudang.ClientID & "').value,document.getElementById('" & ddlLokasi.ClientID & "').value);")
        Else
            lBtnKodeItem.Attributes.Add("OnClick", "ShowDialogItem('" & txtKodeItem.ClientID & "');")
        End If
    End Sub
#End Region

End Class
End Namespace
