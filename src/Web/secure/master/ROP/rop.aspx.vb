' Maintains per-item minimum and maximum stock rows (itemROP) for one gudang and lokasi pair,
' whose keys come from the query string values "g" and "l". Page_Load reads those keys into the
' two private fields on every request, before any postback handler runs, and every data call
' builds its SqlString keys from them. Single items are added, edited and deleted through
' panelROPAddNewRow and gridROP. A checklist (gridCheckROP), filled from the search list, saves
' several items in one call through SaveROP. Each grid keeps its last bound DataView in Session so
' sorting can re-sort without another query, and both grids share the Session keys "SortExp" and
' "SortDir".
Imports System
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports DRAVANIX.BussinessRules
Imports DRAVANIX.Web.secure
Imports System.Text


Namespace Web.secure.master.ROP
Public Class rop
    Inherits PageBase

#Region "Web Form Designer Generated Code"

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

#Region "Private Members"
    ''' <summary>
    ''' Filled from query string "g" by ReadQueryString on each request, because a new page instance
    ''' starts with this empty value.
    ''' </summary>
    Private _kodeGudang As String = String.Empty
    Private _kodeLokasi As String = String.Empty
#End Region

#Region "Page event handlers"
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Read before the IsPostBack test so that postback handlers such as _update, _delete and
        ' SaveROP run after Load with both keys already set.
        Dim fLoad As Boolean = ReadQueryString()
        If IsPostBack = False Then
            CommonFunction.ShowPanel(pnlHeader, True)
            CommonFunction.ShowPanel(panelROPAddNewRow, False)
            CommonFunction.ShowPanel(pnlCheckList, False)
            CommonFunction.ShowPanel(pnlgridROP, False)
            lBtnLihatDataHide.Visible = False
            lBtnLihatData.Visible = True
            ' With both keys present, the header labels are looked up and the grid is reset;
            ' without them, only the entry fields are cleared.
            If fLoad = True Then
                _Open()
            Else
                prepareScreen()
            End If

            ' The client dialog receives the rendered ClientID of the item code box, so the script
            ' can write the chosen code back into that box.
            lbtnKodeBarang.Attributes.Add("OnClick", "ShowDialogItem('" + ROP_AddNewRow_txtKodeBarang.ClientID + "');")
            ' Queried and bound only on the first request; later postbacks do not load the search
            ' list again.
            _GetSearchList()
            ' Page.DataBind evaluates the data-binding expressions of the page and all its child
            ' controls.
            Me.DataBind()
        End If
    End Sub
#End Region

#Region "Linkbutton Group Jenis Item and Favorite Item"

    Private Sub ROP_btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ROP_btnDone.Click
        CommonFunction.ShowPanel(panelROPAddNewRow, False)
    End Sub

    ''' <summary>
    ''' Fires on a postback when the item code text has changed, and loads the item name plus any
    ''' stored min and max for that code.
    ''' </summary>
    Private Sub ROP_AddNewRow_txtKodeBarang_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ROP_AddNewRow_txtKodeBarang.TextChanged
        _openInventory()
    End Sub

    Private Sub ROP_btnAddNewRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ROP_btnAddNewRow.Click
        ' _update writes the row and then calls prepareScreen, which clears the form and hides
        ' gridROP.
        _update()
        CommonFunction.ShowPanel(panelROPAddNewRow, False)
    End Sub
#End Region

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' SaveROP throws when no box is checked, so in that case the exception propagates and the
        ' grid and panel resets below never run.
        SaveROP()
        UpdateViewGridROP(False, True)
        CommonFunction.ShowPanel(pnlHeader, True)
        CommonFunction.ShowPanel(panelROPAddNewRow, False)
        CommonFunction.ShowPanel(pnlCheckList, False)
        CommonFunction.ShowPanel(pnlgridROP, False)
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' With IsNew True, SelectForROP still runs, but the checklist only returns to page 0
        ' without being rebound before its panel is hidden.
        UpdateViewGridCheckRop(String.Empty, True)
        CommonFunction.ShowPanel(pnlHeader, True)
        CommonFunction.ShowPanel(panelROPAddNewRow, False)
        CommonFunction.ShowPanel(pnlCheckList, False)
        CommonFunction.ShowPanel(pnlgridROP, False)
    End Sub

    Private Sub gridCheckROP_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridCheckROP.ItemCreated
        ' ItemCreated runs both when rows are bound and when they are rebuilt on postback, so the
        ' client handler is attached in both cases.
        If e.Item.ItemType = ListItemType.Item Or _
           e.Item.ItemType = ListItemType.AlternatingItem Then
            Dim ctl As CheckBox = e.Item.FindControl("_chkPesan")
            ' The client script colorRow receives the check box itself.
            ctl.Attributes.Add("OnClick", "javascript:colorRow(this);")
        End If
    End Sub

    Private Sub gridCheckROP_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles gridCheckROP.PageIndexChanged
        gridCheckROP.CurrentPageIndex = e.NewPageIndex
        ' The search filter is read back from lblSelectedSearchList, because the command name that
        ' first filled the grid exists only in that earlier postback.
        UpdateViewGridCheckRop(lblSelectedSearchList.Text.Trim, False)
    End Sub

    Private Sub lBtnAddNewRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lBtnAddNewRow.Click
        ' The grid is hidden while the form is open. The code box is enabled and cleared because a
        ' new key is being entered.
        CommonFunction.ShowPanel(panelROPAddNewRow, True)
        UpdateViewGridROP(False, True)
        ROP_AddNewRow_txtKodeBarang.Enabled = True
        ROP_AddNewRow_txtKodeBarang.Text = String.Empty
        ROP_AddNewRow_txtNamaBarang.Text = String.Empty
        ROP_AddNewRow_txtStockMin.Text = "0"
        ROP_AddNewRow_txtStockMax.Text = "0"
    End Sub

    Private Sub lBtnLihatData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lBtnLihatData.Click
        UpdateViewGridROP(True, False)
    End Sub

    Private Sub lBtnLihatDataHide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lBtnLihatDataHide.Click
        UpdateViewGridROP(False, True)
    End Sub

    Private Sub gridROP_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles gridROP.ItemCommand
        Select Case e.CommandName
            Case "select"
                CommonFunction.ShowPanel(panelROPAddNewRow, True)
                ' The code box is locked so that saving writes to the same key. _update then finds
                ' the existing row and calls Update rather than Insert.
                ROP_AddNewRow_txtKodeBarang.Enabled = False
                Dim lblkodebarang As Label = e.Item.FindControl("_lblKodeBarang")
                Dim lblnamabarang As Label = e.Item.FindControl("_lblNamaBarang")
                Dim lblstockmin As Label = e.Item.FindControl("_lblStockMin")
                Dim lblstockmax As Label = e.Item.FindControl("_lblStockMax")

                ' Only the code label is tested for Nothing. The other three labels are read on
                ' the assumption that they exist in the same row.
                If Not lblkodebarang Is Nothing Then
                    ROP_AddNewRow_txtKodeBarang.Text = Trim(lblkodebarang.Text)
                    ROP_AddNewRow_txtNamaBarang.Text = Trim(lblnamabarang.Text)
                    ROP_AddNewRow_txtStockMin.Text = Trim(lblstockmin.Text)
                    ROP_AddNewRow_txtStockMax.Text = Trim(lblstockmax.Text)
                End If

            Case "__delete"
                Dim lblkodebarang As Label = e.Item.FindControl("_lblKodeBarang")
                If Not lblkodebarang Is Nothing Then
                    ' The row's item code is combined with the page-level gudang and lokasi keys
                    ' to form the full key to delete.
                    _delete(lblkodebarang.Text)
                End If
        End Select
    End Sub

    Private Sub gridROP_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridROP.ItemCreated
        Select Case e.Item.ItemType
            Case ListItemType.Item, ListItemType.AlternatingItem
                Dim btnDelete As ImageButton = e.Item.FindControl("__ibtnDelete")
                If Not btnDelete Is Nothing Then
                    ' If the client confirmation returns false, the image button does not post
                    ' back and "__delete" never reaches ItemCommand.
                    btnDelete.Attributes.Add("OnClick", "javascript:return dlgDeleteRecordInGrid();")
                End If
        End Select
    End Sub

    Private Sub gridROP_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles gridROP.PageIndexChanged
        gridROP.CurrentPageIndex = e.NewPageIndex
        ' Paging queries the table again and binds it (isNew False), so the grid stays visible on
        ' the new page.
        UpdateViewGridROP(True, False)
    End Sub
#Region "Internal Subroutines"
    Private Function ReadQueryString() As Boolean
        _kodeGudang = Request.QueryString("g")
        _kodeLokasi = Request.QueryString("l")
        ' Len returns 0 for Nothing, so a missing parameter counts as empty. Both keys must be
        ' non-empty for the page to open a record.
        Return (Len(_kodeGudang) > 0 And Len(_kodeLokasi) > 0)
    End Function

    ''' <summary>
    ''' Same as clearAddNewRow, with the extra step of hiding and emptying gridROP.
    ''' </summary>
    Private Sub prepareScreen()
        ROP_AddNewRow_txtKodeBarang.Text = String.Empty
        ROP_AddNewRow_txtNamaBarang.Text = String.Empty
        ROP_AddNewRow_txtStockMax.Text = "0"
        ROP_AddNewRow_txtStockMin.Text = "0"
        UpdateViewGridROP(False, True)
    End Sub

    Private Sub clearAddNewRow()
        ROP_AddNewRow_txtKodeBarang.Text = String.Empty
        ROP_AddNewRow_txtNamaBarang.Text = String.Empty
        ROP_AddNewRow_txtStockMax.Text = "0"
        ROP_AddNewRow_txtStockMin.Text = "0"
    End Sub

    ''' <summary>
    ''' Fills the header labels from the gudang and Lokasi tables. When a lookup finds no row, its
    ''' label is left empty.
    ''' </summary>
    Private Sub _Open()
        Dim _found As Boolean

        ' Keys made only of spaces also stop the method here, since they are trimmed before the
        ' length test.
        If Len(Trim(_kodeGudang)) = 0 Or Len(Trim(_kodeLokasi)) = 0 Then
            Exit Sub
        End If

        Dim theGudang As New gudang
        Dim theLokasi As New Lokasi

        Dim KdGudang As SqlString = New SqlString(Trim(_kodeGudang))
        Dim KdLokasi As SqlString = New SqlString(Trim(_kodeLokasi))

        With theGudang
            .KdGudang = KdGudang
            ' _found is True when the warehouse row was found.
            _found = .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0
            If _found Then
                ' UCase covers the whole string, tags included. For a name "Main" and code "g1",
                ' the label becomes "MAIN  <B>(G1)</B>".
                lblGudang.Text = UCase(.NmGudang.Value.Trim & "  <B>(" & _kodeGudang & ")</B>")
            Else
                lblGudang.Text = String.Empty
            End If
            .Dispose()
        End With
        theGudang = Nothing

        With theLokasi
            ' The lokasi lookup uses both the gudang key and the lokasi key.
            .KdGudang = KdGudang
            .KdLokasi = KdLokasi
            _found = .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0
            If _found Then
                lblLokasi.Text = UCase(.NmLokasi.Value.Trim & "  <B>(" & _kodeLokasi & ")</B>")
            Else
                lblLokasi.Text = String.Empty
            End If
            .Dispose()
        End With
        theLokasi = Nothing

        UpdateViewGridROP(False, True)
    End Sub

    ''' <summary>
    ''' Runs two lookups in order. The inventory item supplies the name, and a matching itemROP row
    ''' then replaces the zero min and max set by the first lookup.
    ''' </summary>
    Private Sub _openInventory()
        Dim theInventoryItem As New BussinessRules.inventoryItem
        Dim theitemROP As New itemROP

        With theInventoryItem
            ' An unknown code clears the name but still runs the itemROP lookup below.
            .KdBarang = New SqlString(Trim(ROP_AddNewRow_txtKodeBarang.Text))
            If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                ROP_AddNewRow_txtNamaBarang.Text = Trim(.Nmdesc1.Value)
                ROP_AddNewRow_txtStockMax.Text = "0"
                ROP_AddNewRow_txtStockMin.Text = "0"
            Else
                ROP_AddNewRow_txtNamaBarang.Text = String.Empty
                ROP_AddNewRow_txtStockMax.Text = "0"
                ROP_AddNewRow_txtStockMin.Text = "0"
            End If
            .Dispose()
        End With
        theInventoryItem = Nothing

        With theitemROP
            .KdGudang = New SqlString(Trim(_kodeGudang))
            .KdLokasi = New SqlString(Trim(_kodeLokasi))
            .KdBarang = New SqlString(Trim(ROP_AddNewRow_txtKodeBarang.Text))
            If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                ' A stored row supplies its decimal values, shown as text. With no row, both boxes
                ' stay at "0".
                ROP_AddNewRow_txtStockMin.Text = .Stokmin.Value
                ROP_AddNewRow_txtStockMax.Text = .Stokmax.Value
            Else
                ROP_AddNewRow_txtStockMin.Text = "0"
                ROP_AddNewRow_txtStockMax.Text = "0"
            End If
            .Dispose()
        End With
    End Sub

    ''' <summary>
    ''' Decides between Insert and Update by testing for an existing row with the same gudang,
    ''' lokasi and item key. Afterwards the form is reset and the grid hidden.
    ''' </summary>
    Private Sub _update()
        Dim theitemROP As New itemROP

        Dim KdGudang As New SqlString(Trim(_kodeGudang))
        Dim KdLokasi As New SqlString(Trim(_kodeLokasi))
        Dim KdBarang As New SqlString(Trim(ROP_AddNewRow_txtKodeBarang.Text))
        Dim fNew As Boolean = True
        Dim StokMax, StokMin As Decimal

        With theitemROP
            .KdGudang = KdGudang
            .KdLokasi = KdLokasi
            .KdBarang = KdBarang
            ' No matching row means fNew is True and the row is inserted; otherwise it is updated.
            fNew = (.SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count = 0)

            ' IsNumeric guards CDec. Text such as "abc" or an empty box is saved as 0, while "12"
            ' is saved as 12.
            If IsNumeric(ROP_AddNewRow_txtStockMax.Text) Then
                StokMax = CDec(ROP_AddNewRow_txtStockMax.Text)
            Else
                StokMax = 0
            End If

            If IsNumeric(ROP_AddNewRow_txtStockMin.Text) Then
                StokMin = CDec(ROP_AddNewRow_txtStockMin.Text)
            Else
                StokMin = 0
            End If

            ' The keys and both quantities are set immediately before the write, and Insert or
            ' Update uses these values.
            .KdGudang = KdGudang
            .KdLokasi = KdLokasi
            .KdBarang = KdBarang
            .Stokmax = New SqlDecimal(StokMax)
            .Stokmin = New SqlDecimal(StokMin)
            If fNew = True Then
                .Insert()
            Else
                .Update()
            End If
            .Dispose()
        End With
        theitemROP = Nothing

        gridROP.SelectedIndex = -1
        prepareScreen()
    End Sub

    ''' <summary>
    ''' With fVisible set to False, the grid is emptied, returned to page 0 and hidden, and the show
    ''' and hide links are swapped. With fVisible True, the rows are queried. They are bound and
    ''' cached only when isNew is False; when isNew is True, the page index alone is reset.
    ''' </summary>
    Private Sub UpdateViewGridROP(ByVal fVisible As Boolean, ByVal isNew As Boolean)
        CommonFunction.ShowPanel(pnlgridROP, fVisible)
        If fVisible Then
            lBtnLihatDataHide.Visible = True
            lBtnLihatData.Visible = False
            Dim theitemROP As New itemROP
            Dim dtROP As DataTable
            With theitemROP
                .KdGudang = New SqlString(_kodeGudang)
                .KdLokasi = New SqlString(_kodeLokasi)
                dtROP = .SelectByKdGdKdLok
            End With
            theitemROP.Dispose()
            theitemROP = Nothing

            If isNew Then
                gridROP.CurrentPageIndex = 0
            Else
                gridROP.DataSource = dtROP.DefaultView
                gridROP.DataBind()
                ' Sorting reads this cached view and sets its Sort property without querying
                ' again.
                Session("DictatedDV") = dtROP.DefaultView()
            End If
        Else
            gridROP.CurrentPageIndex = 0
            gridROP.DataSource = Nothing
            gridROP.DataBind()
            lBtnLihatDataHide.Visible = False
            lBtnLihatData.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Deletes by the full three-part key. The form is reset only when Delete returns True, but the
    ''' grid is hidden in either case.
    ''' </summary>
    Private Sub _delete(ByVal kdBarang As String)
        Dim theitemROP As New itemROP

        With theitemROP
            Dim _KdGudang As New SqlString(Trim(_kodeGudang))
            Dim _KdLokasi As New SqlString(Trim(_kodeLokasi))
            Dim _kdbarang As New SqlString(Trim(kdBarang))

            .KdGudang = _KdGudang
            .KdLokasi = _KdLokasi
            .KdBarang = _kdbarang

            If .Delete() Then
                prepareScreen()
            End If
            .Dispose()

        End With

        gridROP.SelectedIndex = -1
        UpdateViewGridROP(False, True)
        theitemROP = Nothing
    End Sub

    ''' <summary>
    ''' kdbarang holds the search list command name, or an empty string on cancel, and is passed to
    ''' SelectForROP as the KdBarang filter.
    ''' </summary>
    Private Sub UpdateViewGridCheckRop(ByVal kdbarang As String, ByVal IsNew As Boolean)
        Dim theinventory As New BussinessRules.inventoryItem
        Dim dt As DataTable
        With theinventory
            .Kdgudang = New SqlString(Trim(_kodeGudang))
            .Kdlokasi = New SqlString(Trim(_kodeLokasi))
            .KdBarang = New SqlString(Trim(kdbarang))
            dt = .SelectForROP()
            .Dispose()
        End With

        If IsNew Then
            gridCheckROP.CurrentPageIndex = 0
        Else
            gridCheckROP.DataSource = dt.DefaultView
            gridCheckROP.DataBind()
            ' Cached for BindDataGrid "CROP" sorting, in the same way as "DictatedDV" for gridROP.
            Session("DictatedDVCROP") = dt.DefaultView()
        End If
    End Sub
#End Region

#Region "Grid Routines"

    ''' <summary>
    ''' Defines the columns of the table that InsertCheckRop receives. ByRef lets the caller's
    ''' variable receive the new table.
    ''' </summary>
    Private Sub createTmpTable(ByRef tbl As DataTable)
        tbl = New DataTable
        With tbl
            .Columns.Add("kdgudang", System.Type.GetType("System.String"))
            .Columns.Add("kdlokasi", System.Type.GetType("System.String"))
            .Columns.Add("kdbarang", System.Type.GetType("System.String"))
            .Columns.Add("stokmin", System.Type.GetType("System.Double"))
            .Columns.Add("stokmax", System.Type.GetType("System.Double"))
        End With

    End Sub

    ''' <summary>
    ''' Collects the checked rows of gridCheckROP into one table and inserts them in a single
    ''' InsertCheckRop call. DataGrid.Items holds only the rows of the current page, so only those
    ''' rows are read.
    ''' </summary>
    Private Sub SaveROP()
        Dim totalRecordCheck As Integer = 0
        Dim itemPesan As DataGridItem
        Dim sbBarang As New StringBuilder
        Dim dtROP As DataTable
        Dim theitemROP As itemROP
        createTmpTable(dtROP)

        For Each itemPesan In gridCheckROP.Items
            Dim fChecked As CheckBox = itemPesan.FindControl("_chkPesan")
            Dim lblKodeBarang As Label = itemPesan.FindControl("_lblKodeBarang")
            Dim lblNamaBarang As Label = itemPesan.FindControl("_lblNamaBarang")
            Dim txtStockMin As TextBox = itemPesan.FindControl("_txtStockMin")
            Dim txtStockMax As TextBox = itemPesan.FindControl("_txtStockMax")

            If fChecked.Checked = True Then
                totalRecordCheck = totalRecordCheck + 1

                Dim dr As DataRow
                dr = dtROP.NewRow
                dr("kdgudang") = Trim(_kodeGudang)
                dr("kdlokasi") = Trim(_kodeLokasi)
                dr("kdbarang") = Trim(lblKodeBarang.Text)
                ' CDbl throws on empty or non-numeric text. For example, a blank min box on any
                ' checked row stops the save before anything is written.
                dr("stokmin") = CDbl(Trim(txtStockMin.Text))
                dr("stokmax") = CDbl(Trim(txtStockMax.Text))
                dtROP.Rows.Add(dr)
            End If
        Next

        ' With three boxes checked, three rows go to InsertCheckRop. With none checked, an
        ' exception is thrown and no itemROP is created.
        If totalRecordCheck = 0 Then
            Throw New Exception("Maaf, Anda belum memilih item untuk ROP!")
        Else
            theitemROP = New itemROP
            theitemROP.InsertCheckRop(dtROP)
            theitemROP.Dispose()
            theitemROP = Nothing
        End If
    End Sub
#End Region

#Region "Search List Command Routine"
    ''' <summary>
    ''' Returns a new list holding the same two fixed strings on every call.
    ''' </summary>
    Public Function CreateDataSource() As ArrayList
        Dim _arrTemp As New ArrayList()
        _arrTemp.Add("Group")
        _arrTemp.Add("Pelayanan")
        Return _arrTemp
    End Function

    ''' <summary>
    ''' The DataList CommandName is used as the checklist filter and is also stored in
    ''' lblSelectedSearchList so that paging can reuse it.
    ''' </summary>
    Public Sub HandleItemSearchCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataListCommandEventArgs)
        CommonFunction.ShowPanel(pnlHeader, False)
        CommonFunction.ShowPanel(panelROPAddNewRow, False)
        CommonFunction.ShowPanel(pnlCheckList, True)
        lblSelectedSearchList.Text = e.CommandName
        UpdateViewGridCheckRop(e.CommandName, False)
    End Sub

    Private Sub _GetSearchList()
        Dim dt As DataTable
        Dim theItem As New BussinessRules.inventoryItem

        With theItem
            dt = .SelectForSearchList
        End With
        ' Disposed straight after the query. Only the returned DataTable is kept for binding.
        theItem.Dispose() : theItem = Nothing

        listSearch.DataSource = dt
        listSearch.DataBind()
    End Sub
#End Region

#Region "Sorting Grid"

    ''' <summary>
    ''' Clicking a new column sorts ascending, and clicking the same column again reverses the
    ''' direction. For example, two clicks on "kdbarang" give "kdbarang asc" and then "kdbarang
    ''' desc".
    ''' </summary>
    Private Sub gridROP_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridROP.SortCommand
        Dim sSortExp As String = Session("SortExp")
        Dim sSortDir As String = Session("SortDir")

        If sSortExp <> e.SortExpression Then
            sSortExp = e.SortExpression
            sSortDir = "asc"
        Else
            If sSortDir = "asc" Then
                sSortDir = "desc"
            Else
                sSortDir = "asc"
            End If
        End If

        ' These Session keys are shared with gridCheckROP_SortCommand, so the direction carries
        ' over between the two grids for the same expression.
        Session("SortExp") = sSortExp
        Session("SortDir") = sSortDir

        BindDataGrid(sSortExp & " " & sSortDir, "ROP")
    End Sub

    ''' <summary>
    ''' Re-sorts the DataView cached by the last bind and rebinds the grid named by "ROP" or "CROP".
    ''' Any other name binds nothing. The grid's current page index is left unchanged.
    ''' </summary>
    Private Sub BindDataGrid(ByVal sortExpression As String, ByVal grid As String)
        If grid = "ROP" Then
            Dim myDataView As DataView = Session("DictatedDV")
            If sortExpression.Length > 0 Then
                myDataView.Sort = sortExpression
                Session("DictatedDV") = myDataView
            End If
            gridROP.DataSource = myDataView
            gridROP.DataBind()
        Else
            If grid = "CROP" Then
                Dim myDataView As DataView = Session("DictatedDVCROP")
                If sortExpression.Length > 0 Then
                    myDataView.Sort = sortExpression
                    Session("DictatedDVCROP") = myDataView
                End If
                gridCheckROP.DataSource = myDataView
                gridCheckROP.DataBind()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Uses the same toggle as gridROP_SortCommand but re-sorts the cached checklist view.
    ''' </summary>
    Private Sub gridCheckROP_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridCheckROP.SortCommand
        Dim sSortExp As String = Session("SortExp")
        Dim sSortDir As String = Session("SortDir")

        If sSortExp <> e.SortExpression Then
            sSortExp = e.SortExpression
            sSortDir = "asc"
        Else
            If sSortDir = "asc" Then
                sSortDir = "desc"
            Else
                sSortDir = "asc"
            End If
        End If

        Session("SortExp") = sSortExp
        Session("SortDir") = sSortDir

        BindDataGrid(sSortExp & " " & sSortDir, "CROP")
    End Sub
#End Region
End Class
End Namespace
