' The page keeps a supplier-to-item matrix: for each supplier it stores items with a unit, price,
' discount and PPN flag. Entering or picking a supplier code loads the supplier through _Open,
' which then refreshes the matrix grid with UpdateViewGridObat. Adding rows hides the header and
' matrix panels and shows a checklist grid filled by UpdateViewGridCheckRop. The filter chosen for
' that grid is kept in lblSelectedSearchList, so paging reloads the same list. Save collects the
' checked rows into a DataTable for the business layer, and most state between postbacks lives in
' control values rather than in fields.
#Region " Imports "
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports System.Web.UI

Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

#End Region

Namespace Web.secure.master
Public Class MatriksSupplierItem
    Inherits PageBase

#Region " Private Variables "
    ''' <summary>
    ''' Serves both as the access-right key tested in Page_Load and as the toolbar's menu ID.
    ''' </summary>
    Private MODULE_ID As String = "81031"
#End Region

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

#Region "Page Events"
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Users without the module right get an exception instead of the page, on postbacks too.
        If Not Me(MODULE_ID) Then
            Throw New Exception("ACCESS DENIED<br/>You might not have permission to view this directory or page.<br/>If you believe you should be able to view this directory or page, please contact your System Administrator.")
        End If
        ' Setup below runs only on the first request; on postbacks the grids keep their view
        ' state, and the event handlers rebind them as needed.
        If IsPostBack Then Exit Sub

        ' ** Set Property CSSToolbar
        CSSToolbar.UserGroupID = LoggedOnUserGroupID
        CSSToolbar.MenuID = MODULE_ID.Trim
        ' ** Allow to View only members of Apps(MODULE_ID)
        setToolbarVisibleButton()
        CommonFunction.ShowPanel(panelSupplier, True)
        CommonFunction.ShowPanel(pnlMatriksSupplier, True)
        CommonFunction.ShowPanel(pnlCheckList, False)
        ' ReadQueryString has an empty body and so returns False, which means prepareScreen always
        ' runs on the first load.
        Dim readQS As Boolean = ReadQueryString()
        If readQS Then

        Else
            prepareScreen()
        End If
        ' The rendered ClientID is passed because the server ID can differ from the element ID in
        ' the browser; the dialog writes the chosen code into that textbox.
        lbtnSupplier.Attributes.Add("OnClick", "ShowDialogSupplier('" & Me.txtSupplier.ClientID & "');")
        ' On keydown the client script looks up the supplier by code from the textbox's current
        ' value, using the script variable urlbsupplier.
        Me.txtSupplier.Attributes.Add("OnKeyDown", "HookKeyCode(urlbsupplier,document.getElementById('" + Me.txtSupplier.ClientID + "').value,'" + Me.txtSupplier.ClientID + "','Kode');")

        Me._GetSearchList()
        CommonFunction.Focus(Me, Me.txtSupplier.ClientID)
        UpdateViewGridObat()
        ' Binds the whole page, including any data-binding expressions in the markup, after the
        ' grids and list were bound above.
        Me.DataBind()

    End Sub

#End Region

#Region " Control Events "
    Private Sub txtSupplierChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSupplier.TextChanged
        ' A changed code posts back and reloads that exact supplier; an unknown code clears all
        ' supplier fields.
        Me._Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
        CommonFunction.Focus(Me, Me.txtAlamat.ClientID)
    End Sub
    Private Sub gridMatriksSupplier_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles gridMatriksSupplier.ItemCommand
        Debug.WriteLine(e.CommandName)
        Select Case e.CommandName
            ' A new-row request opens the checklist with the default filter "A" and resets it to
            ' the first page.
            Case "_AddNewRow"
                CommonFunction.ShowPanel(pnlHeader, False)
                CommonFunction.ShowPanel(pnlMatriksSupplier, False)
                CommonFunction.ShowPanel(pnlCheckList, True)
                Me.lblSelectedSearchList.Text = "A"
                UpdateViewGridCheckRop("A", True)

            ' A matrix row is identified by supplier code, item code and alternate unit, so all
            ' three are read from the row before the delete.
            Case "__delete"
                Dim tmpKodeItem As Label = e.Item.FindControl("_lblKodeBarang")
                Dim tmpSatuan As Label = e.Item.FindControl("_lblSatuanAlt")
                If Not tmpKodeItem Is Nothing Then
                    DeleteObat(txtSupplier.Text.Trim, tmpKodeItem.Text.Trim, tmpSatuan.Text.Trim)
                    UpdateViewGridObat()
                End If

        End Select
    End Sub
    Private Sub gridMatriksSupplier_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridMatriksSupplier.ItemCreated
        Select Case e.Item.ItemType
            Case ListItemType.Item, ListItemType.AlternatingItem
                Dim tmpDeleteButton As ImageButton = e.Item.FindControl("__ibtnDelete")
                If Not tmpDeleteButton Is Nothing Then
                    ' The client confirmation returns false when the user declines, which cancels
                    ' the postback and the delete command.
                    tmpDeleteButton.Attributes.Add("OnClick", "javascript:return dlgDeleteRecordInGrid();")
                End If
        End Select
    End Sub
    ''' <summary>
    ''' If Save throws, for example when no row is checked, the grid refresh and panel switch below
    ''' are skipped and the checklist stays visible.
    ''' </summary>
    Private Sub btnSave_click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        Me.Save()
        UpdateViewGridObat()
        CommonFunction.ShowPanel(pnlHeader, True)
        CommonFunction.ShowPanel(pnlMatriksSupplier, True)
        CommonFunction.ShowPanel(pnlCheckList, False)
    End Sub
    ''' <summary>
    ''' Returns to the matrix view without saving anything from the checklist.
    ''' </summary>
    Private Sub btnCancel_click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        CommonFunction.ShowPanel(pnlHeader, True)
        CommonFunction.ShowPanel(pnlMatriksSupplier, True)
        CommonFunction.ShowPanel(pnlCheckList, False)
    End Sub
    Private Sub gridCheckList_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridCheckList.ItemCreated
        If e.Item.ItemType = ListItemType.Item Or _
            e.Item.ItemType = ListItemType.AlternatingItem Then
            Dim tmpCheckBox As CheckBox = e.Item.FindControl("_chkPesan")
            ' Client-side row highlighting only; the checked state is read on the server in Save.
            tmpCheckBox.Attributes.Add("OnClick", "javascript:colorRow(this);")
        End If
    End Sub

    Private Sub gridCheckList_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles gridCheckList.PageIndexChanged
        Me.gridCheckList.CurrentPageIndex = e.NewPageIndex
        ' Reuses the stored filter with IsNew False so the page index just set is not reset to
        ' zero.
        Me.UpdateViewGridCheckRop(Me.lblSelectedSearchList.Text.Trim, False)
    End Sub

#End Region

#Region " Toolbar "
    Private Sub setToolbarVisibleButton()
        With CSSToolbar
            .VisibleButton(CSSToolbarItem.tidApprove) = False
            .VisibleButton(CSSToolbarItem.tidVoid) = False
            .VisibleButton(CSSToolbarItem.tidPrint) = False
            .VisibleButton(CSSToolbarItem.tidDelete) = False
        End With
    End Sub
    ''' <summary>
    ''' Next and Previous move relative to the code currently in txtSupplier; Save from the toolbar
    ''' has no action here.
    ''' </summary>
    Private Sub mdlToolbar_commandBarClick(ByVal sender As Object, ByVal e As CSSToolbarItem) Handles CSSToolbar.CSSToolbarItemClick
        ' ** Using Select Case on parameter e (type of CSSToolbarItem)
        Select Case e
            Case CSSToolbarItem.tidNew
                prepareScreen()
            Case CSSToolbarItem.tidNext
                _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.NextRecord)
            Case CSSToolbarItem.tidPrevious
                _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.PreviousRecord)
            Case CSSToolbarItem.tidSave

        End Select
    End Sub
#End Region

#Region "Query String"
    Private Function ReadQueryString() As Boolean
    End Function
#End Region

    ''' <summary>
    ''' Clearing txtSupplier first means the matrix grid below is queried with an empty supplier
    ''' code.
    ''' </summary>
    Private Sub prepareScreen()

        txtSupplier.Text = String.Empty
        Desc_txtSupplier.Text = String.Empty
        Me.txtAlamat.Text = String.Empty
        Me.txtTelepon.Text = String.Empty

        With Me.CSSToolbar
            ' VoidConfirmation: the toolbar asks for a confirmation whenever Void is enabled.
            .EnableButton(CSSToolbarItem.tidVoid) = False
            .EnableButton(CSSToolbarItem.tidDelete) = False
            .EnableButton(CSSToolbarItem.tidNew) = False
            .EnableButton(CSSToolbarItem.tidSave) = False
            .EnableButton(CSSToolbarItem.tidNext) = True
            .EnableButton(CSSToolbarItem.tidPrevious) = True
        End With
        CommonFunction.ShowPanel(panelSupplier, True)
        CommonFunction.ShowPanel(Me.pnlMatriksSupplier, True)
        CommonFunction.ShowPanel(pnlCheckList, False)
        Me.UpdateViewGridObat()
        CommonFunction.Focus(Me, Me.txtSupplier.ClientID)

    End Sub
    Private Sub _Open(ByVal recStatus As DRAVANIX.BussinessRules.DRAVANIXRecStatus, Optional ByVal Max As String = "")
        ' An empty or whitespace-only code resets the screen instead of querying.
        If Len(Trim(txtSupplier.Text)) = 0 Then
            prepareScreen()
        Else
            Dim dbsupplier As New DRAVANIX.BussinessRules.supplier
            With dbsupplier
                .KdSupplier = Trim(txtSupplier.Text)
                ' SelectOne uses recStatus to pick the current, next or previous supplier relative
                ' to KdSupplier, and the fields are then read back from the object.
                If .SelectOne(recStatus).Rows.Count > 0 Then
                    txtSupplier.Text = Trim(.KdSupplier.Value)
                    Desc_txtSupplier.Text = Trim(.NamaSupplier.Value)
                    Me.txtAlamat.Text = Trim(.Alamat.Value)
                    Me.txtTelepon.Text = Trim(.Telepon.Value)
                Else
                    txtSupplier.Text = String.Empty
                    Me.Desc_txtSupplier.Text = String.Empty
                    Me.txtAlamat.Text = String.Empty
                    Me.txtTelepon.Text = String.Empty
                End If
            End With
            dbsupplier.Dispose()
            dbsupplier = Nothing
            ' Runs only when a code was entered, so the matrix always matches the supplier shown.
            UpdateViewGridObat()

        End If
    End Sub
    ''' <summary>
    ''' Lists the matrix rows for whatever code is currently in txtSupplier, trimmed.
    ''' </summary>
    Private Sub UpdateViewGridObat()
        Dim tmpTable As New DataTable
        Dim ddb As New DRAVANIX.BussinessRules.MatriksSupplierItem
        With ddb
            .KdSupplier = Me.txtSupplier.Text.Trim
            tmpTable = .SelectBySupplier()
        End With
        ddb.Dispose()
        ddb = Nothing

        gridMatriksSupplier.DataSource = tmpTable.DefaultView

        gridMatriksSupplier.DataBind()
    End Sub
    ''' <summary>
    ''' Deletes one matrix entry by its composite key; callers rebind the grid afterwards.
    ''' </summary>
    Private Sub DeleteObat(ByVal kdSupplier As String, ByVal kdbarang As String, ByVal satuan As String)
        With New DRAVANIX.BussinessRules.MatriksSupplierItem
            .KdSupplier = kdSupplier.Trim
            .KdBarang = kdbarang.Trim
            .SatuanAlt = satuan.Trim
            .Delete()
            .Dispose()
        End With
    End Sub

    ''' <summary>
    ''' Public so the search DataList in the markup can route its commands here; CommandName carries
    ''' the filter value, which is saved to the label for later paging.
    ''' </summary>
    Public Sub HandleItemSearchCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataListCommandEventArgs)

        CommonFunction.ShowPanel(pnlHeader, False)
        CommonFunction.ShowPanel(pnlMatriksSupplier, False)
        CommonFunction.ShowPanel(pnlCheckList, True)
        Me.lblSelectedSearchList.Text = e.CommandName
        UpdateViewGridCheckRop(e.CommandName, False)
    End Sub
    ''' <summary>
    ''' Rebuilt on every first load from inventoryItem.SelectForSearchList, and it supplies the
    ''' filter buttons handled by HandleItemSearchCommand.
    ''' </summary>
    Private Sub _GetSearchList()
        Dim tmpObat As New DRAVANIX.BussinessRules.inventoryItem
        Dim tmpTable As DataTable

        With tmpObat
            tmpTable = .SelectForSearchList()
        End With
        tmpObat.Dispose()
        tmpObat = Nothing

        listSearch.DataSource = tmpTable
        listSearch.DataBind()

    End Sub
    ''' <summary>
    ''' kdbarang is the filter from the search list, not a single item code; IsNew resets to page 0
    ''' so that a new, shorter list is not shown from a page index beyond its end.
    ''' </summary>
    Private Sub UpdateViewGridCheckRop(ByVal kdbarang As String, ByVal IsNew As Boolean)

        Dim tmpTable As DataTable

        With New DRAVANIX.BussinessRules.inventoryItem
            .Kdsupplier = Trim(txtSupplier.Text)
            .KdBarang = Trim(kdbarang)
            tmpTable = .SelectForMatriksSupplierItem()
            .Dispose()
        End With
        If IsNew Then
            gridCheckList.CurrentPageIndex = 0
        End If
        gridCheckList.DataSource = tmpTable.DefaultView
        gridCheckList.DataBind()
    End Sub

    ''' <summary>
    ''' Builds the row layout handed to InsertCheckList; the ByRef parameter is replaced with a new
    ''' table.
    ''' </summary>
    Private Sub createTmpTable(ByRef tbl As DataTable)
        tbl = New DataTable
        With tbl
            .Columns.Add("kdsupplier", Type.GetType("System.String"))
            .Columns.Add("KdBarang", Type.GetType("System.String"))
            .Columns.Add("SatuanAlt", Type.GetType("System.String"))
            .Columns.Add("Harga", Type.GetType("System.Decimal"))
            .Columns.Add("Diskon", Type.GetType("System.Decimal"))
            .Columns.Add("fPPN", Type.GetType("System.Boolean"))
        End With
    End Sub

    Private Sub Save()
        Dim itemCount As Integer = 0
        Dim strIDs As New Text.StringBuilder()

        Dim item As DataGridItem
        Dim chkPesan As CheckBox
        Dim lblKodeItem As Label
        Dim lblSatuan As Label
        Dim txtHarga As TextBox
        Dim txtdiskon As TextBox
        Dim chkPPN As CheckBox

        Dim tmpTable As DataTable = Nothing
        createTmpTable(tmpTable)

        ' Items holds only the rows of the grid page currently bound, so checks made on other
        ' pages are not part of this loop.
        For Each item In Me.gridCheckList.Items


            chkPesan = item.FindControl("_chkPesan")
            lblKodeItem = item.FindControl("_lblKodeBarang2")
            lblSatuan = item.FindControl("_lblSatuanAlt")
            txtHarga = item.FindControl("_txtHarga")

            txtdiskon = item.FindControl("_txtDiskon")

            chkPPN = item.FindControl("_chkPPN")
            If chkPesan.Checked Then
                itemCount = itemCount + 1

                Dim tmpRow As DataRow = tmpTable.NewRow
                tmpRow("kdsupplier") = Trim(Me.txtSupplier.Text)
                ' DataTable column lookup ignores case when no two columns differ only by case, so
                ' "kdBarang" resolves to the "KdBarang" column.
                tmpRow("kdBarang") = Trim(lblKodeItem.Text)
                tmpRow("SatuanAlt") = Trim(lblSatuan.Text)
                ' CDec uses the current culture and throws on empty or non-numeric text, which
                ' aborts Save before anything is inserted; for example "12.5" parses only where
                ' "." is the decimal separator.
                tmpRow("Harga") = CDec(Trim(txtHarga.Text))
                tmpRow("Diskon") = CDec(Trim(txtdiskon.Text))
                tmpRow("fPPN") = chkPPN.Checked
                tmpTable.Rows.Add(tmpRow)

            End If


        Next
        ' Throws when no row was checked, with the message telling the user no item was chosen, so
        ' InsertCheckList is never called with an empty table.
        If itemCount = 0 Then
            Throw New Exception("Anda belum memilih item !")
        End If
        With New DRAVANIX.BussinessRules.MatriksSupplierItem
            ' Stamps the inserted rows with the logged-on user's ID.
            .UsrUpdate = Me.LoggedOnUserID.Trim
            .InsertCheckList(tmpTable)
            .Dispose()
        End With

    End Sub
End Class
End Namespace
