' Moves one record of kdAturan, nmAturan, ketAturan, lupdate and updater between these fields and
' spfm_Aturan_* stored procedures on the base class's _mainConnection. Callers fill the properties
' first. Insert and Update send all five fields, Delete sends the three text fields, and SelectAll
' takes no input. SelectOne goes the other way, querying by _kdAturan and copying the first
' returned row back into the fields. Insert, Update, Delete and SelectAll each catch exceptions
' inside their Try and publish them, so failure shows as False or Nothing rather than a thrown
' error.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.Common

Namespace BussinessRules

Public Class aturanpakai

    Inherits BRInteractionBase

    Private _kdAturan As SqlString
    Private _nmAturan As SqlString
    Private _ketAturan As SqlString
    Private _updater As SqlString
    ''' <summary>
    ''' Its setter accepts null, and Insert and Update declare its parameter nullable.
    ''' </summary>
    Private _lupdate As SqlDateTime

    Public Sub New()
    End Sub

    Public Sub New(ByVal strConnectionString As String)
        MyBase.connectionString = strConnectionString
    End Sub

    ''' <summary>
    ''' Sends all five fields to spfm_Aturan_Insert and returns True once it runs. A published
    ''' exception leaves the function without a Return, so it yields the Boolean default False.
    ''' </summary>
    Public Overrides Function Insert() As Boolean

        Dim objcmd As New SqlCommand
        objcmd.CommandText = "spfm_Aturan_Insert"
        objcmd.CommandType = CommandType.StoredProcedure
        objcmd.Connection = _mainConnection

        Try
            With objcmd.Parameters
                'Set as Input Parameter from Class Property
                .Add(New SqlParameter("@kdAturan", SqlDbType.VarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdAturan))
                .Add(New SqlParameter("@nmAturan", SqlDbType.VarChar, 30, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nmAturan))
                .Add(New SqlParameter("@ketAturan", SqlDbType.VarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _ketAturan))
                ' Declared DateTime with precision 23 and marked nullable, since _lupdate may
                ' still be the default null SqlDateTime.
                .Add(New SqlParameter("@lupdate", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 0, "", DataRowVersion.Proposed, _lupdate))
                .Add(New SqlParameter("@updater", SqlDbType.VarChar, 15, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _updater))
            End With

            'Execute query
            _mainConnection.Open()
            objcmd.ExecuteNonQuery()

            Return True

        Catch ex As Exception
            'manage exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            objcmd.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Sends the same five parameters as Insert to spfm_Aturan_Update, with the same True/False
    ''' result.
    ''' </summary>
    Public Overrides Function Update() As Boolean

        Dim objcmd As New SqlCommand
        objcmd.CommandText = "spfm_Aturan_Update"
        objcmd.CommandType = CommandType.StoredProcedure
        objcmd.Connection = _mainConnection

        Try
            With objcmd.Parameters
                'Set as Input Parameter from Class Property
                .Add(New SqlParameter("@kdAturan", SqlDbType.VarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdAturan))
                .Add(New SqlParameter("@nmAturan", SqlDbType.VarChar, 30, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nmAturan))
                .Add(New SqlParameter("@ketAturan", SqlDbType.VarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _ketAturan))
                .Add(New SqlParameter("@lupdate", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 0, "", DataRowVersion.Proposed, _lupdate))
                .Add(New SqlParameter("@updater", SqlDbType.VarChar, 15, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _updater))
            End With

            'Execute query
            _mainConnection.Open()
            objcmd.ExecuteNonQuery()

            Return True

        Catch ex As Exception
            'manage exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            objcmd.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Passes the three text fields, without lupdate or updater, to spfm_Aturan_Delete. Any of the
    ''' three left unassigned goes out as NULL, and the result is True or False as in Insert.
    ''' </summary>
    Public Overrides Function Delete() As Boolean

        Dim objcmd As New SqlCommand
        objcmd.CommandText = "spfm_Aturan_Delete"
        objcmd.CommandType = CommandType.StoredProcedure
        objcmd.Connection = _mainConnection

        Try
            With objcmd.Parameters
                'Set as Input Parameter from Class Property
                .Add(New SqlParameter("@kdAturan", SqlDbType.VarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdAturan))
                .Add(New SqlParameter("@nmAturan", SqlDbType.VarChar, 30, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nmAturan))
                .Add(New SqlParameter("@ketAturan", SqlDbType.VarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _ketAturan))
            End With

            'Execute query
            _mainConnection.Open()
            objcmd.ExecuteNonQuery()

            Return True

        Catch ex As Exception
            'manage exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            objcmd.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Reads every row spfm_Aturan_SelectAll returns into a table named fm_aturan. No field is read
    ''' or changed, and a failure returns Nothing because the Catch has no Return.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable

        Dim objcmd As New SqlCommand
        objcmd.CommandText = "spfm_Aturan_SelectAll"
        objcmd.CommandType = CommandType.StoredProcedure

        Dim dt As New DataTable("fm_aturan")
        Dim objadapt As New SqlDataAdapter(objcmd)
        objcmd.Connection = _mainConnection

        Try
            _mainConnection.Open()
            objadapt.Fill(dt)

            Return dt
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            objcmd.Dispose()
            objadapt.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Loads the row of the current kdAturan into the fields. Returns the table, empty when no row
    ''' matches, or Nothing when an error was published.
    ''' </summary>
    Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        ' The lookup uses _kdAturan alone, so kdAturan has to be set first; an unassigned code is
        ' sent as NULL.
        Dim table As DataTable = ExecuteTable("spfm_Aturan_SelectOne", New SqlParameter("@kdAturan", SqlDbType.VarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdAturan))
        ' Both checks matter: a Nothing table and a zero-row table each leave every field exactly
        ' as it was.
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            ' Only the first row is copied, even if the procedure returns more than one.
            With table.Rows(0)
                ' Each column is copied only when not DBNull. For example, a row whose ketAturan
                ' is NULL leaves _ketAturan holding its value from before the call. The CStr and
                ' CDate results convert implicitly to SqlString and SqlDateTime.
                If Not IsDBNull(.Item("kdAturan")) Then _kdAturan = CStr(.Item("kdAturan"))
                If Not IsDBNull(.Item("nmAturan")) Then _nmAturan = CStr(.Item("nmAturan"))
                If Not IsDBNull(.Item("ketAturan")) Then _ketAturan = CStr(.Item("ketAturan"))
                If Not IsDBNull(.Item("lupdate")) Then _lupdate = CDate(.Item("lupdate"))
                If Not IsDBNull(.Item("updater")) Then _updater = CStr(.Item("updater"))
            End With
        End If
        Return table
    End Function

    Public Property kdAturan() As SqlString
        Get
            Return _kdAturan
        End Get
        Set(ByVal Value As SqlString)
            ' Null is refused because this code is the key SelectOne looks up by and every write
            ' sends.
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("kdAturan", "kode aturan can't be NULL")
            End If
            _kdAturan = Value
        End Set
    End Property

    Public Property nmAturan() As SqlString
        Get
            Return _nmAturan
        End Get
        Set(ByVal Value As SqlString)
            ' Like kdAturan, this refuses null, while SelectOne simply skips a NULL column so the
            ' field keeps its prior value.
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("nmAturan", "nama aturan can't be NULL")
            End If
            _nmAturan = Value
        End Set
    End Property

    Public Property ketAturan() As SqlString
        Get
            Return _ketAturan
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("ketAturan", "keterangan aturan can't be NULL")
            End If
            _ketAturan = Value
        End Set
    End Property

    Public Property lupdate() As SqlDateTime
        Get
            Return _lupdate
        End Get
        Set(ByVal Value As SqlDateTime)
            ' With no null check, lupdate can be cleared to null, which Insert and Update pass
            ' through their nullable @lupdate parameter.
            _lupdate = Value
        End Set
    End Property

    Public Property updater() As SqlString
        Get
            Return _updater
        End Get
        Set(ByVal Value As SqlString)
            _updater = Value
        End Set
    End Property

End Class
End Namespace
