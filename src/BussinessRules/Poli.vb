' Keeps one record's kdpoli and nmpoli in memory and reads records through stored procedures over
' the _mainConnection inherited from BRInteractionBase. SelectAll returns every row, while
' SelectOne sends the current kdpoli and copies the first matching row back into the fields, so
' kdpoli must be set before SelectOne is called. Failures are published through ExceptionManager
' instead of being thrown.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.Common

Namespace BussinessRules
    Public Class Poli : Inherits BRInteractionBase
#Region " Class Member Declarations "
        ''' <summary>
        ''' Both fields start as SQL null. The property setters refuse null, while SelectOne assigns
        ''' the fields directly from the row.
        ''' </summary>
        Private _kdpoli, _nmpoli As SqlString
#End Region

        Public Sub New()
        End Sub
        Public Sub New(ByVal strConnectionString As String)
            ' Sets the base class's ConnectionString; every method here then works through the
            ' inherited _mainConnection.
            ConnectionString = strConnectionString
        End Sub

        Public Overrides Function SelectAll() As DataTable
            Dim tbl As DataTable
            Dim myCommand As SqlCommand = New SqlCommand()
            myCommand.CommandText = "spfm_Poliklinik_SelectAll"
            myCommand.CommandType = CommandType.StoredProcedure
            tbl = New DataTable("rj_poliklinik")
            Dim ad As SqlDataAdapter = New SqlDataAdapter(myCommand)

            myCommand.Connection = _mainConnection
            Try
                _mainConnection.Open()
                ad.Fill(tbl)
                ' Returning inside Try still runs Finally. When Open or Fill throws, the function
                ' ends without a Return and so yields Nothing.
                Return tbl
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                myCommand.Dispose()
                ad.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Loads the row of the current kdpoli into the fields. Returns the table, empty when no
        ''' row matches, or Nothing when an error was published.
        ''' </summary>
        Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
            Dim table As DataTable = ExecuteTable("spfm_Poliklinik_SelectOne", New SqlParameter("@kdpoli", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdpoli))
            If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                With table.Rows(0)
                    ' A DBNull column leaves the field at its earlier value, so a field can keep
                    ' data from a previous call.
                    If Not IsDBNull(.Item("kdpoli")) Then _kdpoli = CStr(.Item("kdpoli"))
                    If Not IsDBNull(.Item("nmpoli")) Then _nmpoli = CStr(.Item("nmpoli"))
                End With
            End If
            Return table
        End Function

        Public Property kdpoli() As SqlString
            Get
                Return _kdpoli
            End Get
            Set(ByVal Value As SqlString)
                ' Rejecting SqlString.Null keeps a null key out of SelectOne through this
                ' property; an empty string is still accepted.
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("kdpoli", "kdpoli Dokter can't be NULL")
                Else
                    _kdpoli = Value
                End If
            End Set
        End Property

        Public Property nmpoli() As SqlString
            Get
                Return _nmpoli
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("nmpoli", "nmpoli can't be NULL")
                Else
                    _nmpoli = Value
                End If
            End Set
        End Property
    End Class
End Namespace
