Imports System.Web.UI.WebControls
Imports DRAVANIX.Common

Namespace Web.secure.utilities
	Partial Class SettingVariable
		Inherits PageBase
		Private MODULE_ID As String = "B128"
		Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
			' Only users with write access to this module may open the page or post it back; anyone
			' else gets an exception and no grid.
			If Not AllowEdit(MODULE_ID) Then
				Throw New Exception("ACCESS DENIED<br/>You might not have permission to view this directory or page.<br/>If you believe you should be able to view this directory or page, please contact your System Administrator.")
			End If

			' Validation runs on every request, including the first load. When it fails, nothing
			' below runs, so the grid binding is skipped.
			Me.Page.Validate()
			If Not Me.Page.IsValid Then
				Return
			End If

			If Not IsPostBack Then
				If ReadQueryString() Then
					Call updateViewGrid()
				Else
					Call prepareScreen()
				End If

				DataBind()
			End If
		End Sub
		Private Function ReadQueryString() As Boolean
			Return True
		End Function

		Private Sub prepareScreen()

		End Sub

		Private Sub updateViewGrid()
			Dim objSetVar As New SetVar
			SetVar.app = HisConfiguration.AppId
			Dim dtbSetVar As DataTable = objSetVar.SelectAll_byAPP()
			gridSetVar.DataSource = dtbSetVar.DefaultView
			gridSetVar.DataBind()
		End Sub

		Public Sub gridSetVar_OnItemDataBound(ByVal sender As Object, ByVal e As DataGridItemEventArgs)
			If e.Item.ItemType = ListItemType.EditItem Then
				CommonFunction.SetUpdateCommandCausesValidation(gridSetVar, e.Item, False)
			End If
		End Sub

		Public Sub gridSetVar_OnUpdateCommand(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)
			' Both controls are looked up by id. If the edit template lacks either id, the lookup
			' gives Nothing and the Trim call throws.
			Dim txtKode As Label = CType(e.Item.FindControl("_lblKode"), Label)
			Dim txtNilai As TextBox = CType(e.Item.FindControl("__txtNilai"), TextBox)

			Dim objSetVar As New SetVar
			SetVar.app = HisConfiguration.AppId
			SetVar.kode = (txtKode.Text.Trim())
			SetVar.nilai = txtNilai.Text.Trim()
			SetVar.Update()

			' Edit mode is cleared before rebinding, so every row comes back in its read-only
			' template.
			Me.gridSetVar.EditItemIndex = -1
			updateViewGrid()
		End Sub

		Public Sub gridSetVar_OnCancelCommand(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)
			Me.gridSetVar.EditItemIndex = -1

			'check apakah ini row baru, jika tidak masih bisa "reject", maka rowstate = unchanged
			Dim objSetVar As New SetVar
			Dim dtbData As DataTable = SetVar.SelectAll()
			' This takes the last row of the table. On an empty table the index is -1, and the
			' call throws.
			Dim dr As DataRow = dtbData.Rows(dtbData.Rows.Count - 1)
			If dr.RowState = DataRowState.Added Then
				dr.RejectChanges()
				' When the rejected row was the only item on its page, the grid steps back one
				' page.
				If Me.gridSetVar.Items.Count = 1 Then
					Me.gridSetVar.CurrentPageIndex = Me.gridSetVar.CurrentPageIndex - 1
				End If
			End If

			updateViewGrid()
		End Sub

		Public Sub gridSetVar_OnEditCommand(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)
			' The edit index is set before rebinding, so the chosen row renders with its edit
			' template.
			Me.gridSetVar.EditItemIndex = e.Item.ItemIndex
			updateViewGrid()
		End Sub

	End Class

End Namespace
