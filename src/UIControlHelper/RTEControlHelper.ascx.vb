Option Strict Off

Imports DRAVANIX

Namespace Global.UIControlHelper
''' <summary>
''' Rich-text helper control: the editors and the read-only text of its designer file. It has no code
''' of its own; this file gives the control its base class.
''' </summary>
Partial Class RTEControlHelper
    Inherits System.Web.UI.UserControl

End Class
End Namespace
