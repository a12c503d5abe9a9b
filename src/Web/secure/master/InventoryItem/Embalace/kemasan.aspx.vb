' Maintains a kemasanHd header record and its kemasanDt price rows, each keyed by the header code
' plus a minimum and maximum quantity. A header is loaded by _Open, either from a typed code or
' from the toolbar's next and previous buttons. _save looks the code up first to choose between
' Update and Insert, then reloads the form through _Open. AddNewKemasan saves the header before it
' upserts a price row. UpdateViewGridKemasan rebinds the grid and keeps its DataView in Session
' under "DictatedDV", and the sort handlers reuse that view instead of querying again.
Option Strict Off
Option Explicit On

Imports System
Imports System.Web.UI.WebControls

Namespace Web.secure.master.InventoryItem.Embalace

    Partial Class kemasan
        Inherits PageBase

        ''' <summary>
        ''' Read only on first load, together with the ReadQueryString result, to decide whether
        ''' prepareScreen clears the form.
        ''' </summary>
        Dim _searchKey As Boolean
        Private _currentBrowseType As String

        ''' <summary>
        ''' Used both as the toolbar menu id and as the access-right key, so a blank value makes
        ''' Page_Load throw the access-denied exception.
        ''' </summary>
        Dim MODULE_ID As String = "81019"

        <System.Diagnostics.DebuggerStepThrough()>
        Private Sub InitializeComponent()

        End Sub

        Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
            '
            ' CODEGEN: This method call is required by the Web Form Designer
            ' Do not modify it using the code editor.
            '
            InitializeComponent()
        End Sub

#Region "Page Load & Retrive Data"
        ' ---------------------------------------------------------------------
        ' Time Created    :   [8/9/2011 6:02:06 PM]
        ' ---------------------------------------------------------------------
        Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            ' Runs only on the first request; attributes added to controls are kept in view state,
            ' so the client handlers need not be added again on postbacks.
            If Not IsPostBack Then
                '-- Prepare Toolbar
                CSSToolbar.UserGroupID = LoggedOnUserGroupID
                CSSToolbar.MenuID = MODULE_ID.Trim()
                setToolbarVisibleButton()

                '-- Prepare Access Right 
                If (MODULE_ID.Trim <> "") Then
                    ' The page's default indexer, keyed by the module id, must return True, or the
                    ' exception stops the page before any data is shown.
                    If Not Me(MODULE_ID) Then
                        Throw New Exception(CommonFunction.MSG_ACCESS_DENIED)
                    End If
                Else
                    Throw New Exception(CommonFunction.MSG_ACCESS_DENIED)
                End If


                ' Prepare Screen Componen ---------
                CommonFunction.ShowPanel(pnlHeader, True)
                ' The price-row entry panel stays hidden until the grid's _AddNewRow or Edit
                ' command opens it.
                CommonFunction.ShowPanel(pnlAddNewRow, False)
                CommonFunction.ShowPanel(pnlHargaSatuan, True)


                ' prepareScreen runs unless both the query-string result and _searchKey are True;
                ' the non-short-circuit And evaluates both operands.
                Dim exist As Boolean = ReadQueryString()
                If (exist = True And _searchKey = True) Then
                Else
                    ' clear
                    prepareScreen()
                End If

                ' Clicking on the button
                lbtnKodeKemasan.Attributes.Add("OnClick", String.Concat("ShowDialogEmbalace('", txtKodeKemasan.ClientID, "');"))

                ' TextChanged
                txtKodeKemasan.Attributes.Add("OnKeyDown", "HookKeyCode(urlbembalace,document.getElementById('" + txtKodeKemasan.ClientID + "').value,'" + txtKodeKemasan.ClientID + "','Kode');")
                lbtnKodebarang.Attributes.Add("OnClick", String.Concat("ShowDialogBarangEmbalace('", txtKodeBarang.ClientID, "');"))

                ' TextChanged
                txtKodeBarang.Attributes.Add("OnKeyDown", "HookKeyCode(urlbbarangembl,document.getElementById('" + txtKodeBarang.ClientID + "').value,'" + txtKodeBarang.ClientID + "','Kode');")

                CommonFunction.Focus(Me, txtKodeKemasan.ClientID)
                ' Binds the page's data-binding expressions once, after every control has its
                ' first values.
                Me.DataBind()
            End If
        End Sub

#End Region

#Region "Textbox Changes"
        Private Sub txtKodeKemasan_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKodeKemasan.TextChanged
            ' Fires on the postback after the code box changes, and loads that exact code rather
            ' than browsing.
            _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
        End Sub

        ' ---------------------------------------------------------------------
        Private Sub txtKodeBarang_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKodeBarang.TextChanged
            ' Only refreshes the item name label; focus then moves on to the name field for the
            ' next entry.
            _OpenItem(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
            CommonFunction.Focus(Me, txtNamaKemasan.ClientID)
        End Sub
#End Region

#Region "Grid kemasan Item Command"

        ' ---------------------------------------------------------------------
        Private Sub gridKemasan_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles gridKemasan.ItemCommand
            Debug.WriteLine(e.CommandName)
            Dim _lblJmlMaximum As Label
            Dim _lblJmlMinimum As Label
            Dim _lblHarga As Label

            Select Case e.CommandName
                Case "_AddNewRow"
                    clearAddNewRow()
                    CommonFunction.ShowPanel(pnlAddNewRow, True)
                    CommonFunction.Focus(Me, txtJmlMaximum.ClientID)

                Case "_delete"
                    ' A price row is identified by the text of its minimum and maximum labels,
                    ' which are converted to Double on the call under Option Strict Off, so
                    ' non-numeric label text throws here.
                    _lblJmlMinimum = e.Item.FindControl("_lblJmlMinimum")
                    _lblJmlMaximum = e.Item.FindControl("_lblJmlMaximum")
                    If Not _lblJmlMinimum Is Nothing Then
                        _deleteKemasanDt(_lblJmlMinimum.Text, _lblJmlMaximum.Text)
                    End If
                ' Loads the clicked row into the entry panel. Minimum and maximum are locked
                ' because they form the key that AddNewKemasan looks up, so saving from here
                ' updates this row instead of inserting a new one.
                Case "Edit"

                    CommonFunction.ShowPanel(pnlAddNewRow, True)

                    _lblJmlMinimum = e.Item.FindControl("_lblJmlMinimum")
                    _lblJmlMaximum = e.Item.FindControl("_lblJmlMaximum")
                    _lblHarga = e.Item.FindControl("_lblHarga")

                    txtJmlMinimum.Text = _lblJmlMinimum.Text
                    txtJmlMaximum.Text = _lblJmlMaximum.Text
                    ' Reformats the stored price with the current culture, e.g. "1500" becomes
                    ' "1,500.00" under en-US separators.
                    txtHarga.Text = Format(CDbl(_lblHarga.Text), "#,##0.00")
                    txtJmlMinimum.Enabled = False
                    txtJmlMaximum.Enabled = False
            End Select
        End Sub

#End Region

#Region "Buttons section"
        Private Sub btnDone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDone.Click
            ' Re-enables minimum and maximum, which an Edit command had locked, before hiding the
            ' panel.
            clearAddNewRow()
            CommonFunction.ShowPanel(pnlAddNewRow, False)
        End Sub

        Private Sub btnAddNewRow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddNewRow.Click
            Page.Validate()
            ' Stops without saving when any validator on the page fails; AddNewKemasan repeats the
            ' same check.
            If Not Page.IsValid Then
                Exit Sub
            End If
            AddNewKemasan()
        End Sub
#End Region

#Region "Grid data"
        Private Sub gridKemasan_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridKemasan.ItemCreated
            Dim ib As ImageButton
            Select Case e.Item.ItemType
                Case ListItemType.Item, ListItemType.AlternatingItem

                    ' Adds a client-side confirmation; when the script returns false, the browser
                    ' cancels the postback and the delete command never reaches
                    ' gridKemasan_ItemCommand.
                    ib = CType(e.Item.FindControl("__ibtnDelete"), ImageButton)
                    If (Not ib Is Nothing) Then
                        ib.Attributes.Add("OnClick", "javascript:return dlgDeleteRecordInGrid();")
                    End If

            End Select
        End Sub

        Private Sub ddlJenisHarga_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles ddlJenisHarga.SelectedIndexChanged
            ' Value "1" shows the unit-price panel and any other value hides it; _Open applies the
            ' same rule when a record is loaded.
            If (ddlJenisHarga.SelectedItem.Value = "1") Then
                CommonFunction.ShowPanel(pnlHargaSatuan, True)
            Else
                CommonFunction.ShowPanel(pnlHargaSatuan, False)
            End If
        End Sub
#End Region

#Region "Toolbar"
        ' ---------------------------------------------------------------------
        Private Sub setToolbarVisibleButton()
            ' Approve, void and print have no handler in mdlToolbar_commandBarClick, so those
            ' buttons are hidden.
            With CSSToolbar
                .VisibleButton(CSSToolbarItem.tidApprove) = False
                .VisibleButton(CSSToolbarItem.tidVoid) = False
                .VisibleButton(CSSToolbarItem.tidPrint) = False
            End With
        End Sub

        ' ---------------------------------------------------------------------
        Private Sub mdlToolbar_commandBarClick(ByVal sender As Object, ByVal e As CSSToolbarItem) Handles CSSToolbar.CSSToolbarItemClick
            ' Toolbar commands not listed here are ignored.
            Select Case e
                Case CSSToolbarItem.tidDelete
                    _deleteKemasan()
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

#Region "Create/Open/Delete"

        ' ---------------------------------------------------------------------
        Private Function ReadQueryString() As Boolean

        End Function

        ''' <summary>
        ''' Rebuilding the price-type list leaves "1" as the first item, which matches the
        ''' unit-price panel being shown below.
        ''' </summary>
        Private Sub prepareScreen()
            txtKodeKemasan.Text = String.Empty
            txtNamaKemasan.Text = String.Empty
            txtInisial.Text = String.Empty
            txtKodeBarang.Text = String.Empty
            lblNamaBarang.Text = String.Empty
            ddlJenisHarga.Items.Clear()
            ddlJenisHarga.Items.Add(New ListItem("Harga Satuan", "1"))
            ddlJenisHarga.Items.Add(New ListItem("Harga Kumulatif", "2"))
            txtHargaSatuan.Text = "0.00"

            clearAddNewRow()
            ' Runs with the cleared code, so the grid drops the rows of the previously shown
            ' header.
            UpdateViewGridKemasan()

            CommonFunction.ShowPanel(pnlHeader, True)
            CommonFunction.ShowPanel(pnlAddNewRow, False)
            CommonFunction.ShowPanel(pnlHargaSatuan, True)
            CommonFunction.Focus(Me, txtKodeKemasan.ClientID)
        End Sub

        Private Sub clearAddNewRow()

            ' Minimum and maximum start at 0, so a row saved without changing them is keyed 0 to
            ' 0.
            txtJmlMinimum.Text = "0"
            txtJmlMaximum.Text = "0"
            txtHarga.Text = "0.00"
            txtJmlMinimum.Enabled = True
            txtJmlMaximum.Enabled = True
        End Sub

        Private Sub _Open(ByVal recStatus As DRAVANIX.BussinessRules.DRAVANIXRecStatus)


            ' A blank code leaves the whole form untouched, including for next and previous.
            If Len(txtKodeKemasan.Text.Trim()) = 0 Then Exit Sub

            Dim oKemasanHd As DRAVANIX.BussinessRules.kemasanHd
            oKemasanHd = New DRAVANIX.BussinessRules.kemasanHd()

            With oKemasanHd
                .KdKemasan = Trim(txtKodeKemasan.Text)
                If oKemasanHd.SelectOne(recStatus).Rows.Count > 0 Then
                    ' On next or previous, SelectOne moves relative to the code in the textbox, so
                    ' the found record's code must be copied back; for the current record the
                    ' typed code is kept as is.
                    If (recStatus <> DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord) Then
                        txtKodeKemasan.Text = .KdKemasan.Value
                    End If
                    txtNamaKemasan.Text = .NmKemasan.Value.Trim()
                    txtInisial.Text = .Inisial.Value
                    txtKodeBarang.Text = .KdBarang.Value.Trim()
                    ' Runs after KdBarang is written to the textbox, because _OpenItem reads the
                    ' code from there.
                    _OpenItem(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
                    CommonFunction.SelectListItem(ddlJenisHarga, .JenisHarga.Value)

                    If (.JenisHarga.Value = "1") Then
                        CommonFunction.ShowPanel(pnlHargaSatuan, True)
                    Else
                        CommonFunction.ShowPanel(pnlHargaSatuan, False)
                    End If
                    txtHargaSatuan.Text = Format(.HargaSatuan.Value, "#,##0.00")


                Else
                    ' Check to see if we are browsing to another record
                    If (recStatus <> DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord) Then
                        oKemasanHd.Dispose()
                        Exit Sub
                    End If
                    txtNamaKemasan.Text = String.Empty
                    txtInisial.Text = String.Empty
                    txtKodeBarang.Text = String.Empty
                    lblNamaBarang.Text = String.Empty
                    ddlJenisHarga.Items.Clear()
                    ddlJenisHarga.Items.Add(New ListItem("Harga Satuan", "1"))
                    ddlJenisHarga.Items.Add(New ListItem("Harga Kumulatif", "2"))
                    txtHargaSatuan.Text = "0.00"

                    clearAddNewRow()
                    UpdateViewGridKemasan()

                    CommonFunction.ShowPanel(pnlHeader, True)
                    CommonFunction.ShowPanel(pnlAddNewRow, False)
                    CommonFunction.ShowPanel(pnlHargaSatuan, True)

                End If
            End With

            oKemasanHd.Dispose()
            oKemasanHd = Nothing

            ' Rebinds the grid for the code now in the textbox, which after next or previous is
            ' the newly found header.
            UpdateViewGridKemasan()
        End Sub

        ' ---------------------------------------------------------------------
        Private Sub _deleteKemasan()

            If Len(txtKodeKemasan.Text.Trim()) = 0 Then Exit Sub

            ' The price rows are deleted before the header, and even when the header Delete then
            ' returns False.
            _deleteAllKemasanDt()

            Dim oKemasanHd As DRAVANIX.BussinessRules.kemasanHd
            oKemasanHd = New DRAVANIX.BussinessRules.kemasanHd()

            With oKemasanHd
                .KdKemasan = txtKodeKemasan.Text
                If .Delete Then
                    ' The form is cleared only when the header delete reports success.
                    prepareScreen()
                End If
            End With
            oKemasanHd.Dispose()
            oKemasanHd = Nothing

        End Sub

        Private Sub _save()
            Page.Validate()
            If Not Page.IsValid Then
                Exit Sub
            End If

            Dim oKemasanHd As DRAVANIX.BussinessRules.kemasanHd
            oKemasanHd = New DRAVANIX.BussinessRules.kemasanHd()
            Dim IsAvail As Boolean = False
            Try
            With oKemasanHd
                .KdKemasan = Trim(txtKodeKemasan.Text)
                IsAvail = oKemasanHd.SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0
                With oKemasanHd
                    .KdKemasan = Trim(txtKodeKemasan.Text.ToUpper())
                    .NmKemasan = Trim(txtNamaKemasan.Text.ToUpper())
                    .Inisial = Trim(txtInisial.Text.ToUpper())
                    .KdBarang = Trim(txtKodeBarang.Text)
                    .JenisHarga = Trim(ddlJenisHarga.SelectedItem.Value)
                    ' CDec throws on text that is not numeric in the current culture.
                    .HargaSatuan = CDec(txtHargaSatuan.Text)
                    .Klip = False
                End With

                If (IsAvail) Then
                    ' The result of Update or Insert is not checked here; the Finally block
                    ' disposes the object even if either call throws.
                    .Update()
                Else
                    .Insert()
                End If

            End With

            Finally
                oKemasanHd.Dispose()
                oKemasanHd = Nothing
            End Try
            ' Reloads from storage so the form shows the stored values, such as the upper-cased
            ' name and the formatted price, and rebinds the grid.
            _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)

        End Sub

        ''' <summary>
        ''' Deletes the single row matching the current header code plus this exact minimum and
        ''' maximum pair, then rebinds the grid.
        ''' </summary>
        Private Sub _deleteKemasanDt(ByVal Min As Double, ByVal Max As Double)
            Dim oKemasanDt As New DRAVANIX.BussinessRules.kemasanDt
            With oKemasanDt
                .KdKemas = Trim(txtKodeKemasan.Text)
                .Min = Min
                .Max = Max
                .Delete()
            End With

            oKemasanDt.Dispose()
            oKemasanDt = Nothing
            UpdateViewGridKemasan()
        End Sub

        ''' <summary>
        ''' Removes every price row stored under the current header code.
        ''' </summary>
        Private Sub _deleteAllKemasanDt()
            Dim oKemasanDt As New DRAVANIX.BussinessRules.kemasanDt
            With oKemasanDt
                .KdKemas = Trim(txtKodeKemasan.Text)
                .DeleteByKdKemas()
            End With

            oKemasanDt.Dispose()
            oKemasanDt = Nothing
        End Sub

        Private Sub AddNewKemasan()
            Page.Validate()
            If Not Page.IsValid Then
                Exit Sub
            End If

            ' Saves the header first, so the row being added has a stored header, and any unsaved
            ' header edits are written too.
            _save()
            Dim oKemasanDt As New DRAVANIX.BussinessRules.kemasanDt
            Dim ok As Boolean = False
            Dim IsAvail As Boolean = False
            With oKemasanDt
                .KdKemas = Trim(txtKodeKemasan.Text)
                .Min = CDbl(txtJmlMinimum.Text)
                .Max = CDbl(txtJmlMaximum.Text)
                ' The lookup is by code, minimum and maximum. If a row for 1 to 10 already exists,
                ' saving 1 to 10 again updates its price and closes the panel. A new pair such as
                ' 11 to 20 is inserted and the panel stays open for the next row.
                IsAvail = oKemasanDt.SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0

                With oKemasanDt
                    .KdKemas = Trim(txtKodeKemasan.Text)
                    .Min = CDbl(txtJmlMinimum.Text)
                    .Max = CDbl(txtJmlMaximum.Text)
                    .Harga = CDbl(txtHarga.Text)
                End With
                If (IsAvail) Then
                    ok = .Update()
                    CommonFunction.ShowPanel(pnlAddNewRow, False)
                Else
                    ok = .Insert()
                End If

                ' When Update or Insert fails, the grid and the entry fields are left as they
                ' were.
                If ok Then
                    UpdateViewGridKemasan()
                    clearAddNewRow()
                End If

            End With

            oKemasanDt.Dispose()
            oKemasanDt = Nothing
        End Sub

        Private Sub UpdateViewGridKemasan()

            Dim oKemasanDt As New DRAVANIX.BussinessRules.kemasanDt
            Dim dv As DataTable
            With oKemasanDt
                .KdKemas = Trim(txtKodeKemasan.Text)
                dv = .SelectByKdKemas()
            End With

            oKemasanDt.Dispose()
            oKemasanDt = Nothing

            ' The same DataView is stored in Session so that sorting can reorder it without
            ' another query. The key is shared by every page in the session that uses it.
            gridKemasan.DataSource = dv.DefaultView
            gridKemasan.DataBind()
            Session("DictatedDV") = dv.DefaultView

        End Sub

        ' ---------------------------------------------------------------------
        Private Sub _OpenItem(ByVal recStatus As DRAVANIX.BussinessRules.DRAVANIXRecStatus)

            If Len(txtKodeBarang.Text.Trim()) = 0 Then Exit Sub

            Dim oItem As DRAVANIX.BussinessRules.inventoryItem
            oItem = New DRAVANIX.BussinessRules.inventoryItem()

            With oItem
                .KdBarang = txtKodeBarang.Text
                If .SelectOne(recStatus).Rows.Count > 0 Then
                    lblNamaBarang.Text = .Nmdesc1.Value.Trim()
                Else
                    lblNamaBarang.Text = String.Empty
                End If
            End With
            oItem.Dispose()
            oItem = Nothing

        End Sub

#End Region

#Region "Sorting"
        Private Sub gridKemasan_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridKemasan.SortCommand
            ' Sort state lives in Session, so it persists across postbacks and across records
            ' opened on this page.
            Dim SortExpression As String = CStr(Session("SortExp"))
            Dim SortDirection As String = CStr(Session("SortDir"))

            ' Clicking a new column starts ascending, and clicking the same column again toggles
            ' the direction. For example, two clicks on "Harga" yield "Harga asc" and then "Harga
            ' desc".
            If SortExpression <> e.SortExpression Then
                SortExpression = e.SortExpression
                SortDirection = "asc"
            Else
                If SortDirection = "asc" Then
                    SortDirection = "desc"
                Else
                    SortDirection = "asc"
                End If
            End If
            Session("SortExp") = SortExpression
            Session("SortDir") = SortDirection

            BindDataGrid(SortExpression & " " & SortDirection)

        End Sub

        Private Sub BindDataGrid(ByVal sortExpression As String)
            Dim DV As DataView
            ' Expects the view that UpdateViewGridKemasan stored in this session; if Session holds
            ' no view, DV is Nothing.
            DV = CType(Session("DictatedDV"), DataView)

            If sortExpression.Length > 0 Then
                ' Sorting sets Sort on the cached view itself, so the order also holds for later
                ' binds of that same view until UpdateViewGridKemasan replaces it.
                DV.Sort = sortExpression
                Session("DictatedDV") = DV
            End If

            gridKemasan.DataSource = DV
            gridKemasan.DataBind()
        End Sub

#End Region

    End Class

End Namespace
