Option Strict On
Option Explicit On

Partial Public Class InformasiPasienRD_incl

End Class
