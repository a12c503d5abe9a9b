Option Strict Off

Imports DRAVANIX

Namespace Global.UIControlHelper
''' <summary>
''' Left navigation bar control. Its designer file declares no controls and it has no code of its own;
''' this file gives the control its base class.
''' </summary>
Partial Class leftNavBar
    Inherits System.Web.UI.UserControl

End Class
End Namespace
