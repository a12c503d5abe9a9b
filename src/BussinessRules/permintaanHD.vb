' Holds one request header row in memory and moves it to and from the database. The fields are set
' through the properties or loaded by SelectOne, then written by Insert and Update, removed by
' Delete, or used by UpdateStatusPosting and the number generator. Every database method opens the
' shared _mainConnection, runs one stored procedure and closes the connection in Finally. On
' failure the exception is published and the method falls through to its default result: False, or
' Nothing. So nominta must be set, or loaded, before calling any method that works on a single
' row.
Option Strict Off
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.Common
Imports System.Text

Namespace BussinessRules
Public Class permintaanHD
    Inherits BRInteractionBase

#Region " Private Instance Fields "
    ''' <summary>
    ''' These are SqlTypes structures, so a field that is never set stays Null. A Null value reaches
    ''' the stored procedure as a database NULL rather than raising an error here.
    ''' </summary>
    Private _nominta As SqlString
    Private _kdgudang As SqlString
    Private _kdlokasi As SqlString
    Private _keterangan as sqlString
    Private _updater As SqlString
    Private _jamminta As SqlString
    Private _tglminta As SqlDateTime
    Private _lupdate1 As SqlDateTime
    Private _posting as SqlBoolean

#End Region

#Region "Constructors"
    Public Sub New()
        'Default constructor 
    End Sub

    ''' <summary>
    ''' Stores the connection string on the inherited ConnectionString property. The default
    ''' constructor leaves it to be set later.
    ''' </summary>
    Public Sub New(ByVal strConnectionString As String)
        ConnectionString = strConnectionString
    End Sub


#End Region

#Region "Class Method "
    ''' <summary>
    ''' Sends all nine fields to the insert procedure. Returns True only after ExecuteNonQuery
    ''' completes. If anything throws, Return is never reached, so the function yields the VB
    ''' default of False after the exception is published.
    ''' </summary>
    Public Overrides Function Insert() As Boolean
        Dim objCommand As New SqlCommand
        objCommand.CommandText = "spfm_PermintaanHD_Insert"
        objCommand.CommandType = CommandType.StoredProcedure
        objCommand.Connection = _mainConnection
        Try
            Dim parameter As SqlParameter
            With objCommand.Parameters
                ' The long SqlParameter overload takes type, size, direction, nullability,
                ' precision, scale, source column, row version and value. For a stored-procedure
                ' input only the name, type, size and value take effect. The other arguments
                ' matter only when the parameter is bound to a DataRow.
                parameter = New SqlParameter("@nominta", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nominta)
                .Add(parameter)
                ' DateTime uses precision 23 and scale 3, matching SQL Server datetime, which
                ' stores milliseconds in 3.33 ms steps.
                parameter = New SqlParameter("@tglminta", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tglminta)
                .Add(parameter)
                parameter = New SqlParameter("@jamminta", SqlDbType.VarChar, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _jamminta)
                .Add(parameter)
                parameter = New SqlParameter("@kdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang)
                .Add(parameter)
                parameter = New SqlParameter("@kdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi)
                .Add(parameter)
                parameter = New SqlParameter("@lupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _lupdate1)
                .Add(parameter)
                parameter = New SqlParameter("@updater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater)
                .Add(parameter)
                parameter = New SqlParameter("@posting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _posting)
                .Add(parameter)
                ' Unlike the others, this parameter gets its type from the SqlString value, so its
                ' type and size follow the text rather than a fixed column length.
                parameter = New SqlParameter("@keterangan", _keterangan)
                .Add(parameter)
            End With
            ' The connection opens only after every parameter is built, so a bad parameter fails
            ' before any round trip. Close in Finally is harmless on a connection that never
            ' opened.
            _mainConnection.Open()
            objCommand.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            objCommand.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Sends the same nine parameters in the same order as Insert. Which columns the procedure
    ''' changes, and how it finds the row, is decided inside the procedure. It has the same
    ''' True-or-False contract as Insert.
    ''' </summary>
    Public Overrides Function Update() As Boolean
        Dim objCommand As New SqlCommand
        objCommand.CommandText = "spfm_PermintaanHD_Update"
        objCommand.CommandType = CommandType.StoredProcedure
        objCommand.Connection = _mainConnection
        Try
            Dim parameter As SqlParameter
            With objCommand.Parameters
                parameter = New SqlParameter("@nominta", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nominta)
                .Add(parameter)
                parameter = New SqlParameter("@tglminta", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tglminta)
                .Add(parameter)
                parameter = New SqlParameter("@jamminta", SqlDbType.VarChar, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _jamminta)
                .Add(parameter)
                parameter = New SqlParameter("@kdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang)
                .Add(parameter)
                parameter = New SqlParameter("@kdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi)
                .Add(parameter)
                parameter = New SqlParameter("@lupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _lupdate1)
                .Add(parameter)
                parameter = New SqlParameter("@updater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater)
                .Add(parameter)
                parameter = New SqlParameter("@posting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _posting)
                .Add(parameter)
                parameter = New SqlParameter("@keterangan", _keterangan)
                .Add(parameter)
            End With
            _mainConnection.Open()
            objCommand.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            objCommand.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Only the key is sent. The other fields are ignored, so setting nominta alone is enough to
    ''' delete.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        Dim objCommand As New SqlCommand
        objCommand.CommandText = "spfm_PermintaanHD_Delete"
        objCommand.CommandType = CommandType.StoredProcedure
        objCommand.Connection = _mainConnection
        Try
            objCommand.Parameters.Add(New SqlParameter("@nominta", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nominta))
            _mainConnection.Open()
            objCommand.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            objCommand.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Fills a new table named fm_hdminta with every row the procedure returns. The Return inside
    ''' Try still runs Finally first, so the connection is closed before the caller gets the table.
    ''' On error the result is Nothing, not an empty table.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable
        Dim sqlcmd As New SqlCommand
        sqlcmd.CommandText = "spfm_PermintaanHD_SelectAll"
        sqlcmd.CommandType = CommandType.StoredProcedure
        Dim fm_hdminta As New DataTable("fm_hdminta")
        Dim dataAdapter As New SqlDataAdapter(sqlcmd)
        sqlcmd.Connection = _mainConnection
        Try
            _mainConnection.Open()
            dataAdapter.Fill(fm_hdminta)
            Return fm_hdminta
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            sqlcmd.Dispose()
            dataAdapter.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Loads the row of the current nominta into the fields. Returns the table, empty when no row
    ''' matches, or Nothing when an error was published.
    ''' </summary>
    Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        ' The query and connection handling are left to the inherited ExecuteTable. This method
        ' only supplies the key and copies the first row back into the fields.
        Dim table As DataTable = ExecuteTable("spfm_PermintaanHD_SelectOne", New SqlParameter("@nominta", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nominta))
        ' Only the first row is read, so if the procedure returned duplicates the extra rows are
        ' ignored.
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            With table.Rows(0)
                ' Fields are written directly, bypassing the property setters and their Null
                ' checks. A DBNull column leaves the field's previous value untouched, so values
                ' from an earlier load or set can survive.
                If Not IsDBNull(.Item("nominta")) Then _nominta = CStr(.Item("nominta"))
                If Not IsDBNull(.Item("tglminta")) Then _tglminta = CDate(.Item("tglminta"))
                If Not IsDBNull(.Item("jamminta")) Then _jamminta = CStr(.Item("jamminta"))
                If Not IsDBNull(.Item("kdgudang")) Then _kdgudang = CStr(.Item("kdgudang"))
                If Not IsDBNull(.Item("kdlokasi")) Then _kdlokasi = CStr(.Item("kdlokasi"))
                If Not IsDBNull(.Item("lupdate1")) Then _lupdate1 = CDate(.Item("lupdate1"))
                If Not IsDBNull(.Item("updater")) Then _updater = CStr(.Item("updater"))
                If Not IsDBNull(.Item("posting")) Then _posting = CBool(.Item("posting"))
                If Not IsDBNull(.Item("keterangan")) Then _keterangan = CStr(.Item("keterangan"))
            End With
        End If
        Return table
    End Function

    Public Function UpdateStatusPosting() As Boolean
        Dim sqlCmd As New SqlCommand
        Dim strSql As New StringBuilder
        sqlCmd.CommandText = "spfm_PermintaanDT_UpdatePosting"
        sqlCmd.CommandType = CommandType.StoredProcedure
        sqlCmd.Connection = _mainConnection
        Try
            With sqlCmd.Parameters
                .Add(New SqlParameter("@snominta", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nominta))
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
    ''' The next request number for tglTrans, the same as Me(tglTrans).
    ''' </summary>
    Public Function SNoPermintaan(ByVal tglTrans As DateTime) As SqlString
        ' Is a named wrapper, so callers that cannot use the default indexer syntax get the same
        ' number.
        Return NewTransactionNumber(tglTrans)
    End Function

    ''' <summary>
    ''' Builds the next number as "PR", then the two-digit year of tglTrans, then a six-digit
    ''' counter. The counter is one more than the last six characters of the maximum number the
    ''' procedure returns for that date. It is read-only and computed fresh on each access, so two
    ''' callers reading before either inserts receive the same number.
    ''' </summary>
    Default Public ReadOnly Property NewTransactionNumber(ByVal tglTrans As DateTime) As SqlString
        Get
            Dim sqlCmd As New SqlCommand
            Dim strValue As String
            Dim strMaxID As String
            Dim strSql As New StringBuilder

            sqlCmd.CommandText = "spfm_PermintaanHD_GetMaxNoMinta"
            sqlCmd.CommandType = CommandType.StoredProcedure

            Dim fm_hdpesan As New DataTable("fm_hdpesan")
            Dim dap As New SqlDataAdapter(sqlCmd)

            sqlCmd.Connection = _mainConnection

            Try
                sqlCmd.Parameters.Add(New SqlParameter("@datgltrans", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, tglTrans))
                _mainConnection.Open()
                dap.Fill(fm_hdpesan)
                If fm_hdpesan.Rows.Count > 0 Then
                    ' Option Strict Off lets the Object cell be assigned to a String without an
                    ' explicit conversion.
                    strMaxID = fm_hdpesan.Rows(0)("noMintaMax")
                    If Len(Trim(strMaxID)) > 0 Then
                        ' Example: a max of "PR24000123" with a 2024 date gives Right 6 =
                        ' "000123", then 123 + 1 = 124, formatted "000124", giving "PR24000124".
                        ' Non-digit characters make CInt throw, which is published and yields
                        ' Nothing. At 999999 the next counter formats as seven digits, giving an
                        ' 11-character number.
                        strValue = "PR" & Format(tglTrans, "yy") & Format(CInt(Microsoft.VisualBasic.Right(strMaxID.Trim, 6)) + 1, "0#####")
                    Else
                        ' An empty or blank max means no earlier number exists, so the counter
                        ' starts at 1. For a 2024 date that gives "PR24000001".
                        strValue = "PR" & Format(tglTrans, "yy") & Format(1, "0#####")
                    End If

                    Return New SqlString(strValue)
                End If
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                sqlCmd.Dispose()
                dap.Dispose()
            End Try
            ' Reached when the procedure returns no row or an exception was published. Nothing
            ' becomes the default SqlString, which is Null.
            Return Nothing
        End Get

    End Property



#End Region

#Region "Class Property Declarations "
    ''' <summary>
    ''' Each setter from here rejects a Null value with ArgumentOutOfRangeException, except
    ''' keterangan and posting. Non-null values are stored without checking length or format, so
    ''' oversize text is only caught by the database.
    ''' </summary>
    Public Property nominta() As SqlString
        Get
            Return _nominta
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("nominta", "nominta can't be NULL")
            Else
                _nominta = Value
            End If
        End Set
    End Property

    Public Property tglminta() As SqlDateTime
        Get
            Return _tglminta
        End Get
        Set(ByVal Value As SqlDateTime)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("tglminta", "tglminta can't be NULL")
            Else
                _tglminta = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The property is named Jamminta, but the field and column are jamminta. VB is
    ''' case-insensitive, so both spellings reach it.
    ''' </summary>
    Public Property Jamminta() As SqlString
        Get
            Return _jamminta
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Jamminta", "Jamminta can't be NULL")
            Else
                _jamminta = Value
            End If
        End Set
    End Property

    Public Property kdgudang() As SqlString
        Get
            Return _kdgudang
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("kdgudang", "kdgudang can't be NULL")
            Else
                _kdgudang = Value
            End If
        End Set
    End Property

    Public Property kdlokasi() As SqlString
        Get
            Return _kdlokasi
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("kdlokasi", "kdlokasi can't be NULL")
            Else
                _kdlokasi = Value
            End If
        End Set
    End Property

    Public Property keterangan() As SqlString
        Get
            Return _keterangan
        End Get
        Set(ByVal Value As SqlString)
            _keterangan = Value
        End Set
    End Property

    
    Public Property lupdate1() As SqlDateTime
        Get
            Return _lupdate1
        End Get
        Set(ByVal Value As SqlDateTime)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("lupdate1", "lupdate1 can't be NULL")
            Else
                _lupdate1 = Value
            End If
        End Set
    End Property

  
    Public Property updater() As SqlString
        Get
            Return _updater
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("updater", "updater can't be NULL")
            Else
                _updater = Value
            End If
        End Set
    End Property

     ''' <summary>
     ''' Accepts Null as well. A Null flag is sent to the procedures as a database NULL, not as
     ''' False.
     ''' </summary>
     Public Property posting() As SqlBoolean
        Get
            Return _posting
        End Get
        Set(ByVal Value As SqlBoolean)
           _posting = Value
        End Set
    End Property
#End Region
End Class
End Namespace
