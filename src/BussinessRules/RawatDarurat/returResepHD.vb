' Holds one header record in SQL-typed fields and moves it between those fields and the database
' through the spfm_ReturResepRdHd stored procedures. Callers fill the fields through the
' properties, or set Nobukti and call SelectOne to load them, and then call Insert, Update or
' Delete, which send the current field values over the shared _mainConnection. Insert, Update,
' Delete and SelectAll each open that connection themselves and close it in Finally, so it must be
' closed when one of them is entered, since opening an already open SqlConnection throws. Errors
' are published through ExceptionManager rather than thrown, and reach the caller only as a False
' or Nothing result.
Imports System
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports DRAVANIX.Common
Imports DRAVANIX.Medinfras.Common
Namespace BussinessRules.RawatDarurat
Public Class returResepHD
    Inherits BRInteractionBase

#Region "Class Member Declarations"
    ''' <summary>
    ''' Every field starts as its SqlTypes Null value until a setter or SelectOne assigns it, so a
    ''' field that was never set is sent to the procedures as a database null.
    ''' </summary>
    Private _posting, _ppn As SqlTypes.SqlBoolean
    Private _nobukti, _kdgudang, _kdlokasi, _tipe, _buktirsp As SqlTypes.SqlString
    Private _updater As SqlTypes.SqlString
    Private _tgtrans As SqlTypes.SqlDateTime
    Private _lupdate1 As SqlTypes.SqlDateTime
    Private _fppn As SqlTypes.SqlDouble
    ''' <summary>
    ''' These two, together with _ppn and _posting, are the only fields whose property setters
    ''' accept Null; every other setter throws on Null.
    ''' </summary>
    Private _kdalsretur, _kdjenisretur As SqlString

#End Region

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Only the connection string is set here; the base parameterless constructor still runs first,
    ''' as it does for any VB constructor without an explicit MyBase.New call.
    ''' </summary>
    Public Sub New(ByVal strConnectionString As String)
        MyClass.ConnectionString = strConnectionString

    End Sub


    ''' <summary>
    ''' Sends all thirteen fields as input parameters to the insert procedure and returns True once
    ''' it runs without error. If anything throws, the exception is published, Finally still closes
    ''' the connection and disposes the command, and the function falls through to its default
    ''' Boolean result of False.
    ''' </summary>
    Public Overrides Function Insert() As Boolean
        Dim objcommand As New SqlClient.SqlCommand
        With objcommand
            .CommandText = "spfm_ReturResepRdHd_Insert"
            .CommandType = CommandType.StoredProcedure
            .Connection = _mainConnection
            Try
                ' Only each parameter's value is used here; the source column and DataRowVersion
                ' arguments take effect only when a DataAdapter drives the command, which these
                ' commands never are.
                .Parameters.Add(New SqlParameter("@snobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))
                .Parameters.Add(New SqlParameter("@datgtrans", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tgtrans))
                .Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
                .Parameters.Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
                .Parameters.Add(New SqlParameter("@stipe", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _tipe))
                .Parameters.Add(New SqlParameter("@sbuktirsp", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _buktirsp))


                .Parameters.Add(New SqlParameter("@bppn", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _ppn))
                .Parameters.Add(New SqlParameter("@ffppn", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _fppn))
                .Parameters.Add(New SqlParameter("@bposting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _posting))
                .Parameters.Add(New SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _lupdate1))
                .Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))
                .Parameters.Add(New SqlParameter("@kdalsretur", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdalsretur))
                .Parameters.Add(New SqlParameter("@kdjenisretur", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdjenisretur))
                ' The connection is opened only after every parameter is built, so a failure while
                ' building them never leaves it open, and Return True inside Try still runs
                ' Finally before leaving.
                _mainConnection.Open()
                .ExecuteNonQuery()
                Return True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                .Dispose()
            End Try
        End With
    End Function

    ''' <summary>
    ''' Identical to Insert except for the procedure name, so a column added to one parameter list
    ''' has to be added to the other to keep both procedures in step.
    ''' </summary>
    Public Overrides Function Update() As Boolean
        Dim objcommand As New SqlClient.SqlCommand
        With objcommand
            .CommandText = "spfm_ReturResepRdHd_Update"
            .CommandType = CommandType.StoredProcedure
            .Connection = _mainConnection
            Try
                .Parameters.Add(New SqlParameter("@snobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))
                .Parameters.Add(New SqlParameter("@datgtrans", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tgtrans))
                .Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
                .Parameters.Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
                .Parameters.Add(New SqlParameter("@stipe", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _tipe))
                .Parameters.Add(New SqlParameter("@sbuktirsp", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _buktirsp))

                .Parameters.Add(New SqlParameter("@bppn", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _ppn))
                .Parameters.Add(New SqlParameter("@ffppn", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _fppn))
                .Parameters.Add(New SqlParameter("@bposting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _posting))
                .Parameters.Add(New SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _lupdate1))
                .Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))
                .Parameters.Add(New SqlParameter("@kdalsretur", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdalsretur))
                .Parameters.Add(New SqlParameter("@kdjenisretur", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdjenisretur))
                _mainConnection.Open()
                .ExecuteNonQuery()
                Return True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                .Dispose()
            End Try
        End With
    End Function

    ''' <summary>
    ''' Only Nobukti is sent, so it must be set, directly or through SelectOne, before calling; the
    ''' other fields are ignored and keep their values after the delete. Returns False after a
    ''' published error.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        Dim objcommand As New SqlClient.SqlCommand
        With objcommand
            .CommandText = "spfm_ReturResepRdHd_Delete"
            .CommandType = CommandType.StoredProcedure
            .Connection = _mainConnection
            Try
                .Parameters.Add(New SqlParameter("@snobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))
                _mainConnection.Open()
                .ExecuteNonQuery()
                Return True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                .Dispose()
            End Try
        End With
    End Function

    ''' <summary>
    ''' Fills a new table named fm_hdreturrsprd with whatever rows the procedure returns and leaves
    ''' the fields untouched. On error the function falls through to Nothing, the default for a
    ''' reference type.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable
        Dim SqlAdapter As SqlClient.SqlDataAdapter
        Dim objcommand As New SqlClient.SqlCommand
        With objcommand
            .CommandText = "spfm_ReturResepRdHd_SelectAll"
            .CommandType = CommandType.StoredProcedure
            Dim MyTable As New DataTable("fm_hdreturrsprd")
            ' The adapter wraps the same command object, so assigning the connection on the next
            ' line still reaches the adapter's select command.
            SqlAdapter = New SqlClient.SqlDataAdapter(objcommand)
            .Connection = _mainConnection
            Try
                _mainConnection.Open()
                ' Fill leaves a connection in the state it found it, so because it was opened
                ' explicitly it stays open until Finally closes it.
                SqlAdapter.Fill(MyTable)
                Return MyTable
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                .Dispose()
                SqlAdapter.Dispose()
            End Try
        End With
    End Function

    ''' <summary>
    ''' Loads the row of the current Nobukti into the fields. Returns the table, empty when no row
    ''' matches, or Nothing when an error was published.
    ''' </summary>
    Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        ' Only the key parameter is passed, so Nobukti must hold the wanted record number before
        ' the call.
        Dim table As DataTable = ExecuteTable("spfm_ReturResepRdHd_SelectOne", New SqlParameter("@snobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))
        ' Only the first row is copied; when the table is Nothing or empty, every field keeps its
        ' earlier value.
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            With table.Rows(0)
                ' A DBNull column leaves its field unchanged instead of setting it to Null, so a
                ' value loaded for an earlier record remains where the new row holds a null. CStr,
                ' CDate, CBool and CDbl give CLR values that convert implicitly to the matching
                ' SqlTypes field.
                If Not IsDBNull(.Item("nobukti")) Then _nobukti = CStr(.Item("nobukti"))
                If Not IsDBNull(.Item("tgtrans")) Then _tgtrans = CDate(.Item("tgtrans"))
                If Not IsDBNull(.Item("kdgudang")) Then _kdgudang = CStr(.Item("kdgudang"))
                If Not IsDBNull(.Item("kdlokasi")) Then _kdlokasi = CStr(.Item("kdlokasi"))
                If Not IsDBNull(.Item("tipe")) Then _tipe = CStr(.Item("tipe"))
                If Not IsDBNull(.Item("buktirsp")) Then _buktirsp = CStr(.Item("buktirsp"))
                If Not IsDBNull(.Item("ppn")) Then _ppn = CBool(.Item("ppn"))
                If Not IsDBNull(.Item("fppn")) Then _fppn = CDbl(.Item("fppn"))
                If Not IsDBNull(.Item("posting")) Then _posting = CBool(.Item("posting"))
                If Not IsDBNull(.Item("lupdate1")) Then _lupdate1 = CDate(.Item("lupdate1"))
                If Not IsDBNull(.Item("updater")) Then _updater = CStr(.Item("updater"))
                If Not IsDBNull(.Item("kdalsretur")) Then _kdalsretur = CStr(.Item("kdalsretur"))
                If Not IsDBNull(.Item("kdjenisretur")) Then _kdjenisretur = CStr(.Item("kdjenisretur"))
            End With
        End If
        Return table
    End Function

    ''' <summary>
    ''' Passes the shared connection, the fixed code "706" and the given date to
    ''' Helper.GenerateTransactionNo; this property neither opens nor closes the connection itself.
    ''' After a published error it returns an empty string, which becomes a non-null SqlString, so
    ''' IsNull cannot detect the failure.
    ''' </summary>
    Public ReadOnly Property NewTransactionNumber(ByVal tglTrans As Date) As SqlTypes.SqlString
        Get
            Dim result As String = ""
            Try
                result = Helper.GenerateTransactionNo(_mainConnection, "706", tglTrans)
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            End Try
            Return result
        End Get
    End Property


    ''' <summary>
    ''' This setter, like every other setter that checks IsNull, throws ArgumentOutOfRangeException
    ''' on Null, so in such a field Null can appear only as the initial value and never through
    ''' assignment.
    ''' </summary>
    Public Property Nobukti() As SqlTypes.SqlString
        Get
            Return _nobukti
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Nobukti", "Nobukti can't be NULL")
            Else
                _nobukti = Value
            End If
        End Set
    End Property
    Public Property Tgtrans() As SqlTypes.SqlDateTime
        Get
            Return _tgtrans
        End Get
        Set(ByVal Value As SqlTypes.SqlDateTime)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Tgtrans", "Tgtrans can't be NULL")
            Else
                _tgtrans = Value
            End If
        End Set
    End Property


    Public Property Kdgudang() As SqlTypes.SqlString
        Get
            Return _kdgudang
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Kdgudang", "Kdgudang can't be NULL")
            Else
                _kdgudang = Value
            End If
        End Set
    End Property
    Public Property Kdlokasi() As SqlTypes.SqlString
        Get
            Return _kdlokasi
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Kdlokasi", "Kdlokasi can't be NULL")
            Else
                _kdlokasi = Value
            End If
        End Set
    End Property

    Public Property Tipe() As SqlTypes.SqlString
        Get
            Return _tipe
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Tipe", "Tipe can't be NULL")
            Else
                _tipe = Value
            End If
        End Set
    End Property


    Public Property BuktiRsp() As SqlTypes.SqlString
        Get
            Return _buktirsp
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Buktirsp", "Buktirsp can't be NULL")
            Else
                _buktirsp = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' No Null check here, so PPn can be set back to Null and is then sent to the procedures as a
    ''' database null.
    ''' </summary>
    Public Property PPn() As SqlTypes.SqlBoolean
        Get
            Return _ppn
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            _ppn = Value
        End Set
    End Property

    ''' <summary>
    ''' Rejects Null like the string setters; any other double, including zero or a negative value,
    ''' is stored unchanged.
    ''' </summary>
    Public Property FPPn() As SqlTypes.SqlDouble
        Get
            Return _fppn
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("FPPn", "FPPn cant be NULL")
            Else
                _fppn = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Accepts Null like PPn; Insert and Update pass it on as a database null.
    ''' </summary>
    Public Property Posting() As SqlTypes.SqlBoolean
        Get
            Return _posting
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            _posting = Value
        End Set
    End Property

    Public Property Lupdate1() As SqlTypes.SqlDateTime
        Get
            Return _lupdate1
        End Get
        Set(ByVal Value As SqlTypes.SqlDateTime)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Lupdate1", "Lupdate1 can't be NULL")
            Else
                _lupdate1 = Value
            End If
        End Set
    End Property
    Public Property Updater() As SqlTypes.SqlString
        Get
            Return _updater
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Updater", "Updater can't be NULL")
            Else
                _updater = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Accepts Null, which Insert and Update then pass on as a database null; KdJenisRetur below
    ''' behaves the same way.
    ''' </summary>
    Public Property KdAlsRetur() As SqlString
        Get
            Return _kdalsretur
        End Get
        Set(ByVal value As SqlString)
            _kdalsretur = value
        End Set
    End Property

    Public Property KdJenisRetur() As SqlString
        Get
            Return _kdjenisretur
        End Get
        Set(ByVal value As SqlString)
            _kdjenisretur = value
        End Set
    End Property

End Class
End Namespace
