' Shows the supplier price rows for one inventory item and lets the user sort them. On first load
' the item code can come from the query string "i", and later from changes to the code textbox.
' _OpenItem then looks up the item name and refreshes the grid. The grid's DataView is kept in
' session under "DictatedDV". The sort handler keeps the column and direction in session, so
' repeated clicks on a column toggle the order.
Namespace Web.secure
Public Class InformasiHargaBeliItem
    Inherits PageBase


    ''' <summary>
    ''' Holds the raw value of query-string key "i", which is trimmed where it is used.
    ''' </summary>
    Private _KdBarang As String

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

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If Not Me("82007") Then
            Throw New Exception("ACCESS DENIED<br/>You might not have permission to view this directory or page.<br/>If you believe you should be able to view this directory or page, please contact your System Administrator.")
        End If

        If IsPostBack Then
            Exit Sub
        End If

        ' The client-side click opens an item picker script and passes the textbox's client ID, so
        ' the script can target the rendered input.
        lbtnKodeItem.Attributes.Add("OnClick", "ShowDialogItemAll('" & txtKodeItem.ClientID & "');")

        ' A non-blank "i" preselects the item as if it had been typed into the textbox.
        If Me.ReadQueryString Then
            txtKodeItem.Text = Me._KdBarang.Trim
            Me._OpenItem()
        End If

        Me.DataBind()

    End Sub

    Private Sub txtKodeItem_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtKodeItem.TextChanged
        _OpenItem()
    End Sub

    Private Function ReadQueryString() As Boolean

        _KdBarang = Request.QueryString("i")
        If _KdBarang Is Nothing Then Return False
        ' Returns False for a missing or whitespace-only value and True otherwise.
        Return (Len(_KdBarang.Trim) > 0)

    End Function

    Private Sub _OpenItem()

        Dim m As New DRAVANIX.BussinessRules.inventoryItem
        With m
            .KdBarang = Trim(txtKodeItem.Text)
            ' When no current record matches, both boxes are cleared and the grid is still
            ' refreshed, using the empty code.
            If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                txtNamaItem.Text = .Nmdesc1.Value.Trim
            Else
                txtKodeItem.Text = String.Empty
                txtNamaItem.Text = String.Empty
            End If
        End With
        m.Dispose()
        m = Nothing

        UpdateViewgridInformasiHarga()

    End Sub

    Private Sub UpdateViewgridInformasiHarga()

        Dim p As DRAVANIX.BussinessRules.MatriksSupplierItem = New DRAVANIX.BussinessRules.MatriksSupplierItem
        Dim dt As DataTable
        With p
            ' Filters by the textbox value, so whatever _OpenItem left there, including an empty
            ' string, decides which rows appear.
            .KdBarang = Me.txtKodeItem.Text.Trim
            dt = p.SelectByKdBarang()

        End With
        p.Dispose()
        p = Nothing

        Me.gridInformasiHarga.DataSource = dt.DefaultView
        Me.gridInformasiHarga.DataBind()
        ' The view is cached in session for the sort postback that follows it.
        Me.Session("DictatedDV") = CType(dt.DefaultView, DataView)

    End Sub
    Private Sub gridInformasiHarga_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridInformasiHarga.SortCommand
        Dim sortExpression As String = CType(Session("SortExp"), String)
        Dim sortDir As String = CType(Session("SortDir"), String)

        ' Clicking a new column starts ascending, and clicking the same column again flips the
        ' direction. On the first sort the session values are Nothing, which compares unequal to
        ' any non-empty expression, so sorting starts ascending.
        If sortExpression <> e.SortExpression Then
            sortExpression = e.SortExpression
            sortDir = "asc"
        Else
            If sortDir = "asc" Then
                sortDir = "desc"
            Else
                sortDir = "asc"
            End If
        End If

        Session("SortExp") = sortExpression
        Session("SortDir") = sortDir

        BindDataGrid(sortExpression & " " & sortDir)
    End Sub

    ''' <summary>
    ''' Requeries this page's item first, because the session's cached view may belong to another
    ''' window or be gone. An empty expression rebinds in the query's order.
    ''' </summary>
    Private Sub BindDataGrid(ByVal sortExpression As String)

        UpdateViewgridInformasiHarga()
        Dim dv As DataView = CType(Session("DictatedDV"), DataView)
        If (sortExpression.Length > 0) Then
            ' The sort is applied to the freshly requeried view and stored back, so the session
            ' holds the sorted view for the next click.
            dv.Sort = sortExpression
            Session("DictatedDV") = dv
        End If

        gridInformasiHarga.DataSource = dv
        gridInformasiHarga.DataBind()

    End Sub
End Class
End Namespace
