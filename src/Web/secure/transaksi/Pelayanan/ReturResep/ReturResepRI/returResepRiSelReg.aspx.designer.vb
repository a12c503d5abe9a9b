Namespace Web.secure.transaksi.Pelayanan.ReturResep.ReturResepRI
Partial Public Class returResepRiSelReg

    '''<summary>
    '''gridPasienRI control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents gridPasienRI As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''ddlRuang control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlRuang As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''chkSemua control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkSemua As Global.System.Web.UI.WebControls.CheckBox
End Class
End Namespace
