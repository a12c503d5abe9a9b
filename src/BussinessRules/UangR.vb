' Holds one record keyed by KdKemasan and KdInstansi, with a money value UangR, and moves it to
' and from the database through the spfm_UangRHD stored procedures. Callers set the key
' properties, and UangR for writes, then call Insert, Update or Delete. SelectOne instead loads
' the fields from the database. Each call opens the connection inherited from BRInteractionBase,
' runs one procedure and closes the connection again. Errors never reach the caller: they go to
' ExceptionManager.Publish, and the method returns False or Nothing.
#Region " Imports "

Imports System
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Web
Imports DRAVANIX.Common
Imports DRAVANIX.Common.ErrorHandler


#End Region

Namespace BussinessRules
	Public Class UangR
		Inherits BRInteractionBase

#Region " Class Member Declarations "
        ''' <summary>
        ''' Until assigned or loaded, these fields hold the default SqlTypes value, which is SQL
        ''' null. The setters only stop callers from assigning null, so a key that was never set
        ''' still goes to the procedures as null.
        ''' </summary>
        Private _kdkemasan, _kdinstansi As SqlTypes.SqlString
        Private _UangR As SqlTypes.SqlMoney
#End Region

		Public Sub New()
		End Sub
		''' <summary>
		''' Passes the string to the inherited ConnectionString property; the parameterless overload
		''' leaves it unset.
		''' </summary>
		Public Sub New(ByVal strConnectionString As String)
			ConnectionString = strConnectionString
		End Sub

#Region " Class Property Declarations "

        Public Property KdKemasan() As SqlTypes.SqlString
            Get
                Return _kdkemasan
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                ' Null is rejected with ArgumentOutOfRangeException instead of being stored, so
                ' once assigned the value is always a real one. KdInstansi and UangR are guarded
                ' the same way.
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdKemasan", "KdKemasan can't be NULL")
                Else
                    _kdkemasan = Value
                End If
            End Set
        End Property

        Public Property KdInstansi() As SqlTypes.SqlString
            Get
                Return _kdinstansi
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdInstansi", "KdInstansi can't be NULL")
                Else
                    _kdinstansi = Value
                End If
            End Set
        End Property

        Public Property UangR() As SqlTypes.SqlMoney
            Get
                Return _UangR
            End Get
            Set(ByVal Value As SqlTypes.SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Uang R", "Uang R can't be NULL")
                Else
                    _UangR = Value
                End If
            End Set
        End Property

#End Region

#Region " Interaction Methods and Overrides "


        ''' <summary>
        ''' Sends KdKemasan, KdInstansi and UangR to spfm_UangRHD_Insert. Returns True once the
        ''' procedure has run, and False when any step throws, because the exception is published
        ''' and the function then ends without reaching a Return.
        ''' </summary>
        Public Overrides Function Insert() As Boolean
            Dim oSQLCommand As New SqlClient.SqlCommand
            With oSQLCommand
                .CommandText = "spfm_UangRHD_Insert"
                .CommandType = CommandType.StoredProcedure
                .Connection = _mainConnection
            End With

            Try
                ' Uses the ten-argument SqlParameter constructor: fixed-length Char of 5 and 10
                ' for the two codes and Money for the amount. All are input-only and carry the
                ' SqlTypes field values directly.
                oSQLCommand.Parameters.Add(New SqlClient.SqlParameter("@skdkemas", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdkemasan))
                oSQLCommand.Parameters.Add(New SqlClient.SqlParameter("@skdinstansi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdinstansi))
                oSQLCommand.Parameters.Add(New SqlClient.SqlParameter("@suangr", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _UangR))

                ' Open happens only after the parameters are built. Close in Finally runs either
                ' way, and on a SqlConnection that is already closed it does nothing.
                _mainConnection.Open()
                oSQLCommand.ExecuteNonQuery()
                Return True

            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                oSQLCommand.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Sends the same three values as Insert to spfm_UangRHD_Update, with the same True/False
        ''' result rule.
        ''' </summary>
        Public Overrides Function Update() As Boolean
            Dim oSQLCommand As New SqlClient.SqlCommand

            With oSQLCommand
                .CommandText = "spfm_UangRHD_Update"
                .CommandType = CommandType.StoredProcedure
                .Connection = _mainConnection
            End With

            Try
                oSQLCommand.Parameters.Add(New SqlClient.SqlParameter("@skdkemas", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdkemasan))
                oSQLCommand.Parameters.Add(New SqlClient.SqlParameter("@skdinstansi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdinstansi))
                oSQLCommand.Parameters.Add(New SqlClient.SqlParameter("@suangr", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _UangR))

                _mainConnection.Open()
                oSQLCommand.ExecuteNonQuery()
                Return True

            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                oSQLCommand.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Passes only the two codes, so UangR need not be set before Delete; the result follows
        ''' Insert's True/False rule.
        ''' </summary>
        Public Overrides Function Delete() As Boolean
            Dim oSQLCommand As New SqlClient.SqlCommand

            With oSQLCommand
                .CommandText = "spfm_UangRHD_Delete"
                .CommandType = CommandType.StoredProcedure
                .Connection = _mainConnection
            End With
            Try

                oSQLCommand.Parameters.Add(New SqlClient.SqlParameter("@skdkemas", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdkemasan))

                oSQLCommand.Parameters.Add(New SqlClient.SqlParameter("@skdinstansi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdinstansi))
                _mainConnection.Open()
                oSQLCommand.ExecuteNonQuery()
                Return True

            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                oSQLCommand.Dispose()
            End Try
        End Function


        ''' <summary>
        ''' Fills a new table named fm_UangRHD with every row the procedure returns, leaving the
        ''' fields untouched. Returns Nothing when an error is published.
        ''' </summary>
        Public Overrides Function SelectAll() As DataTable
            Dim oSQLCommand As New SqlClient.SqlCommand

            With oSQLCommand
                .CommandText = "spfm_UangRHD_SelectAll"
                .CommandType = CommandType.StoredProcedure
            End With

            Dim oDataTable As New DataTable("fm_UangRHD")
            Dim oSQLDataAdapter As New SqlClient.SqlDataAdapter(oSQLCommand)

            ' The adapter keeps a reference to this command, so assigning the connection after the
            ' adapter is built still applies to Fill. Fill leaves an already open connection open,
            ' which is why Finally closes it.
            oSQLCommand.Connection = _mainConnection
            Try
                _mainConnection.Open()
                oSQLDataAdapter.Fill(oDataTable)
                Return oDataTable

            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                oSQLCommand.Dispose()
                oSQLDataAdapter.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Loads the row of the current KdKemasan and KdInstansi into the fields. Returns the
        ''' table, empty when no row matches, or Nothing when an error was published.
        ''' </summary>
        Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
            ' ExecuteTable comes from the base class; the two codes go as the same fixed-length
            ' Char parameters used by Insert.
            Dim table As DataTable = ExecuteTable("spfm_UangRHD_SelectOne", _
                New SqlClient.SqlParameter("@skdkemas", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdkemasan), _
                New SqlClient.SqlParameter("@skdinstansi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdinstansi))
            ' Only the first row is used. When none comes back, every field keeps its previous
            ' value.
            If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                With table.Rows(0)
                    ' A DBNull column is skipped, so a null in the row never replaces a field.
                    ' CStr and CDec convert implicitly to SqlString and SqlMoney.
                    If Not IsDBNull(.Item("kdkemas")) Then _kdkemasan = CStr(.Item("kdkemas"))
                    If Not IsDBNull(.Item("kdinstansi")) Then _kdinstansi = CStr(.Item("kdinstansi"))
                    If Not IsDBNull(.Item("uangr")) Then _UangR = CDec(.Item("uangr"))
                End With
            End If
            Return table
        End Function


#End Region

	End Class
End Namespace
