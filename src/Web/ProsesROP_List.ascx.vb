' Shows reorder rows kept in session as a DataView in a paged, sortable grid, and fills each row's
' unit dropdown with the item's alternative units. Paging and sorting both rebind through
' BindDataGrid from Session("DictatedDVDinamis"), so that view must be in session before either
' event fires. Sort column and direction persist in Session("SortExp") and Session("SortDir").
Option Strict Off
Option Explicit On
Imports System.Data.SqlClient

Imports System.Data
Imports System.Web.UI.WebControls
Imports DRAVANIX.Common
Imports DRAVANIX.Medinfras.Webform.UI
Imports DRAVANIX.Medinfras.Web.Common
Imports DRAVANIX.Medinfras.Component.Query
Imports DRAVANIX.Medinfras.Component.SupplyManagement
Imports DRAVANIX.Medinfras.Webform.Common
Imports DRAVANIX.Medinfras.Service.SupplyManagement
Imports DRAVANIX.Medinfras.Facade.SupplyManagement
Imports DRAVANIX.Medinfras.DataAccess.Service
Imports DRAVANIX.Medinfras.Webform.Service
Imports DRAVANIX.Medinfras.Facade.MasterData


Namespace Web
Public Class ProsesROP_List
    Inherits System.Web.UI.UserControl
    Private Sub gridReorderPO_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridReorderPO.ItemCreated

        Select Case e.Item.ItemType
            Case ListItemType.Item, ListItemType.AlternatingItem

                Dim oRowView As DataRowView
                oRowView = CType(e.Item.DataItem, DataRowView)
                ' DataItem is only set while the grid is being data-bound, so items rebuilt from
                ' view state on postback leave here without refilling their dropdown.
                If oRowView Is Nothing Then Exit Sub
                Dim kdbarang As String = CType(oRowView.Row("kdbarang"), String).Trim
                Dim satuanBeli As String = CType(oRowView.Row("satuankc"), String).Trim
                Dim txtQtyPesan As TextBox = CType(e.Item.FindControl("txtQtyPesan"), TextBox)
                Dim _ddlSatuan As DropDownList = CType(e.Item.FindControl("_ddlSatuan"), DropDownList)
                ' Both controls sit in the same row, so swapping the dropdown's ID for the
                ' textbox's ID in the client id finds that row's quantity box.
                _ddlSatuan.Attributes.Add("OnChange", "javascript:alert(document.getElementById(this.id.replace('" & _ddlSatuan.ID & "', '" & txtQtyPesan.ID & "')).value);")

                Dim oFaktor As New DRAVANIX.BussinessRules.faktor
                oFaktor.KdBarang = CType(Trim(kdbarang), SqlTypes.SqlString)
                Dim dtBarang As DataTable = oFaktor.SelectBykdBarang

                With _ddlSatuan
                    ' Select with no filter returns every unit row for the item.
                    Dim drr As DataRow() = dtBarang.Select
                    Try
                        .Items.Clear()
                    Catch
                    End Try
                    If drr.Length > 0 Then
                        ' The loop runs 1-based, so each row is read at i - 1.
                        For i As Integer = 1 To drr.Length
                            Try
                                .Items.Add(New ListItem(ProcessNull.GetString(drr(i - 1)("satuanalt"))))
                            Catch
                            End Try
                        Next
                    End If
                End With

                ' The dropdown is preselected with the row's purchase unit from column satuankc.
                Call CommonFunction.SelectListItem(_ddlSatuan, Trim(satuanBeli))

        End Select
    End Sub

    Private Sub gridReorderPO_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles gridReorderPO.PageIndexChanged
        gridReorderPO.CurrentPageIndex = e.NewPageIndex
        BindDataGrid("")
    End Sub

    Private Sub gridReorderPO_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridReorderPO.SortCommand
        Dim sortExp As String = CStr(Session("SortExp"))
        Dim sortDir As String = CStr(Session("SortDir"))

        ' Before any sort the session values are empty, so the first click always gives "asc". A
        ' second click on the same column gives "desc", and a different column resets to "asc".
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

        BindDataGrid(sortExp & " " & sortDir)
    End Sub

    Private Sub BindDataGrid(ByVal sortExpression As String)
        Dim dv As DataView = CType(Session("DictatedDVDinamis"), DataView)

        ' Paging passes an empty string, so the view keeps the sort stored by the last sort click.
        If sortExpression.Length > 0 Then
            dv.Sort = sortExpression
            Session("DictatedDVDinamis") = dv
        End If
        gridReorderPO.DataSource = dv
        gridReorderPO.DataBind()
    End Sub
End Class
End Namespace
