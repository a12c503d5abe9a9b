' Checks whether a receipt number and item code pair returns no rows from the invoice-validation
' query on penerimaanDT.
#Region "References"

Imports System
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.Common
Imports DRAVANIX.Common.DbConnection
Imports DRAVANIX.Common.BusinessRuleLayer
Imports DRAVANIX.Medinfras.Common
Imports DRAVANIX.Medinfras.Common.Security

#End Region

Namespace BussinessRules
    Partial Public Class History
        Inherits BRInteractionBase

        ''' <summary>
        ''' Trims both arguments before querying, so padded values are accepted; a Nothing argument
        ''' throws on Trim before any query runs.
        ''' </summary>
        Private Function IsFaktorSame_TR_F(ByVal notransaksi As String, ByVal kdbarang As String) As Boolean

            Dim penerimaanDT As New penerimaanDT
            With penerimaanDT
                .Noterima = notransaksi.Trim
                .Kdbarang = kdbarang.Trim
                ' True only when the query returns zero rows; one or more rows give False.
                Return (.SelectForValidasiFaktor.Rows.Count = 0)

            End With
        End Function

    End Class
End Namespace
