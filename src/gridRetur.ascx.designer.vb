Option Strict On
Option Explicit On
Partial Public Class gridRetur_Incl
End Class
