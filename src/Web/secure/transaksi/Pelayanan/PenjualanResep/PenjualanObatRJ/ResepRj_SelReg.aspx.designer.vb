Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.PenjualanObatRJ
Partial Public Class ResepRj_SelReg

    '''<summary>
    '''txtKodePoli control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtKodePoli As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtTotPasien control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtTotPasien As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNoReg control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNoReg As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Desc_txtKodePoli control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Desc_txtKodePoli As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblTotPasien control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblTotPasien As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lbtnPoli control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnPoli As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''lbtnRefresh control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnRefresh As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''BtnNoReg control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents BtnNoReg As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''grdRegHeader control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents grdRegHeader As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''calTanggal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents calTanggal As Global.DRAVANIX.Web.calendarModule2

    '''<summary>
    '''chkAllPasien control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkAllPasien As Global.System.Web.UI.WebControls.CheckBox
End Class
End Namespace
