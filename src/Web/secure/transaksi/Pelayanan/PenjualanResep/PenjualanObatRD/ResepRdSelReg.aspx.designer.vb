Option Strict On
Option Explicit On


Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.PenjualanObatRD
Partial Public Class ResepRdSelReg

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
    '''lblTotPasien control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblTotPasien As Global.System.Web.UI.WebControls.Label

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
    '''chkAllPasien control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkAllPasien As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''gridInformasiPasien control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents gridInformasiPasien As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''calTanggal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents calTanggal As Global.DRAVANIX.Web.calendarModule2
End Class
End Namespace
