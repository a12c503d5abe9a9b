' Maps one markupHD record, a key in _kdmarkup and a name in _nmmarkup, to SQL Server through the
' spfm_MarkUpHD stored procedures. Callers set Kdmarkup, plus Nmmarkup for writes, before Insert,
' Update, Delete or SelectOne. SelectOne copies the matched row back into the two fields, while
' SelectAll ignores them. Each method opens the base connection and closes it in Finally. After a
' published error, Insert, Update and Delete return False and SelectAll returns Nothing.
Imports DRAVANIX.Common
Imports DRAVANIX.SystemFrameWork
Imports DRAVANIX.Common.Classes.Math
Namespace BussinessRules
Public Class markupHD
    Inherits BRInteractionBase


    ''' <summary>
    ''' Both fields start as SQL Null and their setters refuse Null, so Null is sent only for a
    ''' field that was never set.
    ''' </summary>
    Private _nmmarkup As SqlTypes.SqlString
    Private _kdmarkup As SqlTypes.SqlString



#Region "Public Constructors"

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' The base parameterless constructor runs implicitly before ConnectionString is assigned,
    ''' matching the state of the other constructor.
    ''' </summary>
    Public Sub New(ByVal strConnectionString As String)
        ConnectionString = strConnectionString
    End Sub

#End Region


#Region "Overrides Functions"
    ''' <summary>
    ''' Sends the key as Char(10) and the name as NVarChar(50). Any rejection by
    ''' spfm_MarkUpHD_Insert surfaces as an exception that is published, and the function then
    ''' returns False.
    ''' </summary>
    Public Overrides Function Insert() As Boolean
        Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
        cmdToExecute.CommandText = "spfm_MarkUpHD_Insert"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute.Connection = _mainConnection
        Try
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@skdmarkup", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdmarkup))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@snmmarkup", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nmmarkup))
            _mainConnection.Open()
            cmdToExecute.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            Call ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Uses the same parameter list as Insert, so the name is written as currently held, including
    ''' Null if Nmmarkup was never set.
    ''' </summary>
    Public Overrides Function Update() As Boolean
        Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand

        cmdToExecute.CommandText = "spfm_MarkUpHD_Update"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute.Connection = _mainConnection
        Try

            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@skdmarkup", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdmarkup))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@snmmarkup", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nmmarkup))
            _mainConnection.Open()
            cmdToExecute.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            Call ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Sends only the key. The affected-row count from ExecuteNonQuery is discarded, so True does
    ''' not show whether a row matched.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
        cmdToExecute.CommandText = "spfm_MarkUpHD_Delete"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute.Connection = _mainConnection
        Try
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@skdmarkup", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdmarkup))
            _mainConnection.Open()
            cmdToExecute.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            Call ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()

            cmdToExecute.Dispose()

        End Try
    End Function

    ''' <summary>
    ''' Returns every row from spfm_MarkUpHD_SelectAll in a table named fm_markuphd without reading
    ''' or changing the fields. The adapter already holds cmdToExecute, so the Connection assigned
    ''' afterwards is the one Fill uses.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable
        Dim datAdapter As SqlClient.SqlDataAdapter
        Dim ds As DataTable
        Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
        cmdToExecute.CommandText = "spfm_MarkUpHD_SelectAll"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        ds = New DataTable("fm_markuphd")
        datAdapter = New SqlClient.SqlDataAdapter(cmdToExecute)
        cmdToExecute.Connection = _mainConnection
        Try
            _mainConnection.Open()
            datAdapter.Fill(ds)
            Return ds
        Catch ex As Exception
            Call ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
            datAdapter.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Loads the row of the current Kdmarkup into the fields. Returns the table, empty when no row
    ''' matches, or Nothing when an error was published.
    ''' </summary>
    Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        ' Passes the key as Char(10), the same form Insert, Update and Delete use.
        Dim table As DataTable = ExecuteTable("spfm_MarkUpHD_SelectOne", New SqlClient.SqlParameter("@skdmarkup", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdmarkup))
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            With table.Rows(0)
                ' A DBNull column leaves its field unchanged. For example, if the row's nmmarkup
                ' is DBNull, Nmmarkup keeps whatever it held before the call.
                If Not IsDBNull(.Item("kdmarkup")) Then _kdmarkup = CStr(.Item("kdmarkup"))
                If Not IsDBNull(.Item("nmmarkup")) Then _nmmarkup = CStr(.Item("nmmarkup"))
            End With
        End If
        Return table
    End Function


#End Region

#Region "Class Property Declarations"
    Public Property Kdmarkup() As SqlTypes.SqlString
        Get
            Return _kdmarkup
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            ' Kdmarkup and Nmmarkup throw ArgumentOutOfRangeException on Null and leave the field
            ' unchanged.
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Kdmarkup", "Kdmarkup can't be NULL")
            Else
                _kdmarkup = Value
            End If
        End Set
    End Property

    Public Property Nmmarkup() As SqlTypes.SqlString
        Get
            Return _nmmarkup
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Nmmarkup", "Nmmarkup can't be NULL")
            Else
                _nmmarkup = Value
            End If
        End Set
    End Property


#End Region

End Class
End Namespace
