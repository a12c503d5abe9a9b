Namespace Web
Public Class reorderpo2_List
    Inherits System.Web.UI.UserControl

    Private Sub gridReorderPO_SortCommand(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridReorderPO.SortCommand
        ' Sort Processing.
        Dim sExpr As String = Session("SortExp")
        Dim sDir As String = Session("SortDir")

        ' Same Column Clicked?
        If sExpr <> e.SortExpression Then
            sExpr = e.SortExpression
            sDir = "asc"
        Else
            ' Same column, reverse sort order!
            If sDir = "asc" Then
                sDir = "desc"
            Else
                sDir = "asc"
            End If
        End If

        ' Save expression and direction settings.
        Session("SortExp") = sExpr
        Session("SortDir") = sDir

        ' Rebind the Grid.
        Me.BindDataGrid(sExpr & " " & sDir)
    End Sub

    ' Add our sort to any provided and set the Grid's datasource.
    Private Sub BindDataGrid(ByVal sortExpression As String)

        Dim dv As DataView = Session("DictatedDVStatis")

        ' An empty expression keeps the view's current sort; DataView.Sort takes a form like
        ' "column desc".
        If sortExpression.Length > 0 Then
            dv.Sort = sortExpression
            Session("DictatedDVStatis") = dv
        End If

        gridReorderPO.DataSource = dv
        gridReorderPO.DataBind()
    End Sub

End Class
End Namespace
