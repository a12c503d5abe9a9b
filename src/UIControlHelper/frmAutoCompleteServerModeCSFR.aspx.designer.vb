Option Strict On
Option Explicit On


Imports DRAVANIX
Namespace Global.UIControlHelper
Partial Public Class frmAutoCompleteServerModeCSFR

    '''<summary>
    '''txtSearchView control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtSearchView As Global.System.Web.UI.WebControls.TextBox
End Class
End Namespace
