Option Strict On
Option Explicit On


Namespace Web.secure.master.InventoryItem.Formula
Partial Public Class Formula

    '''<summary>
    '''lbtnKodeBarang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnKodeBarang As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''txtKodeBarang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtKodeBarang As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtKeterangan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtKeterangan As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNmItem control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNmItem As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtSatuanKecil control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtSatuanKecil As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtSatuanBesar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtSatuanBesar As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rfvKetr control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfvKetr As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''txtFCost control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtFCost As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''chkPersen control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkPersen As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''lblFldKdBarang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblFldKdBarang As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''txtFldKdBarang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtFldKdBarang As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rfvFldKdBarang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfvFldKdBarang As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''txtFldNmItem control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtFldNmItem As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtFldQtyPakai control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtFldQtyPakai As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtFldSatuanKecil control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtFldSatuanKecil As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rfvQtyPakai control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfvQtyPakai As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''FormulaDt_btnAddNewRow control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents FormulaDt_btnAddNewRow As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''FormulaDt_btnDone control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents FormulaDt_btnDone As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''gridFormulaDt control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents gridFormulaDt As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''panelFormulaAddNewRow control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents panelFormulaAddNewRow As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''panelHeader control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents panelHeader As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''CSSToolbar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CSSToolbar As Global.DRAVANIX.CSSToolbar

    '''<summary>
    '''rfvKode control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfvKode As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''rfvKeterangan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfvKeterangan As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''ValidationSummary control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ValidationSummary As Global.System.Web.UI.WebControls.ValidationSummary
End Class
End Namespace
