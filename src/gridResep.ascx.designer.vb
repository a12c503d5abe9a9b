Option Strict On
Option Explicit On
Partial Public Class gridResep_Incl
End Class
