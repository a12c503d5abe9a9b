Imports System.Data.SqlClient
Imports System.Data.SqlTypes

Namespace Medinfras.Common
    ''' <summary>
    ''' Numbers transactions: each series code (701 sales, 702 emergency prescription ...) keeps a
    ''' counter per day in table TransactionNo.
    ''' </summary>
    Public NotInheritable Class Helper
        Private Sub New()
        End Sub

        ''' <summary>
        ''' The next number of series <paramref name="transactionCode"/> on the day of
        ''' <paramref name="transactionDate"/>: the code, the date as yyMMdd and a four-digit counter,
        ''' e.g. 7022612140001. The counter is stored on <paramref name="connection"/>, which is left
        ''' as it was found (open or closed).
        ''' </summary>
        Public Shared Function GenerateTransactionNo(ByVal connection As SqlConnection, ByVal transactionCode As String, ByVal transactionDate As SqlDateTime) As String
            Dim day As String = transactionDate.Value.ToString("yyMMdd")
            Dim wasClosed As Boolean = connection.State <> ConnectionState.Open
            If wasClosed Then connection.Open()
            Try
                Dim command As New SqlCommand("sprs_TransactionNo_SelectOne", connection)
                command.CommandType = CommandType.StoredProcedure
                command.Parameters.AddWithValue("@TransactionCode", transactionCode)
                command.Parameters.AddWithValue("@TransactionDate", day)
                Dim table As New DataTable("TransactionNo")
                Using adapter As New SqlDataAdapter(command)
                    adapter.Fill(table)
                End Using
                Dim number As Integer = 1
                If table.Rows.Count > 0 Then number = CInt(table.Rows(0)("LastNumber")) + 1
                command.CommandText = If(number = 1, "sprs_TransactionNo_Insert", "sprs_TransactionNo_Update")
                command.Parameters.AddWithValue("@LastNumber", number)
                command.ExecuteNonQuery()
                Return transactionCode & day & number.ToString("0000")
            Finally
                If wasClosed Then connection.Close()
            End Try
        End Function
    End Class
End Namespace
