Option Strict On
Option Explicit On

Namespace Web.secure.master.InventoryItem.Embalace

    Partial Public Class kemasan

        '''<summary>
        '''CSSToolbar control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents CSSToolbar As Global.DRAVANIX.CSSToolbar

        '''<summary>
        '''lbtnKodeKemasan control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents lbtnKodeKemasan As Global.System.Web.UI.WebControls.LinkButton

        '''<summary>
        '''txtKodeKemasan control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents txtKodeKemasan As Global.System.Web.UI.WebControls.TextBox

        '''<summary>
        '''rfvKodeKemasan control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents rfvKodeKemasan As Global.System.Web.UI.WebControls.RequiredFieldValidator

        '''<summary>
        '''txtNamaKemasan control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents txtNamaKemasan As Global.System.Web.UI.WebControls.TextBox

        '''<summary>
        '''rfvNama control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents rfvNama As Global.System.Web.UI.WebControls.RequiredFieldValidator

        '''<summary>
        '''txtInisial control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents txtInisial As Global.System.Web.UI.WebControls.TextBox

        '''<summary>
        '''lbtnKodebarang control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents lbtnKodebarang As Global.System.Web.UI.WebControls.LinkButton

        '''<summary>
        '''txtKodeBarang control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents txtKodeBarang As Global.System.Web.UI.WebControls.TextBox

        '''<summary>
        '''rfvKodeBarang control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents rfvKodeBarang As Global.System.Web.UI.WebControls.RequiredFieldValidator

        '''<summary>
        '''lblNamaBarang control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents lblNamaBarang As Global.System.Web.UI.WebControls.Label

        '''<summary>
        '''ddlJenisHarga control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents ddlJenisHarga As Global.System.Web.UI.WebControls.DropDownList

        '''<summary>
        '''txtHargaSatuan control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents txtHargaSatuan As Global.System.Web.UI.WebControls.TextBox

        '''<summary>
        '''txtJmlMinimum control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents txtJmlMinimum As Global.System.Web.UI.WebControls.TextBox

        '''<summary>
        '''txtJmlMaximum control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents txtJmlMaximum As Global.System.Web.UI.WebControls.TextBox

        '''<summary>
        '''txtHarga control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents txtHarga As Global.System.Web.UI.WebControls.TextBox

        '''<summary>
        '''btnAddNewRow control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents btnAddNewRow As Global.System.Web.UI.WebControls.Button

        '''<summary>
        '''btnDone control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents btnDone As Global.System.Web.UI.WebControls.Button

        '''<summary>
        '''pnlAddNewRow control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents pnlAddNewRow As Global.System.Web.UI.WebControls.Panel

        '''<summary>
        '''gridKemasan control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents gridKemasan As Global.System.Web.UI.WebControls.DataGrid

        '''<summary>
        '''ValidationSummary control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents ValidationSummary As Global.System.Web.UI.WebControls.ValidationSummary

        '''<summary>
        '''pnlHeader control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents pnlHeader As Global.System.Web.UI.WebControls.Panel

        '''<summary>
        '''pnlHargaSatuan control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents pnlHargaSatuan As Global.System.Web.UI.WebControls.Panel
    End Class
End Namespace
