' Maintains a formula: a header keyed by an item code, with a description, a cost and a percent
' flag, plus a grid of ingredient rows, each holding an item code and a quantity. Typing a header
' code loads the stored header through formulaHd and the item's name and units through
' inventoryItem, then refreshes the grid through formulaDt. Ingredient rows are entered in a
' separate panel, and adding one saves the header first so the detail rows always have a header
' record. The toolbar saves the header or deletes it along with all of its rows. The grid's
' current DataView is kept in Session so that column sorting can rebind without going back to the
' database.
Imports DRAVANIX.SystemFrameWork
Imports DRAVANIX.BussinessRules

Imports System
Imports System.DBNull

Imports System.Data
Imports System.Data.SqlClient

Imports System.Web.UI
Imports System.Web.UI.WebControls


Namespace Web.secure.master.InventoryItem.Formula


Partial Public Class Formula
    Inherits PageBase

    ''' <summary>
    ''' Serves both as the menu ID handed to the toolbar and as the key for the permission check in
    ''' Page_Load.
    ''' </summary>
    Private MODULE_ID As String = "81012"

#Region " Control Declaration "
#End Region

#Region " Enum "
#End Region

#Region " Private Var. "
    Private _searchKey As Boolean
    Private _currentBrowseType As String
#End Region

#Region " Public Property "
#End Region

#Region "  Automatic Code For Webforms Designer Support "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        ' CODEGEN: This method call is required by the Web Form Designer
        ' Do not modify it using the code editor.
        '
        InitializeComponent()
    End Sub
#End Region

#Region " Load Page "
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Postbacks are checked against the module permission too, so access can be refused on any
        ' request and not only on the first one.
        If IsPostBack AndAlso Not Me(MODULE_ID) Then
            Throw New Exception("ACCESS DENIED<br/>You might not have permission to view this directory or page.<br/>If you believe you should be able to view this directory or page, please contact your System Administrator.")
        End If
        ' Everything below runs only on the first GET; on postbacks the controls keep their state
        ' through ViewState.
        If (IsPostBack) Then Return

        CSSToolbar.UserGroupID = Me.LoggedOnUserGroupID
        CSSToolbar.MenuID = MODULE_ID.Trim()
        setToolbarVisibleButton()

        If Not Me(MODULE_ID) Then
            Throw New Exception("ACCESS DENIED<br/>You might not have permission to view this directory or page.<br/>If you believe you should be able to view this directory or page, please contact your System Administrator.")
        End If

        ' The ingredient entry panel starts hidden and is shown by the grid's _AddNewRow or Edit
        ' command.
        CommonFunction.ShowPanel(panelHeader, True)
        CommonFunction.ShowPanel(panelFormulaAddNewRow, False)

        ' ReadQueryString returns Nothing, which converts to False for a Boolean, so the first
        ' load always falls through to prepareScreen.
        Dim found As Boolean = ReadQueryString()
        If Not found Then
            prepareScreen()
        End If

        ' Each lookup script is given the ClientID of its own textbox, so the header code and the
        ' ingredient code fields each get their own dialog and key hook.
        lbtnKodeBarang.Attributes.Add("OnClick", "ShowDialogItem('" & txtKodeBarang.ClientID & "');")
        txtKodeBarang.Attributes.Add("OnKeyDown", "HookKeyCode(urlbitem,document.getElementById('" & _
                                    txtKodeBarang.ClientID & "').value,'" & _
                                    txtKodeBarang.ClientID & "','kditem');")
        lblFldKdBarang.Attributes.Add("OnClick", "ShowDialogItem('" & txtFldKdBarang.ClientID & "');")
        txtFldKdBarang.Attributes.Add("OnKeyDown", "HookKeyCode(urlbitem,document.getElementById('" & _
                                    txtFldKdBarang.ClientID & "').value,'" & _
                                    txtFldKdBarang.ClientID & "','kditem');")

        CommonFunction.Focus(Me, txtKodeBarang.ClientID)

        Me.DataBind()

    End Sub
#End Region

#Region " Other Function "

    ''' <summary>
    ''' Fires on the postback after the header code changes and loads that code's formula, item
    ''' details and ingredient rows.
    ''' </summary>
    Private Sub txtKodeBarangChanged(sender As Object, e As System.EventArgs) Handles txtKodeBarang.TextChanged
        _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
    End Sub

    ''' <summary>
    ''' Fills the ingredient panel's name, unit and default quantity from the typed item code.
    ''' </summary>
    Private Sub txtFldKdBarangChanged(sender As Object, e As System.EventArgs) Handles txtFldKdBarang.TextChanged
        _OpenItemFld(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
    End Sub


    Private Sub gridFormulaDt_ItemCommand(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles gridFormulaDt.ItemCommand
        System.Diagnostics.Debug.WriteLine(e.CommandName)
        Select Case e.CommandName
            Case "_AddNewRow"
                CommonFunction.ShowPanel(panelFormulaAddNewRow, True)
                clearAddNewRow()
                CommonFunction.Focus(Me, txtKodeBarang.ClientID)
            ' The row's item code is read from the template label _lblKodeBarang, and together
            ' with the current header code it identifies the single detail row to delete.
            Case "__delete"
                Dim lblKodeBarang As Label = e.Item.FindControl("_lblKodeBarang")
                If Not lblKodeBarang Is Nothing Then _
                _deleteFormulaDt(lblKodeBarang.Text)
            Case "Edit"
                CommonFunction.ShowPanel(panelFormulaAddNewRow, True)

                Dim lblKodeBarang As Label = e.Item.FindControl("_lblKodeBarang")
                Dim lblNmItem As Label = e.Item.FindControl("_lblNmItem")
                Dim lblSatuan As Label = e.Item.FindControl("_lblSatuan")
                Dim lblQtyPakai As Label = e.Item.FindControl("_lblQtyPakai")

                ' The code box is locked while editing, so saving through AddNewBahanBaku finds
                ' the existing row and updates it instead of inserting a new one.
                txtFldKdBarang.Enabled = False
                txtFldKdBarang.Text = Trim(lblKodeBarang.Text)
                txtFldNmItem.Text = Trim(lblNmItem.Text)
                txtFldSatuanKecil.Text = Trim(lblSatuan.Text)
                txtFldQtyPakai.Text = Trim(lblQtyPakai.Text)

                CommonFunction.Focus(Me, txtKodeBarang.ClientID)
        End Select

    End Sub

    Private Sub gridFormulaDt_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridFormulaDt.ItemCreated
        Select Case e.Item.ItemType
            Case ListItemType.Item, ListItemType.AlternatingItem
                Dim ibtnDelete As ImageButton = e.Item.FindControl("__ibtnDelete")
                If Not ibtnDelete Is Nothing Then
                    ' The delete button posts back only when the client confirmation returns true,
                    ' because a false return from onclick cancels the click.
                    ibtnDelete.Attributes.Add("OnClick", "javascript:return dlgDeleteRecordInGrid();")
                End If
        End Select
    End Sub

    Private Sub FormulaDt_btnDone_click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FormulaDt_btnDone.Click
        CommonFunction.ShowPanel(panelFormulaAddNewRow, False)
        clearAddNewRow()
    End Sub

    Private Sub FormulaDt_btnAddNewRow_click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FormulaDt_btnAddNewRow.Click
        ' Validation runs before AddNewBahanBaku because that method calls _save, which validates
        ' again and quietly skips the header save when the page is invalid.
        Me.Page.Validate()
        If Not Page.IsValid Then Return

        AddNewBahanBaku()
    End Sub



#End Region

#Region "Toolbar"

    ''' <summary>
    ''' Print, Approve, Void, Next and Previous are hidden; the command handler below still routes
    ''' Next and Previous to _Open.
    ''' </summary>
    Private Sub setToolbarVisibleButton()
        With CSSToolbar
            .VisibleButton(CSSToolbarItem.tidPrint) = False
            .VisibleButton(CSSToolbarItem.tidApprove) = False
            .VisibleButton(CSSToolbarItem.tidVoid) = False
            .VisibleButton(CSSToolbarItem.tidNext) = False
            .VisibleButton(CSSToolbarItem.tidPrevious) = False
        End With
    End Sub

    Private Sub mdlToolbar_commandBarClick(ByVal sender As Object, ByVal e As CSSToolbarItem) Handles CSSToolbar.CSSToolbarItemClick
        Select Case e
            Case CSSToolbarItem.tidDelete
                _deleteFormula()
            Case CSSToolbarItem.tidNew
                prepareScreen()
            Case CSSToolbarItem.tidNext
                _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.NextRecord)
            Case CSSToolbarItem.tidPrevious
                _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.PreviousRecord)
            Case CSSToolbarItem.tidSave
                _save()
        End Select
    End Sub

#End Region

#Region " Navigation Property "

    Private Function ReadQueryString() As Boolean
        Return Nothing
    End Function

#End Region

#Region " Database Relationship and Other Procedure "


    ''' <summary>
    ''' Resets the header to its defaults: blank text, a cost of 0.00 and the percent flag on. It
    ''' then clears the entry panel and rebinds the grid, which is empty because the code is now
    ''' blank.
    ''' </summary>
    Private Sub prepareScreen()

        txtKodeBarang.text = String.Empty
        txtNmItem.text = String.Empty
        txtSatuanKecil.text = String.Empty
        txtSatuanBesar.text = String.Empty
        txtKeterangan.text = String.Empty
        txtFCost.text = "0.00"
        chkPersen.checked = True

        clearAddNewRow()
        UpdateViewGridBahanBaku()

        CommonFunction.Focus(Me, txtKodeBarang.ClientID)

    End Sub

    Private Sub clearAddNewRow()
        txtFldKdBarang.text = String.Empty
        ' Re-enables the code box, which the grid's Edit command disables.
        txtFldKdBarang.Enabled = True
        txtFldNmItem.text = String.Empty
        txtFldSatuanKecil.text = String.Empty
        txtFldQtyPakai.text = String.Empty
        txtFldQtyPakai.Enabled = True
    End Sub

    ''' <summary>
    ''' A blank code returns at once. For CurrentRecord, a code with no stored header clears the
    ''' header fields but still loads the item details and the grid, so a new formula can be started
    ''' from any inventory item. For Next or Previous, a miss leaves the screen untouched.
    ''' </summary>
    Private Sub _Open(ByVal  recStatus As DRAVANIX.BussinessRules.DRAVANIXRecStatus)

        If Len(txtKodeBarang.Text.Trim) = 0 Then Exit Sub

        Dim formula As New DRAVANIX.BussinessRules.formulaHd
        Dim inventory As New DRAVANIX.BussinessRules.inventoryItem

        formula.KdFormula = txtKodeBarang.text
        If formula.SelectOne(recStatus).Rows.Count > 0 Then
            ' Only navigation replaces the typed code, because SelectOne may then have moved to
            ' another record.
            If Not recStatus = DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord Then txtKodeBarang.text = formula.KdFormula.Value
            txtKeterangan.Text = formula.Keterangan.Value.Trim
            ' Example: an FCost of 1234.5 is shown as "1,234.50".
            txtFCost.Text = Format(formula.FCost.Value, "#,##0.00")
            chkPersen.Checked = formula.Persen.Value

        Else
            If Not recStatus = DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord Then
                formula.Dispose()
                inventory.Dispose()
                Exit Sub
            End If

            'Clear screen, data tidak ada.
            txtKeterangan.text = String.Empty
            txtFCost.Text = "0.00"
            chkPersen.checked = True
        End If
        formula.Dispose()
        formula = Nothing

        ' The item lookup uses the same code as the formula, because a formula's key is the code
        ' of the item it produces.
        inventory.KdBarang = txtKodeBarang.text
        If inventory.SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
            txtNmItem.Text = inventory.Nmdesc1.Value.Trim
            txtSatuanKecil.Text = Trim(inventory.Satuankc.Value)
            txtSatuanBesar.Text = Trim(inventory.Satuanbs.Value)
        Else
            txtNmItem.Text = String.Empty
            txtSatuanKecil.Text = String.Empty
            txtSatuanBesar.Text = String.Empty
        End If
        inventory.Dispose()
        inventory = Nothing

        UpdateViewGridBahanBaku()

    End Sub

    ''' <summary>
    ''' Detail rows are deleted before the header, and the screen resets only when the header delete
    ''' reports success.
    ''' </summary>
    Private Sub _deleteFormula()
        If Len(txtKodeBarang.Text.Trim) = 0 Then Exit Sub

        _deleteAllFormulaDt()

        Dim formula As New DRAVANIX.BussinessRules.formulaHd
        With formula
            .KdFormula = Trim(txtKodeBarang.Text)

            If .Delete Then prepareScreen()
        End With
        formula.Dispose()
        formula = Nothing

    End Sub

    Private Sub _save()

        Page.Validate()
        If Not Page.IsValid Then Exit Sub

        Dim formulaHd As New DRAVANIX.BussinessRules.formulaHd
        Dim isExist As Boolean = False

        With formulaHd

            ' The existence check uses the code as typed (trimmed), while the record is written
            ' with the code in upper case.
            .KdFormula = Trim(txtKodeBarang.Text)
            If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                isExist = True
            End If

            .KdFormula = Trim(txtKodeBarang.Text.ToUpper)

            ' A blank description falls back to the item name, and both are stored in upper case.
            If txtKeterangan.Text.Trim.Length = 0 Then
                .Keterangan = Trim(UCase(txtNmItem.Text))
            Else
                .Keterangan = Trim(UCase(txtKeterangan.Text))
            End If

            ' The cost text is assigned directly, so the conversion of the formatted text (for
            ' example "1,234.50") into a value is left to formulaHd.
            .FCost = txtFCost.Text
            .Persen = chkPersen.checked

            If isExist Then

                'UPDATE Psr update
                .Update()

            Else

                'INSERT Psr insert
                .Insert()

            End If

        End With
        formulaHd.Dispose()
        formulaHd = Nothing

        ' Reloading from storage shows the values as they were actually saved, for example the
        ' cost reformatted and the description in upper case.
        _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)

    End Sub

    ''' <summary>
    ''' kdBarang holds the item code of the grid row to remove.
    ''' </summary>
    Private Sub _deleteFormulaDt(ByVal kdBarang As String)

        ' A formulaDt row is identified by the pair of the header code and the item code.
        Dim formulaDt As New DRAVANIX.BussinessRules.formulaDt
        With formulaDt
            .KdFormula = Trim(txtKodeBarang.Text)
            .KdBarang = Trim(kdBarang)
            .Delete()
        End With
        formulaDt.Dispose()
        formulaDt = Nothing

        UpdateViewGridBahanBaku()
    End Sub

    ''' <summary>
    ''' Called only from _deleteFormula, before the header itself is deleted.
    ''' </summary>
    Private Sub _deleteAllFormulaDt()

        Dim formulaDt As New DRAVANIX.BussinessRules.formulaDt
        With formulaDt
            .KdFormula = Trim(txtKodeBarang.Text)
            .DeleteByKdFormula()
        End With
        formulaDt.Dispose()
        formulaDt = Nothing
    End Sub

    Private Sub _OpenItemFld(ByVal  recStatus As DRAVANIX.BussinessRules.DRAVANIXRecStatus)

        If Len(txtFldKdBarang.Text.Trim) = 0 Then Exit Sub

        Dim inventory As New DRAVANIX.BussinessRules.inventoryItem
        With inventory
            .KdBarang = Trim(txtFldKdBarang.text)
            If .SelectOne(recStatus).Rows.Count > 0 Then

                txtFldNmItem.Text = .Nmdesc1.Value.Trim
                ' A found item gets a default usage quantity of 1; a missing one clears the
                ' quantity so that an unknown code leaves no stale value behind.
                txtFldQtyPakai.Text = "1"
                txtFldSatuanKecil.Text = Trim(.Satuankc.Value)

            Else
                txtFldNmItem.Text = String.Empty
                txtFldQtyPakai.Text = String.Empty
                txtFldSatuanKecil.Text = String.Empty
            End If

        End With
        inventory.Dispose()
        inventory = Nothing

    End Sub

    ''' <summary>
    ''' Saves the header first so the formula record exists before a detail row points to it. The
    ''' code then checks for the pair of header code and item code: an existing row is updated and
    ''' the panel is closed, while a new row is inserted and the panel stays open for the next
    ''' entry. On success the grid is rebound and the entry fields are cleared.
    ''' </summary>
    Private Sub AddNewBahanBaku()

        _save()

        Dim formulaDt As New DRAVANIX.BussinessRules.formulaDt
        Dim isSaved As Boolean = False
        Dim isExist As Boolean = False

        With formulaDt
            .KdFormula = Trim(txtKodeBarang.Text)
            .KdBarang = Trim(txtFldKdBarang.Text)
            isExist = .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0

            .KdFormula = Trim(txtKodeBarang.Text.ToUpper)
            .KdBarang = Trim(txtFldKdBarang.Text.ToUpper)
            .Qtypakai = txtFldQtyPakai.Text

            If isExist Then
                isSaved = .Update()
                CommonFunction.ShowPanel(panelFormulaAddNewRow, False)
            Else
                isSaved = .Insert()
            End If

            If isSaved Then
                UpdateViewGridBahanBaku()
                clearAddNewRow()
            End If

        End With
        formulaDt.Dispose()
        formulaDt = Nothing

    End Sub

    ''' <summary>
    ''' Rebinds the grid from storage and saves its DefaultView in Session under "DictatedDV", which
    ''' is what BindDataGrid sorts; any earlier sort order is lost because the view is rebuilt here.
    ''' </summary>
    Private Sub UpdateViewGridBahanBaku()

        Dim formulaDt As New DRAVANIX.BussinessRules.formulaDt
        Dim formulaDtDataTable As DataTable

        With formulaDt
            .KdFormula = Trim(txtKodeBarang.Text)
            formulaDtDataTable = .SelectByKdFormula(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
        End With
        formulaDt.Dispose()
        formulaDt = Nothing

        gridFormulaDt.DataSource = formulaDtDataTable.DefaultView
        gridFormulaDt.DataBind()
        Session.Item("DictatedDV") = formulaDtDataTable.DefaultView

    End Sub

    ''' <summary>
    ''' Fills only the item name and units for the header code, the same step _Open performs after
    ''' loading the formula.
    ''' </summary>
    Private Sub _openItem(ByVal  recStatus As DRAVANIX.BussinessRules.DRAVANIXRecStatus)

        Dim inventory As New DRAVANIX.BussinessRules.inventoryItem
        With inventory
            .KdBarang = txtKodeBarang.Text
            If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                txtNmItem.Text = .Nmdesc1.Value.Trim
                txtSatuanKecil.Text = Trim(.Satuankc.Value)
                txtSatuanBesar.Text = Trim(.Satuanbs.Value)
            Else
                txtNmItem.Text = String.Empty
                txtSatuanKecil.text = String.Empty
                txtSatuanBesar.text = String.Empty
            End If
        End With
        inventory.Dispose()
        inventory = Nothing

    End Sub

    ''' <summary>
    ''' Clicking a new column sorts it ascending, and clicking the same column again toggles the
    ''' direction. Example: with SortExp "KdBarang asc", a second click on KdBarang binds "KdBarang
    ''' desc", and a click on another column then binds that column with "asc".
    ''' </summary>
    Private Sub gridFormulaDt_SortCommand(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridFormulaDt.SortCommand
        Dim sortExp As String, sortdir As String
        sortExp = Session("SortExp")
        sortdir = Session("SortDir")

        If sortExp <> e.SortExpression Then
            sortExp = e.SortExpression
            sortdir = "asc"
        Else
            If sortdir = "asc" Then
                sortdir = "desc"
            Else
                sortdir = "asc"
            End If
        End If

        Session("SortExp") = sortExp
        Session("SortDir") = sortdir
        BindDataGrid(sortExp & " " & sortdir)

    End Sub

    ''' <summary>
    ''' Sorts the cached view from Session rather than requerying, so it shows the rows as of the
    ''' last UpdateViewGridBahanBaku. An empty expression rebinds the view in its current order.
    ''' </summary>
    Private Sub BindDataGrid(ByVal sortExpression As String)

        Dim dv As DataView = Session.Item("DictatedDV")
        If sortExpression.Length > 0 Then
            dv.Sort = sortExpression
            Session.Item("DictatedDV") = dv
        End If

        gridFormulaDt.DataSource = dv
        gridFormulaDt.DataBind()

    End Sub
#End Region


End Class
End Namespace
