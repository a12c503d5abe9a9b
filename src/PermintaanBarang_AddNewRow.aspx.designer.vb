Partial Public Class PermintaanBarang_AddNewRow

    '''<summary>
    '''txtCounter control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtCounter As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lBtnKodeItem control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lBtnKodeItem As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''txtKodeItem control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtKodeItem As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblKodeLine control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblKodeLine As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtNamaItem control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNamaItem As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtKuantitas control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtKuantitas As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cvKuantitas control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cvKuantitas As Global.System.Web.UI.WebControls.CompareValidator

    '''<summary>
    '''cvKuantitas1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cvKuantitas1 As Global.System.Web.UI.WebControls.CompareValidator

    '''<summary>
    '''rfvtxtKuantitas control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfvtxtKuantitas As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''ddlSatuan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlSatuan As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''txtFaktor control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtFaktor As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''panelPermintaanAddNewRow control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents panelPermintaanAddNewRow As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''rfvKodeItem control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfvKodeItem As Global.System.Web.UI.WebControls.RequiredFieldValidator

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
End Class
