Option Strict On
Option Explicit On


Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.PenjualanObatRI
Partial Public Class ResepRiSelReg

    '''<summary>
    '''pnl_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnl_1 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''pnl_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnl_2 As Global.System.Web.UI.WebControls.Panel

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

    '''<summary>
    '''lbtnRefresh control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnRefresh As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''lbtnRefresh2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnRefresh2 As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''calTanggal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents calTanggal As calendarModule2

    '''<summary>
    '''txtNoReg control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNoReg As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''BtnNoReg control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents BtnNoReg As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''pnlPasienRI2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlPasienRI2 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''gridPasienRI2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents gridPasienRI2 As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''lblTotalNoBukti control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblTotalNoBukti As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtTotalNoBukti control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtTotalNoBukti As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNoBukti control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNoBukti As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''btnNoBukti control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnNoBukti As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''pnlPasienRI3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlPasienRI3 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''List control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents List As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''pnlGrid control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlGrid As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''gridPasienRI3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents gridPasienRI3 As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''txtNoreg2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNoreg2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''btnGo2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnGo2 As Global.System.Web.UI.WebControls.Button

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
