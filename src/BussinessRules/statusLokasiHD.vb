' Holds one status record, a five-character code, a name of up to 50 characters and three bit
' flags, and writes or reads it through spfm_StatusLokasiHd stored procedures. Insert and Update
' send all five values, Delete sends the code plus an output parameter, and SelectAll takes no
' parameters. Each method opens _mainConnection, runs one procedure and closes the connection in
' Finally. After publishing an exception, each method returns False, or Nothing for SelectAll,
' instead of rethrowing it.
Namespace BussinessRules
    Public Class statusLokasiHD : Inherits BRInteractionBase
#Region "variables declaration"
        ''' <summary>
        ''' Each flag is sent to Insert and Update as a Bit parameter; a value assigned through its
        ''' property cannot be Null.
        ''' </summary>
        Private _overIssue As SqlTypes.SqlBoolean
        Private _discontinue As SqlTypes.SqlBoolean
        Private _available As SqlTypes.SqlBoolean
        Private _kdStatus As SqlTypes.SqlString
        Private _nmStatus As SqlTypes.SqlString
        Private _errorCode As SqlTypes.SqlInt32
#End Region

        Sub New()

        End Sub

        Sub New(ByVal strConnectionString As String)
            Me.ConnectionString = strConnectionString
        End Sub


#Region "public Method"
        ''' <summary>
        ''' Sends the code as Char(5), the name as NVarChar(50) and the three flags as Bit, in the
        ''' order the procedure's parameter names expect. Returns True when the procedure completes
        ''' without an exception and False after one is published.
        ''' </summary>
        Public Overrides Function Insert() As Boolean
            Dim cmd As New System.Data.SqlClient.SqlCommand
            cmd.CommandText = "spfm_StatusLokasiHd_Insert"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = _mainConnection
            Try
                cmd.Parameters.Add(New SqlClient.SqlParameter("@skdStatus", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdStatus))
                ' NVarChar allows Unicode text up to 50 characters, unlike the fixed
                ' five-character Char key.
                cmd.Parameters.Add(New SqlClient.SqlParameter("@snmStatus", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nmStatus))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@bavailable", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _available))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@boverIssue", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _overIssue))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@bdiscontinue", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _discontinue))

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
        ''' Same five parameters as Insert, sent to the update procedure. True means only that the
        ''' call completed, not that a row changed.
        ''' </summary>
        Public Overrides Function Update() As Boolean
            Dim cmd As New System.Data.SqlClient.SqlCommand
            cmd.CommandText = "spfm_StatusLokasiHd_Update"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = _mainConnection
            Try
                cmd.Parameters.Add(New SqlClient.SqlParameter("@skdStatus", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdStatus))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@snmStatus", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nmStatus))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@bavailable", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _available))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@boverIssue", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _overIssue))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@bdiscontinue", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _discontinue))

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
            cmd.CommandText = "spfm_StatusLokasiHd_Delete"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = _mainConnection
            Try
                cmd.Parameters.Add(New SqlClient.SqlParameter("@skdStatus", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdStatus))
                ' Declared as an output parameter with _errorCode as its value. The method's
                ' result rests only on whether ExecuteNonQuery throws, so True comes back whatever
                ' this parameter returns.
                cmd.Parameters.Add(New SqlClient.SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, False, 10, 0, "", DataRowVersion.Proposed, _errorCode))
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
        ''' Returns a table named statusLokasihd with the procedure's rows, or Nothing after a
        ''' published exception, so callers must check for Nothing before reading Rows.
        ''' </summary>
        Public Overrides Function SelectAll() As DataTable
            Dim cmd As New System.Data.SqlClient.SqlCommand
            cmd.CommandText = "spfm_StatusLokasiHd_SelectAll"
            cmd.CommandType = CommandType.StoredProcedure
            Dim dt As New DataTable("statusLokasihd")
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
#End Region

#Region "Public Properties"
        Public Property KdStatus() As SqlTypes.SqlString
            Get
                Return _kdStatus
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                ' Every setter in this class rejects Null with ArgumentOutOfRangeException,
                ' passing the property name as the parameter name.
                If Value.IsNull = True Then
                    Throw New ArgumentOutOfRangeException("KdStatus", "KdStatus can't be NULL")
                Else
                    _kdStatus = Value
                End If
            End Set
        End Property

        Public Property NmStatus() As SqlTypes.SqlString
            Get
                Return _nmStatus
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull = True Then
                    Throw New ArgumentOutOfRangeException("NmStatus", "NmStatus can't be NULL")
                Else
                    _nmStatus = Value
                End If
            End Set
        End Property

        Public Property Available() As SqlTypes.SqlBoolean
            Get
                Return _available
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                ' The flags follow the same rule: a Null SqlBoolean is refused, while True and
                ' False are both stored.
                If Value.IsNull = True Then
                    Throw New ArgumentOutOfRangeException("Available", "Available can't be NULL")
                Else
                    _available = Value
                End If
            End Set
        End Property

        Public Property OverIssue() As SqlTypes.SqlBoolean
            Get
                Return _overIssue
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                If Value.IsNull = True Then
                    Throw New ArgumentOutOfRangeException("OverIssue", "OverIssue can't be NULL")
                Else
                    _overIssue = Value
                End If
            End Set
        End Property

        Public Property Discontinue() As SqlTypes.SqlBoolean
            Get
                Return _discontinue
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                If Value.IsNull = True Then
                    Throw New ArgumentOutOfRangeException("Discontinue", "Discontinue can't be NULL")
                Else
                    _discontinue = Value
                End If
            End Set
        End Property
#End Region
    End Class
End Namespace
