' Fills each data or alternating grid row, as it is created, with a unit drop-down of the item's
' alternative units, looked up by the row's item code, and preselects the row's own unit. It also
' attaches a client-side change handler that shows the row's quantity value.
Imports System.Web.UI.WebControls
Imports DRAVANIX.BussinessRules
Imports DRAVANIX.Common

Namespace Web
Partial Public Class PermintaanPembelian_List
    Inherits System.Web.UI.UserControl

    Private Sub gridPermintaanPembelian_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridPermintaanPembelian.ItemCreated
        Select Case e.Item.ItemType
            Case ListItemType.Item, ListItemType.AlternatingItem

                Dim row As DataRowView = CType(e.Item.DataItem, DataRowView)
                ' ItemCreated also fires when rows are rebuilt without data binding; DataItem is
                ' then Nothing and the row is skipped.
                If row Is Nothing Then Exit Select

                Dim kdBarang As String = CStr(row.Row.Item("kdbarang")).Trim()

                Dim _satuanfaktor As String = CStr(row.Row.Item("satuankc")).Trim()

                Dim _qtyMinta As TextBox = CType(e.Item.FindControl("txtQtyMinta"), TextBox)

                Dim _ddlSatuan As DropDownList = CType(e.Item.FindControl("_ddlSatuan"), DropDownList)

                ' The script finds the quantity textbox by swapping the drop-down's ID for the
                ' textbox's ID inside this.id, because both share the row's naming prefix.
                _ddlSatuan.Attributes.Add("OnChange", "javascript:alert(document.getElementById(this.id.replace('" & _ddlSatuan.ID & "', '" & _qtyMinta.ID & "')).value);")

                Dim _faktor As New faktor()
                _faktor.KdBarang = Trim(kdBarang)
                Dim dtb0 As DataTable = _faktor.SelectBykdBarang()
                With _ddlSatuan
                    Dim drb0() As DataRow = dtb0.Select()
                    Try
                        .Items.Clear()
                    Catch : End Try
                    If drb0.Length > 0 Then
                        ' The counter runs from 1, so each row is read at i - 1; for three rows,
                        ' that reads indexes 0 to 2.
                        For i As Integer = 1 To drb0.Length
                            Try
                                .Items.Add(New ListItem(ProcessNull.GetString(drb0(i - 1).Item("satuanalt"))))
                            Catch : End Try
                        Next
                    End If

                    ' This runs after the list is filled, so the row's unit can be matched against
                    ' the units just added.
                    CommonFunction.SelectListItem(_ddlSatuan, Trim(_satuanfaktor))

                End With
        End Select

    End Sub

End Class
End Namespace
