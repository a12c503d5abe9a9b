' Keeps one record, made of kdTherapi, kdDTTherapi, kdItem and an updater name, in fields and
' moves it to SQL Server through stored procedures on the inherited _mainConnection. Callers set
' the needed properties first. Each method then sends only the subset of fields that its procedure
' takes: four for Insert and Update, three for the kdItem methods, two for Delete and
' SelectBykdTherapi, and none for SelectAll. Every method builds its own SqlCommand, opens the
' shared connection, and closes it in Finally. Failures are published to ExceptionManager and
' swallowed, so write methods report False and select methods return Nothing.
Option Strict On
Option Explicit On

Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports DRAVANIX.SystemFrameWork
Imports DRAVANIX.Common


Namespace BussinessRules

Public Class kelompoktherapi
    Inherits BRInteractionBase

    ''' <summary>
    ''' All fields begin as SqlString.Null. Any field not set before a call is passed to the
    ''' procedure as NULL.
    ''' </summary>
    Dim _kdTherapi As SqlTypes.SqlString
    Dim _kdDTTherapi As SqlTypes.SqlString
    Dim _nmDTTherapi As SqlTypes.SqlString
    Dim _kdItem As SqlTypes.SqlString
    Dim _nmItem As SqlTypes.SqlString
    ''' <summary>
    ''' Only Insert and Update send this field. Its setter is the only one in this class that
    ''' accepts Null.
    ''' </summary>
    Dim _updater As SqlTypes.SqlString


    Public Sub New()
        MyBase.new()
    End Sub

    ''' <summary>
    ''' The base parameterless constructor still runs implicitly before the connection string is
    ''' assigned to the inherited property.
    ''' </summary>
    Public Sub New(ByVal strConnectionString As String)
        ConnectionString = strConnectionString
    End Sub

#Region "Method Insert, Update, Delete ,Select all"

    ''' <summary>
    ''' result starts as False and becomes True only after ExecuteNonQuery returns. A throw from
    ''' Open or ExecuteNonQuery leaves it False once the Catch has published the error.
    ''' </summary>
    Public Overrides Function Insert() As Boolean
        Dim result As Boolean
        Dim command As SqlCommand = New SqlCommand
        command.CommandText = "spfm_KelompokTherapi_Insert"
        command.CommandType = CommandType.StoredProcedure

        command.Connection = _mainConnection

        Try
            With command.Parameters
                ' Of the constructor arguments, the source column and row version matter only to
                ' data adapters. For this stored procedure call, the name, type, size and value
                ' are what take effect.
                .Add(New SqlClient.SqlParameter("@kdTherapi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdTherapi))
                .Add(New SqlClient.SqlParameter("@kdDTTherapi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdDTTherapi))
                .Add(New SqlClient.SqlParameter("@kdItem", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdItem))
                .Add(New SqlClient.SqlParameter("@updater", SqlDbType.VarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))
            End With
            _mainConnection.Open()
            command.ExecuteNonQuery()
            result = True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            command.Dispose()
        End Try
        ' This Return sits after the Try block, so it runs only after Finally has closed the
        ' connection and disposed the command.
        Return result
    End Function

    ''' <summary>
    ''' Sends the same four parameters as Insert to the update procedure. The three codes and
    ''' updater should all be set first, because any unset field goes as NULL.
    ''' </summary>
    Public Overrides Function Update() As Boolean

        Dim result As Boolean
        Dim command As SqlCommand = New SqlCommand
        command.CommandText = "spfm_KelompokTherapi_Update"
        command.CommandType = CommandType.StoredProcedure

        command.Connection = _mainConnection

        Try
            With command.Parameters
                .Add(New SqlClient.SqlParameter("@kdTherapi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdTherapi))
                .Add(New SqlClient.SqlParameter("@kdDTTherapi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdDTTherapi))
                .Add(New SqlClient.SqlParameter("@kdItem", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdItem))
                .Add(New SqlClient.SqlParameter("@updater", SqlDbType.VarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))
            End With
            _mainConnection.Open()
            command.ExecuteNonQuery()
            result = True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            command.Dispose()
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Sends the three codes but not updater. kdTherapi, kdDTTherapi and kdItem must be set before
    ''' calling, and the same True or False result rule as Insert applies.
    ''' </summary>
    Public Function DeleteBykdItem() As Boolean
        Dim result As Boolean
        Dim command As SqlCommand = New SqlCommand
        ' Although this procedure is named for an item lookup, it still receives all three codes,
        ' in the same order as Insert.
        command.CommandText = "spfm_KelompokTherapi_DeleteByKdBarang"
        command.CommandType = CommandType.StoredProcedure

        command.Connection = _mainConnection

        Try
            With command.Parameters
                .Add(New SqlClient.SqlParameter("@kdTherapi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdTherapi))
                .Add(New SqlClient.SqlParameter("@kdDTTherapi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdDTTherapi))
                .Add(New SqlClient.SqlParameter("@kdItem", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdItem))
            End With
            _mainConnection.Open()
            command.ExecuteNonQuery()
            result = True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            command.Dispose()
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Passes only kdTherapi and kdDTTherapi. kdItem is not sent, so its current value has no
    ''' effect on this call.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        Dim result As Boolean
        Dim command As SqlCommand = New SqlCommand
        command.CommandText = "spfm_KelompokTherapi_Delete"
        command.CommandType = CommandType.StoredProcedure

        command.Connection = _mainConnection

        Try
            With command.Parameters
                With command.Parameters
                    .Add(New SqlClient.SqlParameter("@kdTherapi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdTherapi))
                    .Add(New SqlClient.SqlParameter("@kdDTTherapi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdDTTherapi))
                End With
            End With
            _mainConnection.Open()
            command.ExecuteNonQuery()
            result = True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            command.Dispose()
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Returns a table named fm_kelompoktherapi holding whatever the procedure returns for the
    ''' three codes. An empty table means no rows came back, and Nothing means an error was
    ''' published.
    ''' </summary>
    Public Function SelectBykdItem() As DataTable

        Dim command As SqlCommand = New SqlCommand
        command.CommandText = "spfm_KelompokTherapi_SelectByKdBarang"
        command.CommandType = CommandType.StoredProcedure
        Dim result As DataTable = New DataTable("fm_kelompoktherapi")
        ' The adapter holds a reference to this same command, so the parameters added inside Try
        ' are still seen by Fill.
        Dim adapter As SqlDataAdapter = New SqlDataAdapter(command)
        command.Connection = _mainConnection

        Try

            With command.Parameters
                .Add(New SqlClient.SqlParameter("@kdTherapi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdTherapi))
                .Add(New SqlClient.SqlParameter("@kdDTTherapi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdDTTherapi))
                .Add(New SqlClient.SqlParameter("@kdItem", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdItem))
            End With

            _mainConnection.Open()
            adapter.Fill(result)

            ' Finally still runs after this Return, so the connection is closed and the adapter
            ' disposed before the caller gets the table.
            Return result

        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally

            _mainConnection.Close()
            command.Dispose()
            adapter.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Follows the same steps as SelectBykdItem but sends only the two therapy codes, so kdItem
    ''' does not affect the result.
    ''' </summary>
    Public Function SelectBykdTherapi() As DataTable

        Dim command As SqlCommand = New SqlCommand
        command.CommandText = "spfm_KelompokTherapi_SelectByKdTherapi"
        command.CommandType = CommandType.StoredProcedure
        Dim result As DataTable = New DataTable("fm_kelompoktherapi")
        Dim adapter As SqlDataAdapter = New SqlDataAdapter(command)
        command.Connection = _mainConnection

        Try

            With command.Parameters
                .Add(New SqlClient.SqlParameter("@kdTherapi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdTherapi))
                .Add(New SqlClient.SqlParameter("@kdDTTherapi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdDTTherapi))
            End With

            _mainConnection.Open()
            adapter.Fill(result)

            Return result

        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally

            _mainConnection.Close()
            command.Dispose()
            adapter.Dispose()
        End Try

    End Function
    ''' <summary>
    ''' Takes no parameters and ignores every field. It returns all rows the procedure yields, or
    ''' Nothing after a published error.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable
        Dim command As SqlCommand = New SqlCommand
        command.CommandText = "spfm_KelompokTherapi_SelectAll"
        command.CommandType = CommandType.StoredProcedure
        Dim result As DataTable = New DataTable("fm_kelompoktherapi")
        Dim adapter As SqlDataAdapter = New SqlDataAdapter(command)
        command.Connection = _mainConnection

        Try

            ' The connection is opened explicitly before Fill runs, and Finally closes it whether
            ' or not Fill succeeds.
            _mainConnection.Open()
            adapter.Fill(result)

            Return result

        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally

            _mainConnection.Close()
            command.Dispose()
            adapter.Dispose()
        End Try
    End Function

#End Region

#Region "Property"

    ''' <summary>
    ''' The setter throws ArgumentOutOfRangeException on Null, so once kdTherapi has been assigned,
    ''' the property cannot clear it back to Null.
    ''' </summary>
    Public Property kdTherapi As SqlTypes.SqlString
        Get
            Return _kdTherapi
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("kdTherapi", "kdTherapi code can't be NULL")
            Else
                _kdTherapi = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Rejects Null in the same way as kdTherapi. This code is sent by every method except
    ''' SelectAll.
    ''' </summary>
    Public Property kdDTTherapi As SqlTypes.SqlString
        Get
            Return _kdDTTherapi
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("kdDTTherapi", "kdDTTherapi substance code can't be NULL")
            Else
                _kdDTTherapi = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' The setter rejects Null with the same exception type as the code properties.
    ''' </summary>
    Public Property nmDTTherapi As SqlTypes.SqlString
        Get
            Return _nmDTTherapi
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("nmDTTherapi", "nmDTTherapi substance code can't be NULL")
            Else
                _nmDTTherapi = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' kdItem is sent by Insert, Update, DeleteBykdItem and SelectBykdItem. Delete and
    ''' SelectBykdTherapi leave it out.
    ''' </summary>
    Public Property kdItem As SqlTypes.SqlString
        Get
            Return _kdItem
        End Get
        Set(ByVal Value As SqlTypes.SqlString)

            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("kdItem", "kdItem name can't be NULL")
            Else
                _kdItem = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The setter rejects Null in the same way as kdItem.
    ''' </summary>
    Public Property nmItem As SqlTypes.SqlString
        Get
            Return _nmItem
        End Get
        Set(ByVal Value As SqlTypes.SqlString)

            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("nmItem", "nmItem name can't be NULL")
            Else
                _nmItem = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Because no Null check is made here, a Null updater is stored and later sent to Insert and
    ''' Update as NULL.
    ''' </summary>
    Public Property updater As SqlTypes.SqlString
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
