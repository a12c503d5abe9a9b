Namespace Web.secure.master.InventoryItem.MasterItem
Partial Public Class konvsat2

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
    '''lbtnKodeSatuan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnKodeSatuan As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''AddNewRow_txtKodeSatuan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AddNewRow_txtKodeSatuan As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rfv_AddNewRow_txtKodeSatuan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfv_AddNewRow_txtKodeSatuan As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''cv_AddNewRow_txtFaktor control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cv_AddNewRow_txtFaktor As Global.System.Web.UI.WebControls.CompareValidator

    '''<summary>
    '''AddNewRow_txtNamaSatuan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AddNewRow_txtNamaSatuan As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''AddNewRow_txtFaktor control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AddNewRow_txtFaktor As Global.System.Web.UI.WebControls.TextBox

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
    '''panelKonvSatAddNewRow control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents panelKonvSatAddNewRow As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''gridKonvSat control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents gridKonvSat As Global.System.Web.UI.WebControls.DataGrid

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
