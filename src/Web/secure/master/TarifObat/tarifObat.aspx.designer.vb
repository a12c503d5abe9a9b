Option Strict On
Option Explicit On


Namespace Web.secure.master.TarifObat
Partial Public Class tarifObat

    '''<summary>
    '''lblKodeLayan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblKodeLayan As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblNamaPelayanan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNamaPelayanan As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lbtnKodeBarang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnKodeBarang As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''ROP_AddNewRow_txtKodeBarang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ROP_AddNewRow_txtKodeBarang As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rfvROP_AddNewRow_txtKodeBarang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfvROP_AddNewRow_txtKodeBarang As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''ROP_AddNewRow_txtNamaBarang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ROP_AddNewRow_txtNamaBarang As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rfvLokasi_AddNewRow_txtNamaBarang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfvLokasi_AddNewRow_txtNamaBarang As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''ROP_AddNewRow_txtQty control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ROP_AddNewRow_txtQty As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cvStockMin control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cvStockMin As Global.System.Web.UI.WebControls.CompareValidator

    '''<summary>
    '''cvStockMin1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cvStockMin1 As Global.System.Web.UI.WebControls.CompareValidator

    '''<summary>
    '''cvStockRange control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cvStockRange As Global.System.Web.UI.WebControls.CompareValidator

    '''<summary>
    '''cvStockMax control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cvStockMax As Global.System.Web.UI.WebControls.CompareValidator

    '''<summary>
    '''cvStockMax1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cvStockMax1 As Global.System.Web.UI.WebControls.CompareValidator

    '''<summary>
    '''ROP_btnAddNewRow control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ROP_btnAddNewRow As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''ROP_btnDone control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ROP_btnDone As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''panelROPAddNewRow control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents panelROPAddNewRow As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''gridTarifObat control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents gridTarifObat As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''gridCheckTarifObat control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents gridCheckTarifObat As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''btnSave control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnSave As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnCancel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnCancel As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''ValidationSummary control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ValidationSummary As Global.System.Web.UI.WebControls.ValidationSummary

    '''<summary>
    '''pnlCheckList control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlCheckList As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''pnlHeader control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlHeader As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''cvStock control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cvStock As Global.System.Web.UI.WebControls.CompareValidator

    '''<summary>
    '''cvStock1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cvStock1 As Global.System.Web.UI.WebControls.CompareValidator

    '''<summary>
    '''cvStock2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cvStock2 As Global.System.Web.UI.WebControls.CompareValidator

    '''<summary>
    '''listSearch control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents listSearch As Global.System.Web.UI.WebControls.DataList

    '''<summary>
    '''AddNewRow_ddlSatuan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AddNewRow_ddlSatuan As Global.System.Web.UI.WebControls.DropDownList
End Class
End Namespace
