Option Strict On
Option Explicit On


Namespace Web
Partial Public Class Main
End Class
End Namespace
