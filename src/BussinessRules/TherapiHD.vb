' Maps one header row, keyed by kdTherapi alone, between a name, an active flag and an updater
' field and stored procedures. Callers set the properties before Insert or Update. Delete needs
' only kdTherapi. SelectOne reloads the fields from the first returned row, and SelectAll returns
' every row without touching the fields. Each method opens the inherited _mainConnection after
' building its command and closes it in Finally. Failures are published through ExceptionManager
' and surface as False or Nothing.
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

Public Class TherapiHD
    Inherits BRInteractionBase

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal strConnectionString As String)
        MyBase.ConnectionString = strConnectionString
    End Sub

    ''' <summary>
    ''' Returns True only when ExecuteNonQuery completes. On an exception the function falls out of
    ''' Try without a Return and yields False.
    ''' </summary>
    Public Overloads Overrides Function Insert() As Boolean
        Dim sqlCmd As SqlCommand = New SqlCommand
        sqlCmd.CommandText = "spfm_TherapiHD_Insert"
        sqlCmd.CommandType = CommandType.StoredProcedure
        sqlCmd.Connection = _mainConnection

        Try
            With sqlCmd.Parameters
                .Add(New SqlParameter("@kdTherapi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdTherapi))
                ' The header name allows 100 characters, twice the detail name's 50, and longer
                ' input is truncated to that size.
                .Add(New SqlParameter("@nmTherapi", SqlDbType.NVarChar, 100, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _nmTherapi))
                ' The SqlBoolean value maps to Bit, so True is sent as 1 and False as 0. A field
                ' never set goes as NULL.
                .Add(New SqlParameter("@aktif", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, String.Empty, DataRowVersion.Proposed, _aktif))
                .Add(New SqlParameter("@updater", SqlDbType.VarChar, 15, ParameterDirection.Input, True, 0, 0, String.Empty, DataRowVersion.Proposed, _updater))
            End With

            ' Open throws if the shared connection is already open, so the connection must be
            ' closed on entry, which every method's Finally ensures.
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
    ''' Sends all four fields, so a property left unset is written as NULL. Calling SelectOne first
    ''' keeps the stored values for anything not changed.
    ''' </summary>
    Public Overloads Overrides Function Update() As Boolean
        Dim sqlCmd As SqlCommand = New SqlCommand
        sqlCmd.CommandText = "spfm_TherapiHD_Update"
        sqlCmd.CommandType = CommandType.StoredProcedure
        sqlCmd.Connection = _mainConnection

        Try
            With sqlCmd.Parameters
                .Add(New SqlParameter("@kdTherapi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdTherapi))
                .Add(New SqlParameter("@nmTherapi", SqlDbType.NVarChar, 100, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _nmTherapi))
                .Add(New SqlParameter("@aktif", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, String.Empty, DataRowVersion.Proposed, _aktif))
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
    ''' Only kdTherapi is sent. TherapiDT.DeleteByKdTherapi is the shown method that takes the same
    ''' code for the detail procedure.
    ''' </summary>
    Public Overloads Overrides Function Delete() As Boolean
        Dim sqlCmd As SqlCommand = New SqlCommand
        sqlCmd.CommandText = "spfm_TherapiHD_Delete"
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
    ''' No parameters are added, so the result does not depend on any field. On success it returns a
    ''' table named fm_hdTherapi, and after a published exception it returns Nothing.
    ''' </summary>
    Public Overloads Overrides Function SelectAll() As DataTable
        Dim sqlCmd As SqlCommand = New SqlCommand
        sqlCmd.CommandText = "spfm_TherapiHD_SelectAll"
        sqlCmd.CommandType = CommandType.StoredProcedure
        Dim dt As DataTable = New DataTable("fm_hdTherapi")
        Dim sqlDA As SqlDataAdapter = New SqlDataAdapter(sqlCmd)
        sqlCmd.Connection = _mainConnection

        Try
            _mainConnection.Open()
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

    ''' <summary>
    ''' Loads the row of the current kdTherapi into the fields. Returns the table, empty when no row
    ''' matches, or Nothing when an error was published.
    ''' </summary>
    Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        ' A single key parameter selects the header row.
        Dim table As DataTable = ExecuteTable("spfm_TherapiHD_SelectOne", New SqlParameter("@kdTherapi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdTherapi))
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            With table.Rows(0)
                ' A DBNull column leaves that field at its previous value, and the writes bypass
                ' the property NULL checks.
                If Not IsDBNull(.Item("kdTherapi")) Then _kdTherapi = CStr(.Item("kdTherapi"))
                If Not IsDBNull(.Item("nmTherapi")) Then _nmTherapi = CStr(.Item("nmTherapi"))
                ' CBool turns the bit column into a Boolean, which converts implicitly to
                ' SqlBoolean.
                If Not IsDBNull(.Item("aktif")) Then _aktif = CBool(.Item("aktif"))
                If Not IsDBNull(.Item("updater")) Then _updater = CStr(.Item("updater"))
            End With
        End If
        Return table
    End Function

#Region "Public Variable"

    ''' <summary>
    ''' A default SqlString or SqlBoolean is null, so each field starts as NULL until it is set or
    ''' loaded.
    ''' </summary>
    Private _kdTherapi As SqlTypes.SqlString
    Private _nmTherapi As SqlTypes.SqlString
    Private _aktif As SqlTypes.SqlBoolean
    Private _updater As SqlTypes.SqlString

    Public Property kdTherapi() As SqlTypes.SqlString
        Get
            Return _kdTherapi
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("kdTherapi", "Active substance code can't be NULL")
            Else
                _kdTherapi = Value
            End If
        End Set
    End Property

    Public Property nmTherapi() As SqlTypes.SqlString
        Get
            Return _nmTherapi
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("nmTherapi", "Active substance name can't be NULL")
            Else
                _nmTherapi = Value
            End If
        End Set
    End Property

    Public Property Aktif() As SqlTypes.SqlBoolean
        Get
            Return _aktif
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            ' Rejects SqlBoolean.Null, so once Aktif is set through the property it is always True
            ' or False.
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Aktif", "Aktif can't be NULL")
            Else
                _aktif = Value
            End If
        End Set
    End Property

    Public Property updater() As SqlTypes.SqlString
        Get
            Return _updater
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            ' Accepts NULL, in line with the nullable flag on the @updater parameter.
            _updater = Value
        End Set
    End Property

#End Region

End Class
End Namespace
