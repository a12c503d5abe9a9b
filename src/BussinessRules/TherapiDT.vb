' Maps one detail row, keyed by kdTherapi plus kdDTTherapi, between four SqlString fields and
' stored procedures. It can also list the detail rows that share one kdTherapi, or delete by that
' code alone. Callers set the key properties, and the name and updater for writes, before calling.
' Each write method then builds a stored-procedure command from the fields, opens the inherited
' _mainConnection, executes and closes it in Finally. SelectOne works the other way, copying the
' first returned row back into the fields so that a later Update resends those values. Exceptions
' are published through ExceptionManager rather than thrown to the caller.
#Region "Namespaces"

Imports System
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports System.Data.SqlDbType
Imports DRAVANIX.Common
Imports DRAVANIX.SystemFrameWork

#End Region

Namespace BussinessRules

Public Class TherapiDT
    Inherits BRInteractionBase

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal strConnectionString As String)
        MyBase.ConnectionString = strConnectionString
    End Sub

    ''' <summary>
    ''' Return True is reached only after ExecuteNonQuery succeeds. When any step throws, the
    ''' exception is published and the function ends without a Return, so it yields Boolean's
    ''' default False.
    ''' </summary>
    Public Overloads Overrides Function Insert() As Boolean
        Dim sqlCmd As SqlCommand = New SqlCommand
        sqlCmd.CommandText = "spfm_TherapiDT_Insert"
        sqlCmd.CommandType = CommandType.StoredProcedure
        sqlCmd.Connection = _mainConnection

        Try
            With sqlCmd.Parameters
                ' The positional arguments are name, type, size, direction, isNullable, precision,
                ' scale, source column, row version and value. Size caps the input, so a
                ' 12-character code is cut to its first 10 before sending.
                .Add(New SqlParameter("@kdTherapi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdTherapi))
                .Add(New SqlParameter("@kdDTTherapi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdDTTherapi))
                ' For NVarChar the size counts characters, so the name is limited to 50
                ' characters.
                .Add(New SqlParameter("@nmDTTherapi", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _nmDTTherapi))
                .Add(New SqlParameter("@updater", SqlDbType.VarChar, 15, ParameterDirection.Input, True, 0, 0, String.Empty, DataRowVersion.Proposed, _updater))
            End With

            ' The connection is opened only after the parameters are built. Open throws if the
            ' shared connection is already open, so every method here expects it closed on entry
            ' and closes it again in Finally.
            _mainConnection.Open()
            sqlCmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            sqlCmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Sends the same four parameters as Insert, so any field left unset goes as NULL. Loading with
    ''' SelectOne first and then changing only some properties resends the stored values for the
    ''' rest.
    ''' </summary>
    Public Overloads Overrides Function Update() As Boolean
        Dim sqlCmd As SqlCommand = New SqlCommand
        sqlCmd.CommandText = "spfm_TherapiDT_Update"
        sqlCmd.CommandType = CommandType.StoredProcedure
        sqlCmd.Connection = _mainConnection

        Try
            With sqlCmd.Parameters
                .Add(New SqlParameter("@kdTherapi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdTherapi))
                .Add(New SqlParameter("@kdDTTherapi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdDTTherapi))
                .Add(New SqlParameter("@nmDTTherapi", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _nmDTTherapi))
                .Add(New SqlParameter("@updater", SqlDbType.VarChar, 15, ParameterDirection.Input, True, 0, 0, String.Empty, DataRowVersion.Proposed, _updater))
            End With

            _mainConnection.Open()
            sqlCmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            sqlCmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Only the two key fields are sent; the name and updater are not passed.
    ''' </summary>
    Public Overloads Overrides Function Delete() As Boolean
        Dim sqlCmd As SqlCommand = New SqlCommand
        sqlCmd.CommandText = "spfm_TherapiDT_Delete"
        sqlCmd.CommandType = CommandType.StoredProcedure
        sqlCmd.Connection = _mainConnection

        Try
            With sqlCmd.Parameters
                .Add(New SqlParameter("@kdTherapi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdTherapi))
                .Add(New SqlParameter("@kdDTTherapi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdDTTherapi))
            End With

            _mainConnection.Open()
            sqlCmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            sqlCmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Loads the row of the current kdTherapi and kdDTTherapi into the fields. Returns the table,
    ''' empty when no row matches, or Nothing when an error was published.
    ''' </summary>
    Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        Dim table As DataTable = ExecuteTable("spfm_TherapiDT_SelectOne", _
            New SqlParameter("@kdTherapi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdTherapi), _
            New SqlParameter("@kdDTTherapi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdDTTherapi))
        ' AndAlso short-circuits, so Rows is never touched on a missing table. Only row 0 is read,
        ' and any further rows are ignored.
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            With table.Rows(0)
                ' The fields are written directly, bypassing the setters' NULL checks. A DBNull
                ' column leaves that field holding whatever it held before the call.
                If Not IsDBNull(.Item("kdTherapi")) Then _kdTherapi = CStr(.Item("kdTherapi"))
                If Not IsDBNull(.Item("kdDTTherapi")) Then _kdDTTherapi = CStr(.Item("kdDTTherapi"))
                If Not IsDBNull(.Item("nmDTTherapi")) Then _nmDTTherapi = CStr(.Item("nmDTTherapi"))
                If Not IsDBNull(.Item("updater")) Then _updater = CStr(.Item("updater"))
            End With
        End If
        Return table
    End Function

    ''' <summary>
    ''' Sends only kdTherapi, so kdDTTherapi plays no part. Returns True on success and False after
    ''' a published exception.
    ''' </summary>
    Public Function DeleteByKdTherapi() As Boolean
        Dim sqlCmd As SqlCommand = New SqlCommand
        sqlCmd.CommandText = "spfm_TherapiDT_DeleteByKdTherapi"
        sqlCmd.CommandType = CommandType.StoredProcedure
        sqlCmd.Connection = _mainConnection

        Try
            sqlCmd.Parameters.Add(New SqlParameter("@kdTherapi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdTherapi))
            _mainConnection.Open()
            sqlCmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            sqlCmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Returns the rows for the current kdTherapi in a table named fm_TherapiDT without copying
    ''' anything into the fields. After a published exception no Return runs, so the caller gets
    ''' Nothing.
    ''' </summary>
    Public Function SelectByKdTherapi() As DataTable
        Dim sqlCmd As SqlCommand = New SqlCommand
        sqlCmd.CommandText = "spfm_TherapiDT_SelectByKdTherapi"
        sqlCmd.CommandType = CommandType.StoredProcedure
        Dim dt As DataTable = New DataTable("fm_TherapiDT")
        Dim sqlDA As SqlDataAdapter = New SqlDataAdapter(sqlCmd)
        sqlCmd.Connection = _mainConnection

        Try
            sqlCmd.Parameters.Add(New SqlParameter("@kdTherapi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdTherapi))
            _mainConnection.Open()
            ' Fill leaves an already open connection open, so the explicit Open above and the
            ' Close in Finally bound its lifetime.
            sqlDA.Fill(dt)
            Return dt
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            sqlCmd.Dispose()
            sqlDA.Dispose()
        End Try
    End Function

#Region "Public Variable"

    ''' <summary>
    ''' A default SqlString is null, so a new instance holds NULL in every field until it is set or
    ''' loaded.
    ''' </summary>
    Private _kdTherapi As SqlTypes.SqlString
    Private _kdDTTherapi As SqlTypes.SqlString
    Private _nmDTTherapi As SqlTypes.SqlString
    Private _updater As SqlTypes.SqlString

    Public Property kdTherapi() As SqlTypes.SqlString
        Get
            Return _kdTherapi
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            ' The setter rejects SqlString.Null with ArgumentOutOfRangeException, but an empty
            ' string passes.
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("kdTherapi", "Active substance code can't be NULL")
            Else
                _kdTherapi = Value
            End If
        End Set
    End Property

    Public Property kdDTTherapi() As SqlTypes.SqlString
        Get
            Return _kdDTTherapi
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("kdDTTherapi", "kdDTTherapi can't be NULL")
            Else
                _kdDTTherapi = Value
            End If
        End Set
    End Property

    Public Property nmDTTherapi() As SqlTypes.SqlString
        Get
            Return _nmDTTherapi
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("nmTherapi", "Active substance name can't be NULL")
            Else
                _nmDTTherapi = Value
            End If
        End Set
    End Property


    Public Property updater() As SqlTypes.SqlString
        Get
            Return _updater
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            _updater = Value
        End Set
    End Property

#End Region

End Class
End Namespace
