' Keeps one record in four SqlTypes fields, keyed by a 5-character kdruang, and moves it to and
' from SQL Server through the spfm_ruang stored procedures. Insert and Update send all four
' fields, Delete sends only kdruang, and SelectOne reloads the fields from the row with the
' current kdruang. Each call opens _mainConnection, runs one command and closes it in Finally.
' Exceptions are published, so failures show up as False or Nothing rather than as thrown errors.
Imports System.Data.SqlClient
Imports DRAVANIX.Common

Namespace BussinessRules
Public Class ruang
    Inherits BRInteractionBase

#Region "DAO"
    ''' <summary>
    ''' Fields start as Null SqlTypes values. Aktif can stay Null because its setter has no check,
    ''' and a Null field is passed to the procedures as NULL.
    ''' </summary>
    Private _aktif As SqlTypes.SqlBoolean
    Private _kdruang As SqlTypes.SqlString
    Private _nmruang As SqlTypes.SqlString
    Private _markup As SqlTypes.SqlDouble

#End Region

#Region "Constructor"

    Sub New()
    End Sub

    Sub New(ByVal strConnectionString As String)
        Me.ConnectionString = strConnectionString
    End Sub

#End Region

#Region "Method Insert, Update, Delete, SelectAll, Clear"

    ''' <summary>
    ''' Sends all four fields. A name longer than 30 characters is cut to 30 by SqlClient because of
    ''' the Char size. Returns True after the procedure runs, and False once an exception has been
    ''' published.
    ''' </summary>
    Public Overrides Function Insert() As Boolean
        Dim cmd As SqlCommand = New SqlCommand
        cmd.CommandText = "spfm_ruang_Insert"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = _mainConnection

        Try
            cmd.Parameters.Add(New SqlParameter("@kdruang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdruang))
            cmd.Parameters.Add(New SqlParameter("@nmruang", SqlDbType.Char, 30, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _nmruang))
            cmd.Parameters.Add(New SqlParameter("@aktif", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, String.Empty, DataRowVersion.Proposed, _aktif))
            cmd.Parameters.Add(New SqlParameter("@markup", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _markup))

            ' Opening here requires the connection to be closed on entry; if it is already open,
            ' Open throws and the call returns False.
            _mainConnection.Open()
            cmd.ExecuteNonQuery()
            Return True

        Catch ex As Exception
            Common.ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmd.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Takes the same four parameters in the same order as Insert. kdruang is the value that Delete
    ''' and SelectOne use as the key, and the procedure decides what it updates.
    ''' </summary>
    Public Overrides Function Update() As Boolean
        Dim cmd As SqlCommand = New SqlCommand
        cmd.CommandText = "spfm_ruang_Update"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = _mainConnection

        Try
            cmd.Parameters.Add(New SqlParameter("@kdruang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdruang))
            cmd.Parameters.Add(New SqlParameter("@nmruang", SqlDbType.Char, 30, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _nmruang))
            cmd.Parameters.Add(New SqlParameter("@aktif", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, String.Empty, DataRowVersion.Proposed, _aktif))
            cmd.Parameters.Add(New SqlParameter("@markup", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _markup))

            _mainConnection.Open()
            cmd.ExecuteNonQuery()
            Return True

        Catch ex As Exception
            Common.ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmd.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' True means only that the procedure ran without error; the number of affected rows is not
    ''' checked.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        Dim cmd As SqlCommand = New SqlCommand
        cmd.CommandText = "spfm_ruang_Delete"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = _mainConnection

        Try
            cmd.Parameters.Add(New SqlParameter("@kdruang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdruang))
            _mainConnection.Open()
            cmd.ExecuteNonQuery()
            Return True

        Catch ex As Exception
            Common.ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmd.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Returns every row the procedure yields in a table labelled ri_ruang. The result is Nothing
    ''' when Open or Fill throws, because SelectAll is assigned only after Fill.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable

        Dim cmd As SqlCommand = New SqlCommand
        cmd.CommandText = "spfm_ruang_SelectAll"
        cmd.CommandType = CommandType.StoredProcedure
        Dim dt As DataTable = New DataTable("ri_ruang")
        Dim da As SqlDataAdapter = New SqlDataAdapter(cmd)
        cmd.Connection = _mainConnection

        Try

            _mainConnection.Open()
            da.Fill(dt)
            SelectAll = dt

        Catch ex As Exception
            Common.ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmd.Dispose()
            da.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Loads the row of the current kdruang into the fields. Returns the table, empty when no row
    ''' matches, or Nothing when an error was published.
    ''' </summary>
    Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        ' kdruang must be set first. A DBNull column keeps the field's previous value, and only
        ' the first row is read.
        Dim table As DataTable = ExecuteTable("spfm_ruang_SelectOne", New SqlParameter("@kdruang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdruang))
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            With table.Rows(0)
                If Not IsDBNull(.Item("kdruang")) Then _kdruang = CStr(.Item("kdruang"))
                If Not IsDBNull(.Item("nmruang")) Then _nmruang = CStr(.Item("nmruang"))
                If Not IsDBNull(.Item("aktif")) Then _aktif = CBool(.Item("aktif"))
                If Not IsDBNull(.Item("markup")) Then _markup = CDbl(.Item("markup"))
            End With
        End If
        Return table
    End Function

#End Region

#Region "ReadOnly Properties"


#End Region

#Region "List Of Properties"

    ''' <summary>
    ''' Null is refused because kdruang is the key for Delete and SelectOne; a value longer than 5
    ''' characters is only cut when it is sent.
    ''' </summary>
    Public Property kdruang() As SqlTypes.SqlString
        Get
            Return _kdruang
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("kdruang", "kdruang can't be NULL")
            Else
                _kdruang = Value
            End If
        End Set
    End Property

    Public Property nmruang() As SqlTypes.SqlString
        Get
            Return _nmruang
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("nmruang", "nmruang can't be NULL")
            Else
                _nmruang = Value
            End If
        End Set
    End Property

    Public Property Aktif() As SqlTypes.SqlBoolean
        Get
            Return _aktif
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            _aktif = Value
        End Set
    End Property

    ''' <summary>
    ''' Null is rejected, but zero and negative values pass through unchanged and are sent as a
    ''' float.
    ''' </summary>
    Public Property MarkUp() As SqlTypes.SqlDouble
        Get
            Return _markup
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("MarkUp", "MarkUp can't be NULL")
            Else
                _markup = Value
            End If
        End Set
    End Property

#End Region

End Class
End Namespace
