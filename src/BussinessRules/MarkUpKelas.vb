' Maps one MarkUpKelas record, held in _kdkelas, _nmkelas, _aktif and _markup, to and from SQL
' Server through the spfm_MarkUpKelas stored procedures. Callers fill the fields through the
' properties before a data method runs. Insert and Update send all four fields, Delete sends only
' _kdkelas, and SelectOne reads the matching row back into the fields. Each data method opens the
' base connection itself and closes it in Finally, so calls can follow one another on one
' instance. A caught exception goes to ExceptionManager.Publish and the method ends without a
' Return, yielding False or Nothing.
Imports DRAVANIX.Common
Imports DRAVANIX.SystemFrameWork
Imports DRAVANIX.Common.Classes.Math
Namespace BussinessRules
Public Class MarkUpKelas
    Inherits BRInteractionBase


    ''' <summary>
    ''' Every field starts as SQL Null. The setters reject Null for all fields except _aktif, so a
    ''' Null reaching the database comes from a field never set or from Aktif.
    ''' </summary>
    Private _nmkelas As SqlTypes.SqlString
    Private _kdkelas As SqlTypes.SqlString
    Private _aktif As SqlTypes.SqlBoolean
    Private _markup As SqlTypes.SqlDouble

#Region "Public Constructors"

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' VB runs the base parameterless constructor implicitly before this assignment, so both
    ''' constructors start from the same base state.
    ''' </summary>
    Public Sub New(ByVal strConnectionString As String)
        ConnectionString = strConnectionString
    End Sub

#End Region


#Region "Overrides Functions"
    ''' <summary>
    ''' Returns True once ExecuteNonQuery completes, and the Finally block still closes the
    ''' connection and disposes the command after that Return. When an exception is caught, the
    ''' function falls off its end and returns False.
    ''' </summary>
    Public Overrides Function Insert() As Boolean
        Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
        cmdToExecute.CommandText = "spfm_MarkUpKelas_Insert"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute.Connection = _mainConnection
        Try
            ' The last constructor argument is the value. A Null SqlString, SqlBoolean or
            ' SqlDouble field reaches the stored procedure as DBNull.
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@skdkelas", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdkelas))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@snmkelas", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nmkelas))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@baktif", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _aktif))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@fmarkup", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _markup))
            ' The connection opens only after the parameters are built and is closed in Finally,
            ' so it stays open for this single call only.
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
    ''' Uses the same four parameters as Insert, so the values are written exactly as the fields
    ''' hold them now, including Null for a field never set.
    ''' </summary>
    Public Overrides Function Update() As Boolean
        Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand

        cmdToExecute.CommandText = "spfm_MarkUpKelas_Update"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute.Connection = _mainConnection
        Try

            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@skdkelas", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdkelas))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@snmkelas", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nmkelas))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@baktif", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _aktif))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@fmarkup", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _markup))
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
    ''' Needs only _kdkelas. The affected-row count from ExecuteNonQuery is discarded, so True means
    ''' the call ran, not that a row matched.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
        cmdToExecute.CommandText = "spfm_MarkUpKelas_Delete"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute.Connection = _mainConnection
        Try
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@skdkelas", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdkelas))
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
    ''' Fills a new table from spfm_MarkUpKelas_SelectAll without reading or changing the fields.
    ''' The adapter keeps a reference to cmdToExecute, so assigning Connection after creating the
    ''' adapter still takes effect. The connection is opened before Fill, so Fill leaves it open and
    ''' Finally closes it.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable
        Dim datAdapter As SqlClient.SqlDataAdapter
        Dim ds As DataTable
        Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
        cmdToExecute.CommandText = "spfm_MarkUpKelas_SelectAll"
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
    ''' Loads the row of the current KdKelas into the fields. Returns the table, empty when no row
    ''' matches, or Nothing when an error was published.
    ''' </summary>
    Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        Dim table As DataTable = ExecuteTable("spfm_MarkUpKelas_SelectOne", New SqlClient.SqlParameter("@skdkelas", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdkelas))
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            With table.Rows(0)
                ' A column is copied only when it is not DBNull, so a DBNull column keeps the
                ' field's earlier value. For example, if NmKelas was set to "A" and the row's
                ' nmkelas is DBNull, _nmkelas stays "A". The CStr, CBool and CDbl results widen
                ' implicitly to the Sql types.
                If Not IsDBNull(.Item("kdkelas")) Then _kdkelas = CStr(.Item("kdkelas"))
                If Not IsDBNull(.Item("nmkelas")) Then _nmkelas = CStr(.Item("nmkelas"))
                If Not IsDBNull(.Item("aktif")) Then _aktif = CBool(.Item("aktif"))
                If Not IsDBNull(.Item("markup")) Then _markup = CDbl(.Item("markup"))
            End With
        End If
        Return table
    End Function


#End Region

#Region "Class Property Declarations"
    Public Property KdKelas() As SqlTypes.SqlString
        Get
            Return _kdkelas
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            ' KdKelas, NmKelas and MarkUp refuse Null with ArgumentOutOfRangeException, and the
            ' field is left unchanged when they do.
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("kdkelas", "kdkelas can't be NULL")
            Else
                _kdkelas = Value
            End If
        End Set
    End Property

    Public Property NmKelas() As SqlTypes.SqlString
        Get
            Return _nmkelas
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("NmKelas", "NmKelas can't be NULL")
            Else
                _nmkelas = Value
            End If
        End Set
    End Property
    Public Property Aktif() As SqlTypes.SqlBoolean
        Get
            Return _aktif
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            ' This setter has no Null check, so Aktif can be set back to Null; Insert and Update
            ' then send @baktif as DBNull.
            _aktif = Value
        End Set
    End Property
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
