' Lists patient rows from GetPatientRIData in gridPasienRI, either for every ward or for the one
' chosen in ddlRuang, and moves the browser to returResepRI.aspx when a row is clicked. Page_Load
' registers the client function that row clicks call, and on first load shows all rows.
' UpdateViewGrid binds the grid and stores its DataView in session under "DictatedDV". The sort
' handler reorders that stored view and rebinds it, keeping the sort column and direction in
' session between postbacks.
Imports System.Web
Imports System.Text
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports DRAVANIX.Common
Imports DRAVANIX.Common.ErrorHandler
Imports System.Data
Imports DRAVANIX.SystemFrameWork
Namespace Web.secure.transaksi.Pelayanan.ReturResep.ReturResepRI
Partial Public Class returResepRiSelReg
    Inherits PageBase

#Region "Page_Init, Page_load"

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim script As New StringBuilder
        ' The generated function replaces the current window location with returResepRI.aspx,
        ' putting the clicked row's value in id and leaving nb and no empty.
        script.Append("<script language=JavaScript> function openreturResepRI(querystring){" & Environment.NewLine)
        script.Append("var url = '" & UrlBase & "/secure/transaksi/Pelayanan/ReturResep/ReturResepRI/returResepRI.aspx?nb=&no=&id='+querystring;" & Environment.NewLine)
        script.Append("var urlasli = document.location;" & Environment.NewLine)
        script.Append("window.location.href = url;}</script>")

        ' The key "OpenResep" keeps the block from being registered twice in one request; each
        ' row's onclick calls the function it defines.
        If Not Page.IsClientScriptBlockRegistered("OpenResep") Then
            Page.RegisterClientScriptBlock("OpenResep", script.ToString)
        End If

        ' The first request starts with the all-wards filter, so the dropdown stays disabled and
        ' empty until the checkbox is cleared.
        If Not Page.IsPostBack Then
            chkSemua.Checked = True

            ddlRuang.Enabled = False

            UpdateViewGrid()
        End If
    End Sub

    Private Sub loadRuangRawat()
        Dim oRecord As New BussinessRules.resepri
        Dim dtTable As DataTable = oRecord.dtTableRuangRI()

        If dtTable.Rows.Count > 0 Then
            For i As Integer = 0 To dtTable.Rows.Count - 1
                ' Each item shows nmRuang and carries kdRuang as its value, which UpdateViewGrid
                ' later passes as the filter.
                Me.ddlRuang.Items.Add(New ListItem(ProcessNull.GetString(dtTable.Rows(i)("nmRuang")), _
                                                   ProcessNull.GetString(dtTable.Rows(i)("kdRuang"))))
            Next

        End If
    End Sub

    Private Sub chkSemua_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSemua.CheckedChanged
        If chkSemua.Checked Then
            ddlRuang.Enabled = False

            ' loadRuangRawat only appends items, so clearing here keeps a later uncheck from
            ' listing every ward twice.
            ddlRuang.Items.Clear()

        Else
            ddlRuang.Enabled = True

            loadRuangRawat()

        End If

        UpdateViewGrid()
    End Sub

    Private Sub ddlRuang_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlRuang.SelectedIndexChanged
        UpdateViewGrid()
    End Sub

    Private Sub UpdateViewGrid()

        Dim oRecord As New BussinessRules.resepri
        Dim dataTable As DataTable

        ' With the checkbox cleared, the selected item's kdRuang filters the query; when it is
        ' checked, Nothing is passed to request all rows.
        If Not chkSemua.Checked Then
            dataTable = oRecord.GetPatientRIData(ddlRuang.SelectedItem.Value)
        Else
            dataTable = oRecord.GetPatientRIData(Nothing)
        End If

        gridPasienRI.DataSource = dataTable.DefaultView
        gridPasienRI.DataBind()

        ' A freshly queried view carries no Sort, but SortExp and SortDir stay in session, so the
        ' next click on the same column flips from the stored direction.
        Session("DictatedDV") = dataTable.DefaultView
    End Sub

    Private Sub gridPasienRI_ItemCreated(sender As Object, e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridPasienRI.ItemCreated
        Dim dataView As DataRowView
        Dim key As String
        Dim noreg As String
        Dim strOnMouseOver As String
        Select Case e.Item.ItemType
            Case ListItemType.Item, ListItemType.AlternatingItem
                dataView = CType(e.Item.DataItem, DataRowView)
                If dataView IsNot Nothing Then
                    key = CType(dataView.Row(0), String).Trim()
                    noreg = CType(dataView.Row("noreg"), String).Trim()
                    strOnMouseOver = "'"
                    ' Quotes become spaces because noreg is written inside a single-quoted
                    ' JavaScript argument; for example A'12 is emitted as A 12.
                    noreg = Replace(noreg, "'", " ")
                    noreg = Replace(noreg, Chr(34), " ")
                    e.Item.Attributes.Add("onmouseover", "javascript:this.style.backgroundColor='" & "#ffd27a'" & ";this.focus;")
                    e.Item.Attributes.Add("onmouseout", "javascript:this.style.backgroundColor='white'")
                    e.Item.Attributes.Add("onclick", "openreturResepRI('" + noreg + "')")

                End If
        End Select
    End Sub
#Region "Sorting"
    ''' <summary>
    ''' Clicking noreg once binds with "noreg asc", clicking it again gives "noreg desc", and
    ''' clicking a different column starts over at asc.
    ''' </summary>
    Private Sub gridPasienRI_SortCommand(source As Object, e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridPasienRI.SortCommand
        ' Retrieve the current sorting information from Session
        Dim sortExp As String = CStr(Session("SortExp"))
        Dim sortDir As String = CStr(Session("SortDir"))

        ' If this is the same expression then switch
        ' the sort direction, otherwise start with
        ' "asc"
        If sortExp = e.SortExpression Then
            If sortDir = "asc" Then
                sortDir = "desc"
            Else
                sortDir = "asc"
            End If
        Else
            sortExp = e.SortExpression
            sortDir = "asc"
        End If

        ' Update the sort state in Session
        Session("SortExp") = sortExp
        Session("SortDir") = sortDir

        ' Use sortExp and sortDir to write your sort method
        ' and resort your data
        BindDataGrid(sortExp & " " & sortDir)
    End Sub
    Private Sub BindDataGrid(ByVal sortExpression As String)
        ' In this case the data is held in a DataView - could equally 
        ' sort a DataTable or DataReader
        Dim myDataView As DataView = CType(Session("DictatedDV"), DataView)
        If myDataView Is Nothing Then
            ' The stored view is gone when the session ends, so it is rebuilt for the current ward filter.
            UpdateViewGrid()
            myDataView = CType(Session("DictatedDV"), DataView)
        End If
        ' An empty expression leaves the stored view in its current order and only rebinds it.
        If sortExpression.Length > 0 Then
            myDataView.Sort = sortExpression
            Session("DictatedDV") = myDataView
        End If
        ' The grid cannot use a DataReader as a datasource
        gridPasienRI.DataSource = myDataView
        gridPasienRI.DataBind()
    End Sub
#End Region
End Class
End Namespace
