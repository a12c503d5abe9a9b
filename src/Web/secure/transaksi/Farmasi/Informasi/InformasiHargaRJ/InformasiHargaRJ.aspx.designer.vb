Option Strict On
Option Explicit On


Namespace Web.secure.transaksi.Farmasi.Informasi.InformasiHargaRJ
Partial Public Class InformasiHargaRJ
    
    '''<summary>
    '''lbtnKodeItem control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnKodeItem As Global.System.Web.UI.WebControls.LinkButton
    
    '''<summary>
    '''txtKodeItem control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtKodeItem As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''txtNamaItem control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNamaItem As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''txtSatuan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtSatuan As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''txtHna control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtHna As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''txtRJ control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtRJ As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''ddlKelas control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlKelas As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''listSearch control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents listSearch As Global.System.Web.UI.WebControls.DataList
    
    '''<summary>
    '''gridInformasiHarga control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents gridInformasiHarga As Global.System.Web.UI.WebControls.DataGrid
    
    '''<summary>
    '''btnCountHpr control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnCountHpr As Global.System.Web.UI.WebControls.Button
End Class
End Namespace
