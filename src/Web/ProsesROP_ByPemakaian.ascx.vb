Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Text
Imports System.Web.UI
Imports System.Web.UI.WebControls
Namespace Web
Partial Class ProsesROP_ByPemakaian
    Inherits System.Web.UI.UserControl

#Region "Grid Event Procedure"

    ''' <summary>
    ''' Runs as each grid row is built. Only data and alternating rows that carry a bound
    ''' DataRowView get a unit list, so rows rebuilt on postback without a data item are left alone.
    ''' </summary>
    Private Sub gridReorderPO_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridReorderPO.ItemCreated
        Select Case e.Item.ItemType
            Case ListItemType.AlternatingItem, ListItemType.Item
                Dim rowView As DataRowView = CType(e.Item.DataItem, DataRowView)
                If rowView Is Nothing Then Exit Sub

                Dim kdbarang As String = CStr(rowView.Row.Item("kdbarang")).Trim
                Dim satuan As String = CStr(rowView.Row.Item("satuankc")).Trim

                Dim txtQtyPesan As TextBox = CType(e.Item.FindControl("txtQtyPesan"), TextBox)

                Dim ddlSatuan As DropDownList = CType(e.Item.FindControl("_ddlSatuan"), DropDownList)
                ' Changing the unit pops up the value of this row's quantity box. The box's client
                ' id is found by replacing the drop-down's server ID with the text box's ID inside
                ' the drop-down's generated id.
                ddlSatuan.Attributes.Add("OnChange", "javascript:alert(document.getElementById(this.id.replace('" & ddlSatuan.ID & "', '" & txtQtyPesan.ID & "')).value);")

                Dim objfaktor As New BussinessRules.faktor
                Dim dt As DataTable
                Dim r As DataRow()
                objfaktor.KdBarang = New SqlString(Trim(kdbarang))
                ' Loads the alternate-unit rows for this item code. The satuanalt value of each
                ' row becomes one list entry.
                dt = objfaktor.SelectBykdBarang()

                With ddlSatuan
                    r = dt.Select

                    ' Clearing first stops units from an earlier binding from piling up when the
                    ' row is rebuilt.
                    Try : .Items.Clear() : Catch : End Try

                    If r.Length > 0 Then
                        ' The counter is 1-based, so r(i - 1) is used to index the 0-based array.
                        ' For example, 3 rows give i = 1..3, which reads r(0)..r(2).
                        For i As Integer = 1 To r.Length
                            Try : .Items.Add(New ListItem(CType(Common.ProcessNull.GetString(r(i - 1)("satuanalt")), String))) : Catch : End Try
                        Next
                    End If

                    ' Preselects the row's own trimmed satuankc unit among the loaded alternates.
                    CommonFunction.SelectListItem(ddlSatuan, Trim(satuan))
                End With

        End Select
    End Sub

#End Region

End Class
End Namespace
