Option Strict On
Option Explicit On


Imports DRAVANIX
Namespace Global.UIControlHelper
Partial Public Class leftNavBar

End Class
End Namespace
