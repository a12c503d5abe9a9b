Option Strict On
Option Explicit On


Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.PenjualanObatRI
Partial Public Class resepri
    Inherits PageBase

End Class
End Namespace
