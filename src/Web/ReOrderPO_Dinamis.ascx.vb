' Shows a sortable re-order grid bound to a DataView kept in session under DictatedDVDinamis, with
' a unit dropdown in each data row. As each row is created during binding, its dropdown is filled
' with the units returned for that row's item code, and the row's own unit is preselected. Sort
' clicks set the direction through session keys and rebind from the stored view.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web
Imports DRAVANIX.SystemFrameWork
Imports DRAVANIX.Common

Namespace Web
Partial Class ReOrderPO_Dinamis
    Inherits System.Web.UI.UserControl

    Private Sub gridReorderPO_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridReorderPO.ItemCreated
        Dim _dvRow As System.Data.DataRowView
        Dim _ddlSatuan As DropDownList
        Dim _kodeBarang, _satuan As String
        Dim _txQtyPesan As TextBox
        Dim _faktor As BussinessRules.faktor
        Dim _dtb As Data.DataTable

        Select Case e.Item.ItemType
            Case WebControls.ListItemType.Item, WebControls.ListItemType.AlternatingItem
                ' DataItem is only set while DataBind runs. Rows rebuilt from view state on
                ' postback have none, so they are skipped and their dropdowns keep their restored
                ' items.
                _dvRow = CType(e.Item.DataItem, System.Data.DataRowView)

                If _dvRow Is Nothing Then
                    Exit Select
                End If

                _kodeBarang = CType(_dvRow.Row.Item("kdbarang"), String).Trim
                _satuan = CType(_dvRow.Row.Item("satuankc"), String).Trim
                _txQtyPesan = CType(e.Item.FindControl("txtQtyPesan"), TextBox)

                _ddlSatuan = CType(e.Item.FindControl("_ddlSatuan"), DropDownList)
                ' The client handler finds the quantity box in the same row by swapping the
                ' dropdown's ID for the textbox's ID inside its own client ID, then shows that
                ' box's value in an alert.
                _ddlSatuan.Attributes.Add("OnChange", "javascript:alert(document.getElementById(this.id.replace('" & _ddlSatuan.ID & "', '" & _txQtyPesan.ID & "')).value);")
                _faktor = New BussinessRules.faktor
                _faktor.KdBarang = Trim(_kodeBarang)
                _dtb = _faktor.SelectBykdBarang()

                With _ddlSatuan
                    Dim i As Integer
                    Dim rows As Data.DataRow()
                    rows = _dtb.Select()

                    Try
                        .Items.Clear()
                    Catch
                    End Try
                    If rows.Length > 0 Then
                        ' The loop is one-based, so rows(i - 1) reads each unit, and a failed add
                        ' skips only that unit.
                        For i = 1 To rows.Length
                            Try

                                .Items.Add(New ListItem(ProcessNull.GetString(rows(i - 1).Item("satuanalt"))))

                            Catch

                            End Try
                        Next
                    End If
                    ' Preselects the unit stored on the grid row (satuankc) among the loaded
                    ' alternatives.
                    Call CommonFunction.SelectListItem(_ddlSatuan, Trim(_satuan))
                End With
            Case Else
                Exit Select
        End Select
    End Sub
    Private Sub gridReorderPO_SortCommand(ByVal source As Object, ByVal e As DataGridSortCommandEventArgs) Handles gridReorderPO.SortCommand
        Dim sortExp As String
        Dim sortDir As String

        sortExp = CStr(Session("SortExp"))
        sortDir = CStr(Session("SortDir"))
        ' A new column starts ascending, and clicking the same column again flips it, e.g.
        ' kdbarang gives "kdbarang asc", then "kdbarang desc".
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


        dv = CType(Session("DictatedDVDinamis"), DataView)

        ' An empty expression keeps the stored view's current sort. The view must already be in
        ' session, or the Sort assignment fails.
        If sortExpression.Length > 0 Then
            dv.Sort = sortExpression
            Session("DictatedDVDinamis") = dv
        End If

        gridReorderPO.DataSource = dv
        gridReorderPO.DataBind()
    End Sub

End Class
End Namespace
