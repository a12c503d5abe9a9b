' Maps one row of the smf table to two string fields, a code and a name, and moves them to and
' from SQL Server through stored procedures. Callers set KdSMF, and NmSMF for Update, through the
' properties, then call Update, Delete or SelectOne. Each call opens the inherited
' _mainConnection, runs one procedure and closes the connection again, so no connection stays open
' between calls. SelectAll ignores the fields and returns whatever sprs_smf_selectall yields.
Namespace BussinessRules
    Public Class smf : Inherits BRInteractionBase
#Region "variables declaration"
        Private _kdsmf As SqlTypes.SqlString
        Private _nmsmf As SqlTypes.SqlString

#End Region

        Sub New()

        End Sub

        Sub New(ByVal strConnectionString As String)

            Me.ConnectionString = strConnectionString
        End Sub


#Region "public Method"
        ''' <summary>
        ''' Sends both fields to sprs_smf_update as Char parameters, 10 characters for the code and
        ''' 30 for the name. Returns True once the procedure runs without an exception. On an
        ''' exception it publishes it, reaches no Return, and so yields False. True does not show
        ''' that any row matched.
        ''' </summary>
        Public Overrides Function Update() As Boolean
            Dim cmd As New System.Data.SqlClient.SqlCommand
            cmd.CommandText = "sprs_smf_update"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = _mainConnection
            Try
                cmd.Parameters.Add(New SqlClient.SqlParameter("@kode", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdsmf))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@nmsmf", SqlDbType.Char, 30, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nmsmf))

                ' Opened only after the parameters are built and closed in Finally on success and
                ' failure alike, so each call leaves the connection closed.
                _mainConnection.Open()
                cmd.ExecuteNonQuery()
                Return True
            Catch ex As Exception
                DRAVANIX.Common.ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
            End Try
        End Function

        Public Overrides Function Delete() As Boolean
            Dim cmd As New System.Data.SqlClient.SqlCommand
            cmd.CommandText = "sprs_smf_delete"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = _mainConnection
            Try
                cmd.Parameters.Add(New SqlClient.SqlParameter("@kode", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdsmf))

                _mainConnection.Open()
                cmd.ExecuteNonQuery()
                Return True
            Catch ex As Exception
                DRAVANIX.Common.ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Fills a new table named smf; after a published exception it returns Nothing rather than
        ''' an empty table.
        ''' </summary>
        Public Overrides Function SelectAll() As DataTable
            Dim cmd As New System.Data.SqlClient.SqlCommand
            cmd.CommandText = "sprs_smf_selectall"
            cmd.CommandType = CommandType.StoredProcedure

            Dim dt As New DataTable("smf")

            Dim da As New SqlClient.SqlDataAdapter(cmd)

            cmd.Connection = _mainConnection
            Try
                _mainConnection.Open()
                da.Fill(dt)
                Return dt
            Catch ex As Exception
                DRAVANIX.Common.ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
                da.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Loads the row of the current KdSMF into the fields. Returns the table, empty when no row
        ''' matches, or Nothing when an error was published.
        ''' </summary>
        Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
            Dim table As DataTable = ExecuteTable("sprs_smf_selectone", New SqlClient.SqlParameter("@kode", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdsmf))
            If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                With table.Rows(0)
                    ' Fields change only for non-null columns, so a null column or an empty result
                    ' leaves the previous values in place. Assigning the fields directly skips the
                    ' property setters' null checks.
                    If Not IsDBNull(.Item("kode")) Then _kdsmf = CStr(.Item("kode"))
                    If Not IsDBNull(.Item("nmsmf")) Then _nmsmf = CStr(.Item("nmsmf"))
                End With
            End If
            Return table
        End Function

#End Region

#Region "Public Properties"
        Public Property KdSMF() As SqlTypes.SqlString
            Get
                Return _kdsmf
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                ' Null values are refused with ArgumentOutOfRangeException, so a value set through
                ' this property is never SqlString.Null.
                If Value.IsNull = True Then
                    Throw New ArgumentOutOfRangeException("KdSMF", "Kode SMF can't be NULL")
                Else
                    _kdsmf = Value
                End If
            End Set
        End Property

        Public Property NmSMF() As SqlTypes.SqlString
            Get
                Return _nmsmf
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull = True Then
                    Throw New ArgumentOutOfRangeException("NmSMF", "Nama SMF can't be NULL")
                Else
                    _nmsmf = Value
                End If
            End Set
        End Property
#End Region
    End Class
End Namespace
