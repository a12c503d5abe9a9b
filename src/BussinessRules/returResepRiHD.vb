' Holds one header record in private SqlTypes fields and moves it to and from SQL Server through
' the spfm_ReturResepRiHd stored procedures. Callers fill the fields through properties, most of
' which reject Null, then call Insert, Update or Delete, which send those fields as parameters.
' SelectOne reads the row matching Nobukti back into the fields, while the list queries return
' DataTables filtered by NoReg or by the tglawal to tglakhir range. Each call opens the shared
' _mainConnection, runs one command and closes it again. Exceptions are published rather than
' thrown, so callers see False or Nothing instead.
Imports System.Data.SqlClient
Imports DRAVANIX.Common
Imports DRAVANIX.Medinfras.Common

Namespace BussinessRules
''' <summary>
''' Field values persist between calls, so one instance can be loaded by SelectOne, changed through
''' its properties and written back by Update.
''' </summary>
Public Class returResepRiHD
    Inherits BRInteractionBase

#Region "DAO"
    ''' <summary>
    ''' Each field starts as its SqlTypes default, which is Null, and a Null field reaches the
    ''' stored procedures as a database NULL.
    ''' </summary>
    Private _posting As SqlTypes.SqlBoolean
    Private _ppn As SqlTypes.SqlBoolean
    Private _byrfm As SqlTypes.SqlBoolean
    Private _nobukti As SqlTypes.SqlString
    Private _noreg As SqlTypes.SqlString
    Private _kdgudang As SqlTypes.SqlString
    Private _kdlokasi As SqlTypes.SqlString
    Private _tipe As SqlTypes.SqlString
    Private _buktirsp As SqlTypes.SqlString
    Private _updater As SqlTypes.SqlString
    Private _tgtrans As SqlTypes.SqlDateTime
    Private _lupdate1 As SqlTypes.SqlDateTime
    Private _fppn As SqlTypes.SqlDouble
    ''' <summary>
    ''' The date range is only read by SelectAll_byPeriode; Insert and Update do not send it and
    ''' SelectOne does not fill it.
    ''' </summary>
    Private _tglawal As SqlTypes.SqlDateTime
    Private _tglakhir As SqlTypes.SqlDateTime
    Private _kdalsretur As SqlTypes.SqlString
    Private _kdjenisretur As SqlTypes.SqlString
    ''' <summary>
    ''' These two are added with Parameters.Add(name, value), so SqlClient infers their type from
    ''' the SqlString value instead of using a fixed Char size like the other fields.
    ''' </summary>
    Private _NoJO As SqlTypes.SqlString
    Private _NoBuktiRI As SqlTypes.SqlString

#End Region

#Region "Constructor"

    Sub New()
    End Sub

    ''' <summary>
    ''' Stores the connection string on the base class; with the parameterless constructor it has to
    ''' be set some other way before any database call.
    ''' </summary>
    Sub New(ByVal strConnectionString As String)
        Me.ConnectionString = strConnectionString
    End Sub


#End Region

#Region "Method Insert, Update, Delete, SelectAll, Clear"

    ''' <summary>
    ''' Sends every stored field except the date range to spfm_ReturResepRiHd_Insert and returns
    ''' True once the procedure runs. On any exception the error is published and control reaches
    ''' End Function, so the result is False.
    ''' </summary>
    Public Overrides Function Insert() As Boolean
        Dim cmd As SqlCommand = New SqlCommand
        cmd.CommandText = "spfm_ReturResepRiHd_Insert"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = _mainConnection

        Try
            ' The Char sizes fix how much text is sent; SqlClient cuts a longer input to the given
            ' size, so a 20-character Nobukti would arrive as its first 15 characters.
            cmd.Parameters.Add(New SqlParameter("@snobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _nobukti))
            cmd.Parameters.Add(New SqlParameter("@datgtrans", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, String.Empty, DataRowVersion.Proposed, _tgtrans))
            cmd.Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdgudang))
            cmd.Parameters.Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdlokasi))
            cmd.Parameters.Add(New SqlParameter("@stipe", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _tipe))
            cmd.Parameters.Add(New SqlParameter("@sbuktirsp", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _buktirsp))
            cmd.Parameters.Add(New SqlParameter("@snoreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _noreg))
            cmd.Parameters.Add(New SqlParameter("@bppn", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, String.Empty, DataRowVersion.Proposed, _ppn))
            cmd.Parameters.Add(New SqlParameter("@ffppn", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _fppn))
            cmd.Parameters.Add(New SqlParameter("@bposting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, String.Empty, DataRowVersion.Proposed, _posting))
            cmd.Parameters.Add(New SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, String.Empty, DataRowVersion.Proposed, _lupdate1))
            cmd.Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _updater))
            cmd.Parameters.Add(New SqlParameter("@byrfm", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, String.Empty, DataRowVersion.Proposed, _byrfm))
            cmd.Parameters.Add(New SqlParameter("@kdalsretur", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdalsretur))
            cmd.Parameters.Add(New SqlParameter("@kdjenisretur", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdjenisretur))
            cmd.Parameters.Add("@NoJO", _NoJO)
            cmd.Parameters.Add("@NoBuktiRI", _NoBuktiRI)

            ' The connection is opened here and closed in Finally, so it must be closed when the
            ' call starts; if it is already open, Open throws and the insert reports False.
            _mainConnection.Open()
            cmd.ExecuteNonQuery()
            Return True

        Catch ex As Exception
            Common.ExceptionManager.Publish(ex)
        Finally
            ' Finally also runs after Return True, so the connection is closed and the command
            ' disposed on success as well as on failure.
            _mainConnection.Close()
            cmd.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Sends the same seventeen values in the same order as Insert, but to
    ''' spfm_ReturResepRiHd_Update. The procedure decides which row changes; Nobukti is the value
    ''' that Delete and SelectOne use as the key.
    ''' </summary>
    Public Overrides Function Update() As Boolean
        Dim cmd As SqlCommand = New SqlCommand
        cmd.CommandText = "spfm_ReturResepRiHd_Update"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = _mainConnection

        Try
            cmd.Parameters.Add(New SqlParameter("@snobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _nobukti))
            cmd.Parameters.Add(New SqlParameter("@datgtrans", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, String.Empty, DataRowVersion.Proposed, _tgtrans))
            cmd.Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdgudang))
            cmd.Parameters.Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdlokasi))
            cmd.Parameters.Add(New SqlParameter("@stipe", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _tipe))
            cmd.Parameters.Add(New SqlParameter("@sbuktirsp", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _buktirsp))
            cmd.Parameters.Add(New SqlParameter("@snoreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _noreg))
            cmd.Parameters.Add(New SqlParameter("@bppn", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, String.Empty, DataRowVersion.Proposed, _ppn))
            cmd.Parameters.Add(New SqlParameter("@ffppn", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _fppn))
            cmd.Parameters.Add(New SqlParameter("@bposting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, String.Empty, DataRowVersion.Proposed, _posting))
            cmd.Parameters.Add(New SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, String.Empty, DataRowVersion.Proposed, _lupdate1))
            cmd.Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _updater))
            cmd.Parameters.Add(New SqlParameter("@byrfm", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, String.Empty, DataRowVersion.Proposed, _byrfm))
            cmd.Parameters.Add(New SqlParameter("@kdalsretur", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdalsretur))
            cmd.Parameters.Add(New SqlParameter("@kdjenisretur", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdjenisretur))
            cmd.Parameters.Add("@NoJO", _NoJO)
            cmd.Parameters.Add("@NoBuktiRI", _NoBuktiRI)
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
    ''' Needs only Nobukti; if it was never set it is sent as NULL. The result is True whenever the
    ''' procedure runs without error, whether or not a row was removed, because the count from
    ''' ExecuteNonQuery is not read.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        Dim cmd As SqlCommand = New SqlCommand
        cmd.CommandText = "spfm_ReturResepRiHd_Delete"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = _mainConnection

        Try
            cmd.Parameters.Add(New SqlParameter("@snobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _nobukti))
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
    ''' Filters by the stored NoReg, so NoReg must be set, or loaded by SelectOne, before the call.
    ''' The function value is assigned only after Fill succeeds, so the result is the filled table,
    ''' possibly empty, or Nothing when the query fails.
    ''' </summary>
    Public Function SelectAll_ByNoregForRekal() As DataTable

        Dim cmd As SqlCommand = New SqlCommand
        cmd.CommandText = "spfm_ReturResepRiHd_SelectAll_ByNoregForRekal"
        cmd.CommandType = CommandType.StoredProcedure
        ' The name is only a label on the returned DataTable; its columns are whatever the
        ' procedure returns.
        Dim dt As DataTable = New DataTable("fm_hdreturrspri")
        Dim da As SqlDataAdapter = New SqlDataAdapter(cmd)
        cmd.Connection = _mainConnection

        Try
            cmd.Parameters.Add(New SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _noreg))
            _mainConnection.Open()
            da.Fill(dt)
            SelectAll_ByNoregForRekal = dt

        Catch ex As Exception
            Common.ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmd.Dispose()
            da.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Same pattern with no parameters: the table holds every row the procedure returns, or the
    ''' result is Nothing if Open or Fill throws.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable

        Dim cmd As SqlCommand = New SqlCommand
        cmd.CommandText = "spfm_ReturResepRiHd_SelectAll"
        cmd.CommandType = CommandType.StoredProcedure
        Dim dt As DataTable = New DataTable("fm_hdreturrspri")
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
    ''' Loads the row of the current Nobukti into the fields. Returns the table, empty when no row
    ''' matches, or Nothing when an error was published.
    ''' </summary>
    Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        ' Keyed on the current Nobukti, so Nobukti has to be set before the call.
        Dim table As DataTable = ExecuteTable("spfm_ReturResepRiHd_SelectOne", New SqlParameter("@snobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _nobukti))
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            With table.Rows(0)
                ' A DBNull column leaves its field unchanged, so a value from an earlier load or
                ' property set survives. Only the first row is read if the procedure returns
                ' several.
                If Not IsDBNull(.Item("nobukti")) Then _nobukti = CStr(.Item("nobukti"))
                ' CDate, CStr, CBool and CDbl produce plain .NET values, which convert implicitly
                ' into the SqlTypes fields.
                If Not IsDBNull(.Item("tgtrans")) Then _tgtrans = CDate(.Item("tgtrans"))
                If Not IsDBNull(.Item("kdgudang")) Then _kdgudang = CStr(.Item("kdgudang"))
                If Not IsDBNull(.Item("kdlokasi")) Then _kdlokasi = CStr(.Item("kdlokasi"))
                If Not IsDBNull(.Item("tipe")) Then _tipe = CStr(.Item("tipe"))
                If Not IsDBNull(.Item("buktirsp")) Then _buktirsp = CStr(.Item("buktirsp"))
                If Not IsDBNull(.Item("noreg")) Then _noreg = CStr(.Item("noreg"))
                If Not IsDBNull(.Item("ppn")) Then _ppn = CBool(.Item("ppn"))
                If Not IsDBNull(.Item("fppn")) Then _fppn = CDbl(.Item("fppn"))
                If Not IsDBNull(.Item("posting")) Then _posting = CBool(.Item("posting"))
                If Not IsDBNull(.Item("lupdate1")) Then _lupdate1 = CDate(.Item("lupdate1"))
                If Not IsDBNull(.Item("updater")) Then _updater = CStr(.Item("updater"))
                If Not IsDBNull(.Item("byrfm")) Then _byrfm = CBool(.Item("byrfm"))
                If Not IsDBNull(.Item("kdalsretur")) Then _kdalsretur = CStr(.Item("kdalsretur"))
                If Not IsDBNull(.Item("kdjenisretur")) Then _kdjenisretur = CStr(.Item("kdjenisretur"))
                If Not IsDBNull(.Item("NoJO")) Then _NoJO = CStr(.Item("NoJO"))
                If Not IsDBNull(.Item("NoBuktiRI")) Then _NoBuktiRI = CStr(.Item("NoBuktiRI"))
            End With
        End If
        Return table
    End Function

    ''' <summary>
    ''' jn is trimmed and then picks the procedure: "0" runs the BelumVerifikasi procedure, "1" the
    ''' SudahVerifikasi one and "2" the plain byPeriode one. For example, " 1 " trims to "1" and
    ''' selects SudahVerifikasi. All three receive the same tglawal and tglakhir values.
    ''' </summary>
    Public Function SelectAll_byPeriode(ByVal jn As String) As DataTable

        Dim cmd As SqlCommand = New SqlCommand
        Select Case jn.Trim
            Case "0"
                cmd.CommandText = "spfm_ReturResepRiHD_SelectAll_byPeriode_BelumVerifikasi"
            Case "1"
                cmd.CommandText = "spfm_ReturResepRiHD_SelectAll_byPeriode_SudahVerifikasi"
            Case "2"
                cmd.CommandText = "spfm_ReturResepRiHD_SelectAll_byPeriode"
        End Select
        cmd.CommandType = CommandType.StoredProcedure
        Dim dt As DataTable = New DataTable("fm_hdresepri")
        Dim da As SqlDataAdapter = New SqlDataAdapter(cmd)
        cmd.Connection = _mainConnection

        Try
            ' The dates must be set through tglawal and tglakhir first. Fields never set are still
            ' Null and reach the procedure as NULL, because the setters only block an explicit
            ' Null assignment.
            cmd.Parameters.Add(New SqlParameter("@tglawal", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, String.Empty, DataRowVersion.Proposed, _tglawal))
            cmd.Parameters.Add(New SqlParameter("@tglakhir", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, String.Empty, DataRowVersion.Proposed, _tglakhir))
            _mainConnection.Open()
            da.Fill(dt)
            SelectAll_byPeriode = dt

        Catch ex As Exception
            Common.ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmd.Dispose()
            da.Dispose()
        End Try

    End Function

#End Region

#Region "ReadOnly Properties"


#End Region

#Region "List Of Properties"

    ''' <summary>
    ''' This is a default property, so callers can write obj(tglTrans). It asks
    ''' Helper.GenerateTransactionNo for a number using the shared connection, the code "708" and
    ''' the given date. If that throws, the error is published and an empty string is returned. The
    ''' result is not stored in Nobukti; the caller has to assign it.
    ''' </summary>
    Default Public ReadOnly Property NewTransactionNumber(ByVal tglTrans As DateTime) As SqlTypes.SqlString
        Get
            Dim result As String = ""
            Try
                result = Medinfras.Common.Helper.GenerateTransactionNo(_mainConnection, "708", tglTrans)
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            End Try
            Return result
        End Get
    End Property

    ''' <summary>
    ''' Null is rejected with ArgumentOutOfRangeException. The same guard is on the required fields
    ''' below, while PPn, Posting, byrfm, KdAlsRetur, KdJenisRetur, NoBuktiRI and NoJO accept Null.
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

    Public Property NoReg() As SqlTypes.SqlString
        Get
            Return _noreg
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("NoReg", "NoReg can't be NULL")
            Else
                _noreg = Value
            End If
        End Set
    End Property

    Public Property PPn() As SqlTypes.SqlBoolean
        Get
            Return _ppn
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            _ppn = Value
        End Set
    End Property

    ''' <summary>
    ''' Null is refused, but any number, including zero or a negative value, is stored unchanged and
    ''' sent as a float.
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

    Public Property byrfm() As SqlTypes.SqlBoolean
        Get
            Return _byrfm
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            _byrfm = Value
        End Set
    End Property

    ''' <summary>
    ''' Only SelectAll_byPeriode reads this value, as the start of its range.
    ''' </summary>
    Public Property tglawal() As SqlTypes.SqlDateTime

        Get
            Return _tglawal
        End Get
        Set(ByVal Value As SqlTypes.SqlDateTime)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("tglawal", "tglawal can't be NULL")
            Else
                _tglawal = Value
            End If
        End Set

    End Property

    Public Property tglakhir() As SqlTypes.SqlDateTime

        Get
            Return _tglakhir
        End Get
        Set(ByVal Value As SqlTypes.SqlDateTime)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("tglakhir", "tglakhir can't be NULL")
            Else
                _tglakhir = Value
            End If
        End Set

    End Property

    Public Property KdAlsRetur() As SqlTypes.SqlString
        Get
            Return _kdalsretur
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            _kdalsretur = Value
        End Set
    End Property

    Public Property KdJenisRetur() As SqlTypes.SqlString
        Get
            Return _kdjenisretur
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            _kdjenisretur = Value
        End Set
    End Property

    ''' <summary>
    ''' Insert and Update send this with an inferred parameter type; SelectOne reloads it from the
    ''' NoBuktiRI column when that column is not DBNull.
    ''' </summary>
    Public Property NoBuktiRI() As SqlTypes.SqlString
        Get
            Return _NoBuktiRI
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            _NoBuktiRI = Value
        End Set
    End Property

    Public Property NoJO() As SqlTypes.SqlString
        Get
            Return _NoJO
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            _NoJO = Value
        End Set
    End Property

#End Region

End Class
End Namespace
