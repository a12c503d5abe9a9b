Option Strict On
Option Explicit On

Namespace Web
Partial Public Class InformasiHargaRI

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
