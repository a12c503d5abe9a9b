Option Strict On
Option Explicit On

Namespace Web.secure.utilities
	Partial Public Class SettingVariable

		'''<summary>
		'''gridSetVar control.
		'''</summary>
		'''<remarks>
		'''Auto-generated field.
		'''To modify move field declaration from designer file to code-behind file.
		'''</remarks>
		Protected WithEvents gridSetVar As Global.System.Web.UI.WebControls.DataGrid

	End Class
End Namespace
