Option Strict On
Option Explicit On


Partial Public Class konfirmasiPiutang_Incl
End Class
