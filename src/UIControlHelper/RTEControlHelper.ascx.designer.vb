Option Strict On
Option Explicit On


Imports DRAVANIX
Namespace Global.UIControlHelper
Partial Public Class RTEControlHelper

    '''<summary>
    '''txtHtmlContent control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtHtmlContent As Global.Telerik.Web.UI.RadEditor

    '''<summary>
    '''RadEditor1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents RadEditor1 As Global.Telerik.Web.UI.RadEditor

    '''<summary>
    '''txtHtmlContentReadOnly control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtHtmlContentReadOnly As Global.System.Web.UI.WebControls.Literal

End Class
End Namespace
