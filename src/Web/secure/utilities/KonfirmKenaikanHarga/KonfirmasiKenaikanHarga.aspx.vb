' Lists inventory items with a price increase waiting for confirmation, lets the user tick rows,
' and submits the ticked item codes with their accepted prices through the inventoryItem business
' object. The first request binds the grid via UpdateViewgridMaintSP and stores its DataView under
' the same session keys the discount page uses. Sorting toggles direction in the session and
' re-sorts that stored view. Save reads the checkboxes restored on postback, builds a table with
' createTmpTable, sends it with the current user as updater, then reloads the grid.
Namespace Web.secure.utilities.KonfirmKenaikanHarga
    Public Class KonfirmasiKenaikanHarga
        Inherits PageBase

        ''' <summary>
        ''' Serves as both the permission key and the toolbar MenuID.
        ''' </summary>
        Private MODULE_ID As String = "82402"

#Region " Web Form Designer Generated Code "

        '''<summary>
        '''    Required method for Designer support - do not modify
        '''    the contents of this method with the code editor.
        '''</summary>
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

        End Sub

        Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
            'CODEGEN: This method call is required by the Web Form Designer
            'Do not modify it using the code editor.
            InitializeComponent()
        End Sub

#End Region

        ''' <summary>
        ''' The access check runs on every request, so toolbar and sort postbacks are refused as
        ''' well as the first load.
        ''' </summary>
        Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
            ' Checking Permission
            If Not Me(MODULE_ID) Then _
                Throw New Exception("ACCESS DENIED<br/>You might not have permission to view this directory or page.<br/>If you believe you should be able to view this directory or page, please contact your System Administrator.")

            ' The grid is only bound on the first request; postbacks keep the user's ticks so
            ' UpdateSP can read them.
            If (IsPostBack) Then
            Else
                ' Assign Toolbar's UserGroupID & MenuID
                Me.CSSToolbar.UserGroupID = LoggedOnUserGroupID
                Me.CSSToolbar.MenuID = MODULE_ID.Trim

                setToolbarVisibleButton()

                ' Set Toolbar
                setToolbarVisibleButton()

                ' Bind Data Grid                
                UpdateViewgridMaintSP()

                ' The grid is bound a second time here, through the page's recursive DataBind,
                ' from the DataSource already set.
                DataBind()
            End If
        End Sub

        ''' <summary>
        ''' Only New and Save are handled by the click handler, and the other buttons listed here
        ''' are hidden.
        ''' </summary>
        Private Sub setToolbarVisibleButton()
            With Me.CSSToolbar
                .VisibleButton(CSSToolbarItem.tidVoid) = False
                .VisibleButton(CSSToolbarItem.tidDelete) = False
                .VisibleButton(CSSToolbarItem.tidNext) = False
                .VisibleButton(CSSToolbarItem.tidPrint) = False
                .VisibleButton(CSSToolbarItem.tidPrevious) = False
                .VisibleButton(CSSToolbarItem.tidApprove) = False
            End With
        End Sub

#Region "Toolbar"

        ' *** Handles : Toolbar's Click command 
        Private Sub mdlToolbar_commandBarClick(ByVal sender As Object, ByVal e As CSSToolbarItem) Handles CSSToolbar.CSSToolbarItemClick

            ' New re-queries the grid and discards any ticks, Save submits them, and other buttons
            ' do nothing.
            Select Case e
                Case CSSToolbarItem.tidNew
                    UpdateViewgridMaintSP()

                Case CSSToolbarItem.tidSave
                    UpdateSP()

            End Select

        End Sub

#End Region

        ''' <summary>
        ''' Runs for every data and alternating row each time items are created, adding the
        ''' client-side colorRow call to its checkbox.
        ''' </summary>
        Private Sub gridMaintSP_ItemCreated(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridMaintSP.ItemCreated
            If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
                Dim chkPesan = CType(e.Item.FindControl("_chkPesan"), CheckBox)
                chkPesan.Attributes.Add("OnClick", "javascript:colorRow(this);")
            End If
        End Sub

#Region "updateViewGrid & sorting"

        ''' <summary>
        ''' The caller's variable is replaced with a fresh two-column table, item code plus accepted
        ''' price, which is the shape passed to UpdateKonfirmasiKenaikanHarga.
        ''' </summary>
        Private Sub createTmpTable(ByRef tbl As DataTable)
            tbl = New DataTable

            With tbl
                .Columns.Add("kdbarang", System.Type.GetType("System.String"))
                .Columns.Add("hargaterima", System.Type.GetType("System.Double"))
            End With
        End Sub

        ''' <summary>
        ''' Each call re-queries and stores an unsorted view, while SortExp and SortDir remain from
        ''' earlier clicks.
        ''' </summary>
        Private Sub UpdateViewgridMaintSP()
            Dim tbl As DataTable
            ' a. Bind Datagrid 
            Dim oItem As New DRAVANIX.BussinessRules.inventoryItem
            tbl = oItem.SelectForKonfirmasiKenaikanHarga
            oItem.Dispose()
            oItem = Nothing

            ' Bind Data Grid
            gridMaintSP.DataSource = tbl.DefaultView
            gridMaintSP.DataBind()

            ' store DataView in session                
            Session("DictatedDV") = tbl.DefaultView
        End Sub

        Private Sub UpdateSP()
            Dim n As Integer = 0
            Dim str As New Text.StringBuilder

            Dim tbl As DataTable
            createTmpTable(tbl)

            Dim itemX As DataGridItem
            Dim chkPesan As CheckBox
            Dim lblKdBarang, lblHargaTerima As Label
            Dim dr As DataRow

            ' Each grid item is scanned, and a row is added only when its checkbox is ticked.
            For Each itemX In gridMaintSP.Items
                chkPesan = CType(itemX.FindControl("_chkPesan"), CheckBox)
                lblKdBarang = CType(itemX.FindControl("_lblKdBarang"), Label)
                lblHargaTerima = CType(itemX.FindControl("_lblHargaTerima"), Label)

                If chkPesan.Checked = True Then
                    n = n + 1
                    dr = tbl.NewRow
                    dr("kdbarang") = Trim(lblKdBarang.Text)
                    ' The price label is parsed with CDbl under the current culture; text that is
                    ' blank or not numeric throws and stops the save.
                    dr("hargaterima") = CDbl(Trim(lblHargaTerima.Text))
                    tbl.Rows.Add(dr)
                End If
            Next

            ' With nothing ticked, the method throws before any database update is attempted.
            If n = 0 Then
                Throw New Exception("Maaf, Anda belum memilih Barang yang akan dikonfirmasikan kenaikan harganya !")
            End If

            Dim oItem As New DRAVANIX.BussinessRules.inventoryItem
            ' update price increase confirmation
            With oItem
                ' The updater must be assigned before the table is submitted.
                .updater = Trim(LoggedOnUserID)
                .UpdateKonfirmasiKenaikanHarga(tbl)
                .Dispose()
            End With
            oItem = Nothing

            ' refresh gridMaintSP
            UpdateViewgridMaintSP()

        End Sub

        ' *** Handles : grid Sorting
        Private Sub gridMaintSP_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridMaintSP.SortCommand
            Dim strSortExpression, strSortDirection As String

            strSortExpression = CStr(Session("SortExp"))
            strSortDirection = CStr(Session("SortDir"))

            ' Switching columns resets to ascending, and repeating a column alternates. For
            ' example, "kdbarang asc" becomes "kdbarang desc" on the next kdbarang click. An empty
            ' session value compares unequal, so the first sort is ascending.
            If strSortExpression <> e.SortExpression Then
                strSortExpression = e.SortExpression
                strSortDirection = "asc"
            Else
                If strSortDirection = "asc" Then
                    strSortDirection = "desc"
                Else
                    strSortDirection = "asc"
                End If
            End If

            ' store sort states in session                
            Session("SortExp") = strSortExpression
            Session("SortDir") = strSortDirection

            BindDataGrid(strSortExpression & " " & strSortDirection)
        End Sub

        ' Bind Data Grid
        Private Sub BindDataGrid(ByVal sortExpression As String)
            Dim dv As DataView

            dv = CType(Session("DictatedDV"), DataView)
            ' The sort handler always passes text here. A view missing from the session leaves dv
            ' as Nothing, and the Sort assignment then throws.
            If sortExpression.Length > 0 Then
                dv.Sort = sortExpression
                Session("DictatedDV") = dv
            End If

            ' Bind Data Grid
            gridMaintSP.DataSource = dv
            gridMaintSP.DataBind()
        End Sub

#End Region

    End Class
End Namespace
