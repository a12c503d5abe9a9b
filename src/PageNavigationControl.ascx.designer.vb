Option Strict On
Option Explicit On


Partial Public Class PageNavigationControl
End Class
