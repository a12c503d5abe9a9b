Namespace Web.secure.master.InventoryItem.MasterItem
Partial Public Class SubstitusiObat

    '''<summary>
    '''frmKonvSat control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frmKonvSat As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''lblKodeBarang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblKodeBarang As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblNamaBarang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNamaBarang As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lbtnKodeBrgGen control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnKodeBrgGen As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''AddNewRow_txtKodeBrgGen control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AddNewRow_txtKodeBrgGen As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rfv_AddNewRow_txtKodeBrgGen control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfv_AddNewRow_txtKodeBrgGen As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''rfv_AddNewRow_txtNamaBrgGen control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfv_AddNewRow_txtNamaBrgGen As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''AddNewRow_txtNamaBrgGen control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AddNewRow_txtNamaBrgGen As Global.System.Web.UI.WebControls.TextBox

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
    '''panelGenerikAddNewRow control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents panelGenerikAddNewRow As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''gridGenerik control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents gridGenerik As Global.System.Web.UI.WebControls.DataGrid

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
End Class
End Namespace
