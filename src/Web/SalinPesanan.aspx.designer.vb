Option Strict On
Option Explicit On


Namespace Web
Partial Public Class salinpesanan

    '''<summary>
    '''lblKodeSupplier control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblKodeSupplier As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblNamaSupplier control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNamaSupplier As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''gridSalinPesanan control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents gridSalinPesanan As Global.System.Web.UI.WebControls.DataGrid
End Class
End Namespace
