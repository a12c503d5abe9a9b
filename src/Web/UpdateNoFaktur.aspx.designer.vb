Option Strict On
Option Explicit On

Namespace Web
Partial Public Class UpdateNoFaktur

    '''<summary>
    '''txtNoBPB control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNoBPB As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtKdSupplier control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtKdSupplier As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNmSupplier control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNmSupplier As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNoFaktur control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNoFaktur As Global.System.Web.UI.WebControls.TextBox
End Class
End Namespace
