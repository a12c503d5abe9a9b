' Declares Rekalkulasi holding a private nested type, nSelectedKey, that bundles a Price with
' decimals, flags, strings and a date as public fields and has no methods.
Namespace BussinessRules

    Public Class Rekalkulasi
        ''' <summary>
        ''' Being Private, nSelectedKey is usable only inside Rekalkulasi; new instances start with
        ''' Nothing strings and price, zero decimals and False flags.
        ''' </summary>
        Private Class nSelectedKey
            Public price As Price
            Public nCounter As Decimal
            Public nQty As Decimal
            Public nVar As Boolean
            Public nCito As Boolean
            Public nPenyulit As Boolean
            Public nNoreg As String
            Public nTglTrans As Date
            Public nKdJmBayar As String
            Public nKdInstansi As String
            Public nJaminSelisih As Boolean
            Public fPlafonPerHari As Boolean
            ''' <summary>
            ''' This single declaration gives both nSisaPlafon and nPlafon the Decimal type.
            ''' </summary>
            Public nSisaPlafon, nPlafon As Decimal
            Public nTipeTr As String
            Public nOldTinstansi, nAmtCitobb, nAmtPenyulitbb As Decimal
            Public nKdCharge As String
            Public nUpdater As String
        End Class
    End Class

End Namespace
