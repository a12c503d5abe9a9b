' Keeps one record in fields (a five-character code, a name, an active flag and a markup) and
' moves it to and from SQL Server through stored procedures on the inherited _mainConnection.
' Callers set the properties and then call Insert, Update or Delete, or set KdKelas and call
' SelectOne to load the other fields from the matching row. Each data method builds its own
' SqlCommand, opens the shared connection, runs, and closes the connection in Finally, so calls on
' one instance must run one at a time. Errors go to ExceptionManager.Publish and are swallowed, so
' callers see False or Nothing instead of an exception.
Option Strict On
Option Explicit On

Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports DRAVANIX.SystemFrameWork
Imports DRAVANIX.Common
Namespace BussinessRules
Public Class Kelas
    Inherits BRInteractionBase

    ''' <summary>
    ''' These fields start at their SqlTypes default, which is Null. Any field left unset is sent to
    ''' the procedures as a database NULL.
    ''' </summary>
    Dim _aktif As SqlTypes.SqlBoolean
	Dim _kdKelas As SqlTypes.SqlString
	Dim _nmKelas As SqlTypes.SqlString
    Dim _markup As SqlTypes.SqlDouble

#Region "Constructor"

	Public Sub New()
		MyBase.New()
	End Sub

	''' <summary>
	''' The base parameterless constructor still runs implicitly before the connection string is
	''' assigned to the inherited property.
	''' </summary>
	Public Sub New(ByVal strConnectionString As String)
		ConnectionString = strConnectionString
	End Sub

#End Region

#Region "Method Insert,Update,Delete,..."

    ''' <summary>
    ''' Sends all four fields to the insert procedure. It returns True once ExecuteNonQuery
    ''' finishes. If any step throws, the Catch publishes the error and control falls out of the
    ''' function, so it returns the Boolean default, False.
    ''' </summary>
    Public Overrides Function Insert() As Boolean

        ' create object command, dengan memberikan informasi nama stored procedure
        Dim cmdToExecute As SqlCommand = New SqlCommand()
        cmdToExecute.CommandText = "spfm_Kelas_Insert"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute.Connection = _mainConnection

        Try

            ' The constructor arguments are name, type, size, direction, nullable, precision,
            ' scale, source column, row version and value. The source column and row version
            ' matter only to data adapters, not to this direct call.
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@skdKelas", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdKelas))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@snmKelas", SqlDbType.Char, 25, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nmKelas))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@baktif", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _aktif))
            ' The markup goes as a float of size 8. A Null markup can only come from a field that
            ' was never set, because the MarkUp setter rejects Null.
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@fmarkup", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _markup))

            ' open connection
            _mainConnection.Open()

            ' execute query
            cmdToExecute.ExecuteNonQuery()

            ' A Return inside Try still runs Finally, so the connection is closed before the
            ' caller receives True.
            Return True

        Catch exp As Exception
            ExceptionManager.Publish(exp)
        Finally
            ' Close runs on both success and failure, including when Open itself threw, so the
            ' shared connection is left closed for the next call.
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Sends the same four parameters as Insert to the update procedure. Any field that was neither
    ''' set nor loaded beforehand goes as NULL.
    ''' </summary>
    Public Overrides Function Update() As Boolean

        ' create object command, dengan memberikan informasi nama stored procedure
        Dim cmdToExecute As SqlCommand = New SqlCommand()
        cmdToExecute.CommandText = "spfm_Kelas_Update"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute.Connection = _mainConnection

        Try

            ' parameter @inputan
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@skdKelas", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdKelas))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@snmKelas", SqlDbType.Char, 25, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nmKelas))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@baktif", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _aktif))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@fmarkup", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _markup))

            ' open connection
            _mainConnection.Open()

            ' execute query
            cmdToExecute.ExecuteNonQuery()

            Return True

        Catch exp As Exception
            ExceptionManager.Publish(exp)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Only the key is sent, so KdKelas is the only field that must be set before this call.
    ''' </summary>
    Public Overrides Function Delete() As Boolean

        ' create object command, dengan memberikan informasi nama stored procedure
        Dim cmdToExecute As SqlCommand = New SqlCommand()
        cmdToExecute.CommandText = "spfm_Kelas_Delete"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute.Connection = _mainConnection

        Try
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@skdKelas", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdKelas))

            _mainConnection.Open()

            ' execute query
            cmdToExecute.ExecuteNonQuery()

            Return True

        Catch exp As Exception
            ExceptionManager.Publish(exp)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Takes no parameters and ignores every field. Fill adds one row per returned record to a new
    ''' table, and after a published error the function returns Nothing.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable

        ' create object command, dengan memberikan informasi nama stored procedure
        Dim cmdToExecute As SqlCommand = New SqlCommand()
        cmdToExecute.CommandText = "spfm_Kelas_SelectAll"
        cmdToExecute.CommandType = CommandType.StoredProcedure

        Dim result As DataTable = New DataTable("fm_gudang")
        ' The adapter keeps this command as its SelectCommand, so Fill uses the connection that is
        ' assigned to the command on the next line.
        Dim da As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
        cmdToExecute.Connection = _mainConnection

        Try
            _mainConnection.Open()

            ' execute query
            da.Fill(result)
            Return result

        Catch exp As Exception
            ExceptionManager.Publish(exp)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
            da.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Loads the row of the current KdKelas into the fields. Returns the table, empty when no row
    ''' matches, or Nothing when an error was published.
    ''' </summary>
    Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        Dim table As DataTable = ExecuteTable("spfm_Kelas_SelectOne", New SqlClient.SqlParameter("@skdKelas", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdKelas))
        ' Only the first row is read. A field whose column is DBNull keeps its previous value; for
        ' example, a DBNull markup leaves a markup set earlier unchanged.
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            With table.Rows(0)
                If Not IsDBNull(.Item("kdKelas")) Then _kdKelas = CStr(.Item("kdKelas"))
                If Not IsDBNull(.Item("nmKelas")) Then _nmKelas = CStr(.Item("nmKelas"))
                ' These direct assignments bypass the property setters, so values loaded here skip
                ' the setters' Null checks.
                If Not IsDBNull(.Item("aktif")) Then _aktif = CBool(.Item("aktif"))
                If Not IsDBNull(.Item("markup")) Then _markup = CDbl(.Item("markup"))
            End With
        End If
        Return table
    End Function

#End Region

#Region "Property"

    ''' <summary>
    ''' KdKelas is the key for SelectOne, Update and Delete. The setter throws
    ''' ArgumentOutOfRangeException on SqlString.Null, so this field can only be Null if it was
    ''' never assigned.
    ''' </summary>
    Public Property KdKelas As SqlTypes.SqlString
        Get
            Return _kdKelas
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("KdKelas", "KdKelas can't be NULL")
            Else
                _kdKelas = Value
            End If
        End Set
    End Property

    Public Property NmKelas As SqlTypes.SqlString
        Get
            Return _nmKelas
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("NmKelas", "NmKelas can't be NULL")
            Else
                _nmKelas = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other properties, Aktif accepts SqlBoolean.Null, which Insert and Update then
    ''' pass on as NULL.
    ''' </summary>
    Public Property Aktif As SqlTypes.SqlBoolean
        Get
            Return _aktif
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            _aktif = Value
        End Set
    End Property

    ''' <summary>
    ''' Rejects Null like KdKelas and NmKelas do. Any other value, including zero or a negative
    ''' number, is stored unchanged.
    ''' </summary>
    Public Property MarkUp As SqlTypes.SqlDouble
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
