Option Strict On
Option Explicit On


Namespace Web.secure.transaksi.Farmasi.Pembelian.PurchaseRequest
	Partial Public Class ApprovalPR

		'''<summary>
		'''lblTgl control.
		'''</summary>
		'''<remarks>
		'''Auto-generated field.
		'''To modify move field declaration from designer file to code-behind file.
		'''</remarks>
		Protected WithEvents lblTgl As Global.System.Web.UI.WebControls.Label

		'''<summary>
		'''ddlGudang control.
		'''</summary>
		'''<remarks>
		'''Auto-generated field.
		'''To modify move field declaration from designer file to code-behind file.
		'''</remarks>
		Protected WithEvents ddlGudang As Global.System.Web.UI.WebControls.DropDownList

		'''<summary>
		'''gridPermintaanPembelian control.
		'''</summary>
		'''<remarks>
		'''Auto-generated field.
		'''To modify move field declaration from designer file to code-behind file.
		'''</remarks>
		Protected WithEvents gridPermintaanPembelian As Global.System.Web.UI.WebControls.DataGrid

		'''<summary>
		'''ValidationSummary control.
		'''</summary>
		'''<remarks>
		'''Auto-generated field.
		'''To modify move field declaration from designer file to code-behind file.
		'''</remarks>
		Protected WithEvents ValidationSummary As Global.System.Web.UI.WebControls.ValidationSummary

		'''<summary>
		'''CSSToolbar control.
		'''</summary>
		'''<remarks>
		'''Auto-generated field.
		'''To modify move field declaration from designer file to code-behind file.
		'''</remarks>
		Protected WithEvents CSSToolbar As Global.DRAVANIX.CSSToolbar

		'''<summary>
		'''pnlGrid control.
		'''</summary>
		'''<remarks>
		'''Auto-generated field.
		'''To modify move field declaration from designer file to code-behind file.
		'''</remarks>
		Protected WithEvents pnlGrid As Global.System.Web.UI.WebControls.Panel

		'''<summary>
		'''pnlMessage control.
		'''</summary>
		'''<remarks>
		'''Auto-generated field.
		'''To modify move field declaration from designer file to code-behind file.
		'''</remarks>
		Protected WithEvents pnlMessage As Global.System.Web.UI.WebControls.Panel

		'''<summary>
		'''lblMessage control.
		'''</summary>
		'''<remarks>
		'''Auto-generated field.
		'''To modify move field declaration from designer file to code-behind file.
		'''</remarks>
		Protected WithEvents lblMessage As Global.System.Web.UI.WebControls.Label

		'''<summary>
		'''btnDone control.
		'''</summary>
		'''<remarks>
		'''Auto-generated field.
		'''To modify move field declaration from designer file to code-behind file.
		'''</remarks>
		Protected WithEvents btnDone As Global.System.Web.UI.WebControls.Button

		'''<summary>
		'''btnApprovalPR control.
		'''</summary>
		'''<remarks>
		'''Auto-generated field.
		'''To modify move field declaration from designer file to code-behind file.
		'''</remarks>
		Protected WithEvents btnApprovalPR As Global.System.Web.UI.WebControls.Button
	End Class
End Namespace
