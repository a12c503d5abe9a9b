' Shows the re-order grid bound to the DataView kept in session under DictatedDVStatis, with no
' per-row controls. Sort state uses the same SortExp and SortDir session keys as the dynamic
' control, so a click here toggles against the last column sorted in either control.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web
Namespace Web
Partial Class ReOrderPO_Statis
    Inherits System.Web.UI.UserControl


    Private Sub gridReorderPO_SortCommand(ByVal source As Object, ByVal e As DataGridSortCommandEventArgs) Handles gridReorderPO.SortCommand
        Dim sortExp As String
        Dim sortDir As String

        sortExp = CStr(Session("SortExp"))
        sortDir = CStr(Session("SortDir"))
        If sortExp <> e.SortExpression Then

            sortExp = e.SortExpression
            sortDir = "asc"
        Else
            If sortDir = "asc" Then

                sortDir = "desc"
            Else

                sortDir = "asc"
            End If
        End If
        Session("SortExp") = sortExp
        Session("SortDir") = sortDir

        Call Me.BindDataGrid(sortExp & " " & sortDir)

    End Sub

    Private Sub BindDataGrid(ByVal sortExpression As String)

        Dim dv As DataView


        dv = CType(Session("DictatedDVStatis"), DataView)

        ' An empty expression binds the view with its existing sort and does not write it back to
        ' session.
        If sortExpression.Length > 0 Then
            dv.Sort = sortExpression
            Session("DictatedDVStatis") = dv
        End If

        gridReorderPO.DataSource = dv
        gridReorderPO.DataBind()
    End Sub

End Class
End Namespace
