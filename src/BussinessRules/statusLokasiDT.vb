' Maintains link rows that pair a status code with a transaction code, each a five-character Char
' key, through spfm_StatusLokasiDt stored procedures. Callers set KdStatus and/or KdTrans through
' the properties, then call a method; every method opens _mainConnection, runs one procedure and
' closes the connection in Finally. Insert, Delete and SelectOne use both keys, the DeleteBy and
' SelectAllByKdStatus methods filter on one, and the two Exclude queries take only the status
' code. Only the two DeleteBy methods wrap their command in the inherited Begintrans, CommitTrans
' and RollBackTrans calls.
Namespace BussinessRules
    Public Class statusLokasiDT : Inherits BRInteractionBase
#Region "variables declaration"
        Private _kdTrans As SqlTypes.SqlString
        Private _kdStatus As SqlTypes.SqlString
        ''' <summary>
        ''' Filled only by SelectOne or the NmTrans setter; no method here sends it to the database.
        ''' </summary>
        Private _nmTrans As SqlTypes.SqlString
#End Region

        Sub New()

        End Sub

        Sub New(ByVal strConnectionString As String)
            Me.ConnectionString = strConnectionString
        End Sub


#Region "public Method"
        ''' <summary>
        ''' Adds one status and transaction pair, both keys sent as Char(5). Returns True when the
        ''' procedure completes and False after a published exception; whether a row was written is
        ''' never read back.
        ''' </summary>
        Public Overrides Function Insert() As Boolean
            Dim cmd As New System.Data.SqlClient.SqlCommand
            cmd.CommandText = "spfm_StatusLokasiDt_Insert"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = _mainConnection
            Try
                cmd.Parameters.Add(New SqlClient.SqlParameter("@skdStatus", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdStatus))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@skdTrans", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdTrans))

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
        ''' Removes the pair matching both keys; the DeleteBy variants below filter on one key only.
        ''' </summary>
        Public Overrides Function Delete() As Boolean
            Dim cmd As New System.Data.SqlClient.SqlCommand
            cmd.CommandText = "spfm_StatusLokasiDt_Delete"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = _mainConnection
            Try
                cmd.Parameters.Add(New SqlClient.SqlParameter("@skdStatus", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdStatus))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@skdTrans", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdTrans))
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
        ''' Unlike the other methods, this opens the connection and calls Begintrans before the Try,
        ''' so an exception from either reaches the caller unpublished and the Finally block does
        ''' not run. Once inside the Try, success ends in CommitTrans and True; failure calls
        ''' RollBackTrans before Publish, and the function then yields False.
        ''' </summary>
        Public Function DeleteBykdStatus() As Boolean
            Dim cmd As New System.Data.SqlClient.SqlCommand
            cmd.CommandText = "spfm_StatusLokasiDt_DeleteByKdStatus"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = _mainConnection
            _mainConnection.Open()
            Me.Begintrans()
            Try
                ' Only the status key is sent, so KdTrans need not be set for this call.
                cmd.Parameters.Add(New SqlClient.SqlParameter("@skdStatus", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdStatus))
                cmd.ExecuteNonQuery()
                Me.CommitTrans()
                Return True
            Catch ex As Exception
                Me.RollBackTrans()
                DRAVANIX.Common.ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Mirror of DeleteBykdStatus keyed on KdTrans alone, with the same open-then-Begintrans
        ''' order before the Try. It has no access modifier, so it is Public, the default for a
        ''' class method.
        ''' </summary>
        Function DeleteBykdTrans() As Boolean

            Dim cmd As New System.Data.SqlClient.SqlCommand
            cmd.CommandText = "spfm_StatusLokasiDt_DeleteByKdTrans"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = _mainConnection
            _mainConnection.Open()
            Me.Begintrans()
            Try
                cmd.Parameters.Add(New SqlClient.SqlParameter("@skdTrans", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdTrans))
                cmd.ExecuteNonQuery()
                Me.CommitTrans()
                Return True
            Catch ex As Exception
                Me.RollBackTrans()
                DRAVANIX.Common.ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Passes only KdStatus and returns the rows in a table named statusLokasidt, or Nothing
        ''' after a published exception.
        ''' </summary>
        Public Function SelectAllStatusExcludeStdField() As DataTable
            Dim cmd As New System.Data.SqlClient.SqlCommand
            cmd.CommandText = "spfm_SelectAllStatusExcludeStdField"
            cmd.CommandType = CommandType.StoredProcedure
            Dim dt As New DataTable("statusLokasidt")
            Dim da As New SqlClient.SqlDataAdapter(cmd)
            cmd.Connection = _mainConnection
            Try
                cmd.Parameters.Add(New SqlClient.SqlParameter("@skdStatus", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdStatus))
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
        ''' Same single parameter and table name as the method above, but calls a different
        ''' procedure, so what separates the two results is decided in the database.
        ''' </summary>
        Public Function SelectAllStdFieldExcludeStatus() As DataTable
            Dim cmd As New System.Data.SqlClient.SqlCommand
            cmd.CommandText = "spfm_SelectAllStdFieldExcludeStatus"
            cmd.CommandType = CommandType.StoredProcedure
            Dim dt As New DataTable("statusLokasidt")
            Dim da As New SqlClient.SqlDataAdapter(cmd)
            cmd.Connection = _mainConnection
            Try
                cmd.Parameters.Add(New SqlClient.SqlParameter("@skdStatus", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdStatus))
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
        ''' Returns rows filtered by KdStatus. Like DeleteBykdTrans, it has no modifier and is
        ''' Public by default.
        ''' </summary>
        Function SelectAllByKdStatus() As DataTable
            Dim cmd As New System.Data.SqlClient.SqlCommand
            cmd.CommandText = "spfm_StatusLokasiDt_SelectAllByKdStatus"
            cmd.CommandType = CommandType.StoredProcedure

            Dim dt As New DataTable("statusLokasidt")
            Dim da As New SqlClient.SqlDataAdapter(cmd)
            cmd.Connection = _mainConnection
            Try
                cmd.Parameters.Add(New SqlClient.SqlParameter("@skdStatus", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdStatus))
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
        ''' Takes no parameters, so neither key needs to be set before calling it.
        ''' </summary>
        Public Overrides Function SelectAll() As DataTable
            Dim cmd As New System.Data.SqlClient.SqlCommand
            cmd.CommandText = "spfm_StatusLokasiDt_SelectAll"
            cmd.CommandType = CommandType.StoredProcedure
            Dim dt As New DataTable("statusLokasidt")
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
        ''' Loads the row of the current KdStatus and KdTrans into the fields. Returns the table,
        ''' empty when no row matches, or Nothing when an error was published.
        ''' </summary>
        Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
            ' Both keys go to ExecuteTable. The Nothing check below covers a call that failed, and
            ' the row count covers a key pair with no match.
            Dim table As DataTable = ExecuteTable("spfm_StatusLokasiDt_SelectOne", _
                New SqlClient.SqlParameter("@skdStatus", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdStatus), _
                New SqlClient.SqlParameter("@skdTrans", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdTrans))
            If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                With table.Rows(0)
                    ' Only the first row is read, and only non-null columns overwrite the fields,
                    ' so older values survive an empty result or a null column. The fields are set
                    ' directly, bypassing the setters' null checks.
                    If Not IsDBNull(.Item("kdStatus")) Then _kdStatus = CStr(.Item("kdStatus"))
                    If Not IsDBNull(.Item("kdTrans")) Then _kdTrans = CStr(.Item("kdTrans"))
                    If Not IsDBNull(.Item("nmTrans")) Then _nmTrans = CStr(.Item("nmTrans"))
                End With
            End If
            Return table
        End Function

#End Region

#Region "Public Properties"
        Public Property KdStatus() As SqlTypes.SqlString
            Get
                Return _kdStatus
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                ' Each of the three setters refuses SqlString.Null with
                ' ArgumentOutOfRangeException naming the property, so values set through the
                ' properties are never Null.
                If Value.IsNull = True Then
                    Throw New ArgumentOutOfRangeException("KdStatus", "KdStatus can't be NULL")
                Else
                    _kdStatus = Value
                End If
            End Set
        End Property

        Public Property NmTrans() As SqlTypes.SqlString
            Get
                Return _nmTrans
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull = True Then
                    Throw New ArgumentOutOfRangeException("NmTrans", "NmTrans can't be NULL")
                Else
                    _nmTrans = Value
                End If
            End Set
        End Property

        Public Property KdTrans() As SqlTypes.SqlString
            Get
                Return _kdTrans
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull = True Then
                    Throw New ArgumentOutOfRangeException("KdTrans", "KdTrans can't be NULL")
                Else
                    _kdTrans = Value
                End If
            End Set
        End Property
#End Region
    End Class
End Namespace
