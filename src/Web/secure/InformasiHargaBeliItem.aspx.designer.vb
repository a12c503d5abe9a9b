Option Strict On
Option Explicit On

Namespace Web.secure
Partial Public Class InformasiHargaBeliItem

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
    '''gridInformasiHarga control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents gridInformasiHarga As Global.System.Web.UI.WebControls.DataGrid
End Class
End Namespace
