' Keeps one emergency prescription header in memory as SqlTypes fields and moves it to and from
' the database through stored procedures and a few inline SQL statements. A record is found either
' directly by its prescription number or through a voucher number: SelectOneByKey turns the
' voucher into that number, and SelectOne then copies the row's non-null columns into the fields.
' Insert, Update and Delete send the fields as command parameters, and the three
' UpdateXxxDateTimeRD methods stamp server time and a status code on the row with the same
' prescription number. Each method that builds its own SqlCommand opens _mainConnection inside
' Try, publishes any exception through ExceptionManager instead of rethrowing it, and closes the
' connection in Finally. The prescription number must be set first, through Noresep or a lookup,
' before SelectOne, Delete, SelectForCetakEtiketRD or the status updates are called.
Imports DRAVANIX.Medinfras.Common
Imports DRAVANIX.SystemFrameWork

Namespace BussinessRules.RawatDarurat
Public Class resepHd
    Inherits BRInteractionBase

    ' ============================
    ''' <summary>
    ''' The prescription of emergency voucher NoBuktiRd, read into the fields by SelectOne.
    ''' </summary>
    Public Function SelectOneByNobukti() As DataTable
        ' Reads the key from the NoBuktiRd property's field, so NoBuktiRd must be assigned before
        ' this call; the stored procedure receives it as @snobuktird.
        Return SelectOneByKey("spfm_ResepRdHD_SelectOneByNobukti", New SqlClient.SqlParameter("@snobuktird", _NobuktiRd))
    End Function

    ''' <summary>
    ''' The prescription of support-service voucher NoBuktiMD, read into the fields by SelectOne.
    ''' </summary>
    Public Function SelectOneByNobuktiMD() As DataTable
        ' Same two-step lookup as SelectOneByNobukti, but keyed by the NoBuktiMD field and sent as
        ' @snobuktimd.
        Return SelectOneByKey("spfm_ResepRdHD_SelectOneByNobuktiMD", New SqlClient.SqlParameter("@snobuktimd", _NoBuktiMD))
    End Function

    ''' <summary>
    ''' Finds the prescription number through a voucher and then reads that prescription with
    ''' SelectOne; no row leaves the fields as they were.
    ''' </summary>
    Private Function SelectOneByKey(ByVal procName As String, ByVal key As SqlClient.SqlParameter) As DataTable
        ' The first query only has to return a noresep column; the full header row comes from the
        ' SelectOne call below.
        Dim table As DataTable = ExecuteTable(procName, key)
        ' An empty or missing result is handed back as is, so the caller gets the lookup table
        ' rather than a SelectOne table, and no second query runs.
        If table Is Nothing OrElse table.Rows.Count = 0 Then Return table
        ' Only the first row is used. Its noresep overwrites the current key, and SelectOne then
        ' uses that key, so any further matching rows are ignored.
        _noresep = ProcessNull.GetString(table.Rows(0)("noresep"))
        ' The returned table is SelectOne's header table, not the lookup result, and the fields
        ' are refreshed from it.
        Return SelectOne(DRAVANIXRecStatus.CurrentRecord)
    End Function

    ''' <summary>
    ''' Unlike most properties here, this setter accepts a null value. The field is the key for
    ''' SelectOneByNobukti and the first parameter of both Insert and Update.
    ''' </summary>
    Public Property NoBuktiRd() As SqlTypes.SqlString
        Get
            Return _NobuktiRd
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            _NobuktiRd = Value
        End Set
    End Property
    Public Property Noresep() As SqlTypes.SqlString
        Get
            Return _noresep
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            ' The prescription number is the key for SelectOne, Delete, the etiket query and all
            ' three status updates, so the setter rejects null. Note that SelectOne and
            ' SelectOneByKey write the field directly and bypass this check.
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Noresep", "Noresep can't be NULL")
            Else
                _noresep = Value
            End If
        End Set
    End Property

    Public Property Tglresep() As SqlTypes.SqlDateTime
        Get
            Return _tglresep
        End Get
        Set(ByVal Value As SqlTypes.SqlDateTime)
            ' The date is also the date argument for GetNewNoResep, so it must be set before a new
            ' number is generated.
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Tglresep", "Tglresep can't be NULL")
            Else
                _tglresep = Value
            End If
        End Set
    End Property
    Public Property Jamresep() As SqlTypes.SqlString
        Get
            Return _jamresep
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Jamresep", "Jamresep can't be NULL")
            Else
                _jamresep = Value
            End If
        End Set
    End Property
    Public Property Shift() As SqlTypes.SqlString
        Get
            Return _shift
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Shift", "Shift can't be NULL")
            Else
                _shift = Value
            End If
        End Set
    End Property
    Public Property Noreg() As SqlTypes.SqlString
        Get
            Return _noreg
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Noreg", "Noreg can't be NULL")
            Else
                _noreg = Value
            End If
        End Set
    End Property
    Public Property TglReg() As SqlTypes.SqlDateTime
        Get
            Return _tglreg
        End Get
        Set(ByVal Value As SqlTypes.SqlDateTime)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("TglReg", "TglReg can't be NULL")
            Else
                _tglreg = Value
            End If
        End Set
    End Property
    Public Property Dokter() As SqlTypes.SqlString
        Get
            Return _dokter
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Dokter", "Dokter can't be NULL")
            Else
                _dokter = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' SelectOne loads this flag from the posting column, but neither Insert nor Update sends it,
    ''' so changing it here does not change the row.
    ''' </summary>
    Public Property Posting() As SqlTypes.SqlBoolean
        Get
            Return _posting
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            _posting = Value
        End Set
    End Property
    Public Property Batal() As SqlTypes.SqlBoolean
        Get
            Return _batal
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            _batal = Value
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
    Public Property Tiperesep() As SqlTypes.SqlString
        Get
            Return _tiperesep
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Tiperesep", "Tiperesep can't be NULL")
            Else
                _tiperesep = Value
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
    Public Property FPPn() As SqlTypes.SqlDouble
        Get
            Return _fppn
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            ' Update sends this value as a SQL Float, so it keeps double precision end to end.
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("FPPn", "FPPn cant be NULL")
            Else
                _fppn = Value
            End If
        End Set
    End Property
    Public Property Kdgudang() As SqlTypes.SqlString
        Get
            Return _kdgudang
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            ' There is no null check here, and Update marks its Char 5 parameter as nullable, so a
            ' null warehouse code can be written.
            _kdgudang = Value
        End Set
    End Property
    Public Property Tipepasien() As SqlTypes.SqlString
        Get
            Return _tipepasien
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                ' Rejects null like the other required setters. The argument name passed to the
                ' exception is Tipepasien.
                Throw New ArgumentOutOfRangeException("Tipepasien", "Tiperesep can't be NULL")
            Else
                _tipepasien = Value
            End If
        End Set
    End Property
    Public Property JnJual() As SqlTypes.SqlString
        Get
            Return _jnjual
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("JnJual", "JnJual can't be NULL")
            Else
                _jnjual = Value
            End If
        End Set
    End Property
    'ditambahakan 1117112020
    'sudah up to db
    Public Property nocm() As SqlTypes.SqlString
        Get
            Return _nocm
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("nocm", "nocm can't be NULL")
            Else
                _nocm = Value
            End If
        End Set
    End Property
    Public Property kdjmbayar() As SqlTypes.SqlString
        Get
            Return _kdjmbayar
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("kdjmbayar", "kdjmbayar can't be NULL")
            Else
                _kdjmbayar = Value
            End If
        End Set
    End Property
    Public Property kdinstansi() As SqlTypes.SqlString
        Get
            Return _kdinstansi
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("kdinstansi", "kdinstansi can't be NULL")
            Else
                _kdinstansi = Value
            End If
        End Set
    End Property
    Public Property nminstansi() As SqlTypes.SqlString
        Get
            Return _nmInstansi
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("nminstansi", "nminstansi can't be NULL")
            Else
                _nmInstansi = Value
            End If
        End Set
    End Property
    Public Property nmjmbayar() As SqlTypes.SqlString
        Get
            Return _nmjmbayar
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("nmjmbayar", "nmjmbayar can't be NULL")
            Else
                _nmjmbayar = Value
            End If
        End Set
    End Property
    Public Property TipePenjualanResep() As SqlTypes.SqlString
        Get
            Return _TipePenjualanResep
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            ' Both Insert and Update send this as VarChar 20 and allow null, unlike the Char
            ' parameters around it.
            _TipePenjualanResep = Value
        End Set
    End Property
    Public Property selesai() As SqlTypes.SqlBoolean
        Get
            Return _selesai
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            ' Only Insert sends this flag as @selesai; Update leaves the stored value alone, and
            ' SelectOne reads it back.
            _selesai = Value
        End Set
    End Property
    Public Property CatatanKlinis() As SqlTypes.SqlString
        Get
            Return _catatanKlinis
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            ' SelectOne loads this from catatanKlinis, but neither Insert nor Update sends it.
            _catatanKlinis = Value
        End Set
    End Property
    Public Property NoBuktiMD() As SqlTypes.SqlString
        Get
            Return _NoBuktiMD
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            _NoBuktiMD = Value
        End Set
    End Property
    Public Property KdPMedis() As SqlTypes.SqlString
        Get
            Return _kdPMedis
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            _kdPMedis = Value
        End Set
    End Property
    'end tambahan
    Public Property NoJO() As SqlTypes.SqlString
        Get
            Return _NoJO
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            ' SelectOne loads this from the NoJO column, but neither Insert nor Update sends it.
            _NoJO = Value
        End Set
    End Property
    ''' <summary>
    ''' The fields use SqlTypes so that a database NULL can be held. SelectOne fills them and Insert
    ''' and Update read them directly, so the null checks in the setters apply only to values
    ''' assigned through the properties.
    ''' </summary>
    Private _posting As SqlTypes.SqlBoolean
    Private _batal As SqlTypes.SqlBoolean
    Private _ppn As SqlTypes.SqlBoolean
    Private _updater As SqlTypes.SqlString
    Private _NobuktiRd As SqlTypes.SqlString
    Private _noresep As SqlTypes.SqlString
    Private _kdgudang As SqlTypes.SqlString
    Private _tiperesep As SqlTypes.SqlString
    Private _noreg As SqlTypes.SqlString
    Private _shift As SqlTypes.SqlString
    Private _jamresep As SqlTypes.SqlString
    Private _dokter As SqlTypes.SqlString
    Private _tipepasien As SqlTypes.SqlString
    Private _jnjual As SqlTypes.SqlString
    Private _TipePenjualanResep As SqlTypes.SqlString
    Private _tglresep As SqlTypes.SqlDateTime
    Private _tglreg As SqlTypes.SqlDateTime
    Private _lupdate1 As SqlTypes.SqlDateTime
    Private _fppn As SqlTypes.SqlDouble
    Private _nocm As SqlTypes.SqlString 'tambahan 1117112020
    Private _kdjmbayar As SqlTypes.SqlString 'tambahan 1117112020
    Private _kdinstansi As SqlTypes.SqlString 'tambahan 1117112020
    Private _nmInstansi As SqlTypes.SqlString 'tambahan 1117112020
    Private _nmjmbayar As SqlTypes.SqlString 'tambahan 1117112020
    Private _selesai As SqlTypes.SqlBoolean
    Private _catatanKlinis As SqlTypes.SqlString

    Private _NoJO As SqlTypes.SqlString
    Private _NoBuktiMD As SqlTypes.SqlString 'tambahan 1117112020
    Private _kdPMedis As SqlTypes.SqlString 'tambahan 1117112020

    ''' <summary>
    ''' These four plain .NET fields are not filled by SelectOne. The UpdateXxxDateTimeRD methods
    ''' set the matching database columns from server time rather than from these fields.
    ''' </summary>
    Private _kdstatus As String
    Private _processDateTime As DateTime
    Private _completedDateTime As DateTime
    Private _takeDateTime As DateTime
    ' ============================
    ' ============================
    Public Property KdStatus() As String
        Get
            Return _kdstatus
        End Get
        Set(ByVal value As String)
            _kdstatus = value
        End Set
    End Property
    Public Property ProcessDateTime() As DateTime
        Get
            Return _processDateTime
        End Get
        Set(ByVal value As DateTime)
            _processDateTime = value
        End Set
    End Property
    Public Property CompletedDateTime() As DateTime
        Get
            Return _completedDateTime
        End Get
        Set(ByVal value As DateTime)
            _completedDateTime = value
        End Set
    End Property
    Public Property TakenDateTime() As DateTime
        Get
            Return _takeDateTime
        End Get
        Set(ByVal value As DateTime)
            _takeDateTime = value
        End Set
    End Property
    '============================
    Public Sub New()
    End Sub
    Public Sub New(ByVal strConnectionString As String)
        ' Stores the connection string through the inherited ConnectionString property; the
        ' methods below all work through _mainConnection.
        ConnectionString = strConnectionString
    End Sub
    ''' <summary>
    ''' Returns True only when ExecuteNonQuery completes. If anything throws, the exception is
    ''' published and the function ends without a Return, so it yields the Boolean default, False.
    ''' </summary>
    Public Overrides Function Insert() As Boolean
        Dim sqlCmd As New SqlClient.SqlCommand

        'Set the stored procedure
        sqlCmd.CommandText = "spfm_ResepRdHD_Insert"
        sqlCmd.CommandType = CommandType.StoredProcedure
        sqlCmd.Connection = _mainConnection

        Try
            ' The parameters are built from the values alone, so SqlClient infers each SQL type
            ' from the SqlTypes value. Any field left unset goes to the stored procedure as its
            ' current value.
            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@nobuktird", _NobuktiRd))
            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@snoresep", _noresep))
            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@datglresep", _tglresep))
            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@sjamresep", _jamresep))
            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@sshift", _shift))
            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@snoreg", _noreg))
            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@datglreg", _tglreg))
            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@sdokter", _dokter))
            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@dalupdate1", _lupdate1))
            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@supdater", _updater))
            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@stiperesep", _tiperesep))
            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@bppn", _ppn))
            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@ffppn", _fppn))
            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@skdgudang", _kdgudang))
            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@stipepasien", _tipepasien))
            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@sjnjual", _jnjual))
            'tambahan 1117112020
            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@nocm", _nocm))
            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@kdjmbayar", _kdjmbayar))
            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@kdinstansi", _kdinstansi))
            'end tambahan
            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@stipepenjualanresep", SqlDbType.VarChar, 20, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _TipePenjualanResep))
            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@selesai", _selesai))
            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@NoBuktiMD", _NoBuktiMD))
            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@kdPMedis", _kdPMedis))

            ' The connection is opened inside Try, so the Finally below closes it even when
            ' opening fails. SqlConnection.Close does not throw on a connection that is not open.
            _mainConnection.Open()
            sqlCmd.ExecuteNonQuery()
            Return True

        Catch ex As Exception
            Common.ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            sqlCmd.Dispose()
        End Try
    End Function

    Public Overrides Function Update() As Boolean
        Dim sqlCmd As New SqlClient.SqlCommand

        'Set the stored procedure
        sqlCmd.CommandText = "spfm_ResepRdHD_Update"
        sqlCmd.CommandType = CommandType.StoredProcedure
        sqlCmd.Connection = _mainConnection

        Try
            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@nobuktird", _NobuktiRd))
            ' Char 15 is the same length the other lookups use for noresep, so a longer key would
            ' be truncated and could match a different row.
            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@snoresep", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noresep))
            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@datglresep", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tglresep))
            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@sjamresep", SqlDbType.Char, 4, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _jamresep))
            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@sshift", SqlDbType.Char, 1, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _shift))
            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@snoreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noreg))
            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@datglreg", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tglreg))
            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@sdokter", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _dokter))
            ' The only place the cancellation flag is written back; precision 1 and scale 0
            ' describe a plain bit.
            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@bbatal", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _batal))
            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _lupdate1))
            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))
            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@stiperesep", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _tiperesep))
            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@bppn", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _ppn))
            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@ffppn", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _fppn))
            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@stipepasien", SqlDbType.Char, 10, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _tipepasien))
            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@sjnjual", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _jnjual))
            'tambahan 1117112020
            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@nocm", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nocm))
            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@kdjmbayar", SqlDbType.Char, 3, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdjmbayar))
            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@kdinstansi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdinstansi))
            'end tambahan
            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@stipepenjualanresep", SqlDbType.VarChar, 20, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _TipePenjualanResep))
            ' These last two use inferred types, as in Insert, while the parameters before them
            ' are declared explicitly.
            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@NoBuktiMD", _NoBuktiMD))
            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@kdPMedis", _kdPMedis))

            _mainConnection.Open()
            sqlCmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            Common.ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            sqlCmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' The row to delete is chosen only by the current prescription number, so _noresep must hold
    ''' the intended key. The result is True after the command runs and False after a published
    ''' error.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        Dim sqlCmd As New SqlClient.SqlCommand

        'Set the stored procedure
        sqlCmd.CommandText = "spfm_ResepRdHD_Delete"
        sqlCmd.CommandType = CommandType.StoredProcedure
        sqlCmd.Connection = _mainConnection

        Try
            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@snoresep", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noresep))

            _mainConnection.Open()
            sqlCmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            Common.ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            sqlCmd.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Returns the rows that spfm_SelectForCetakEtiketRD yields for the current prescription
    ''' number; after a published exception the function returns Nothing.
    ''' </summary>
    Public Function SelectForCetakEtiketRD() As DataTable
        Dim sqlCmd As New SqlClient.SqlCommand
        'Set the stored procedure
        sqlCmd.CommandText = "spfm_SelectForCetakEtiketRD"
        sqlCmd.CommandType = CommandType.StoredProcedure
        Dim objTable As DataTable = New DataTable("spfm_SelectForCetakEtiketRD")

        ' The adapter is built before the connection is assigned, which works because it keeps a
        ' reference to this same command object.
        Dim sqlAdapter As New SqlClient.SqlDataAdapter(sqlCmd)
        sqlCmd.Connection = _mainConnection
        Try
            ' This Add overload takes a name and a value, so the SQL type is inferred from the
            ' SqlString.
            sqlCmd.Parameters.Add("@noresep", _noresep)
            _mainConnection.Open()
            sqlAdapter.Fill(objTable)
            Return objTable
        Catch ex As Exception
            Common.ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            sqlCmd.Dispose()
            sqlAdapter.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Asks Helper.GenerateTransactionNo for a new number, using the shared connection, the fixed
    ''' code "702" and the current prescription date. The result is not stored in _noresep, so the
    ''' caller must assign it through Noresep before calling Insert.
    ''' </summary>
    Public Function GetNewNoResep() As String
        Dim sReturn As String = ""
        Try
            sReturn = Helper.GenerateTransactionNo(_mainConnection, "702", _tglresep)
        Catch ex As Exception
            Common.ExceptionManager.Publish(ex)
        End Try
        ' If generation throws, the error is published and the empty string from the initial value
        ' is returned, so callers should test for "" before using the number.
        Return sReturn
    End Function

    ''' <summary>
    ''' Runs without parameters and returns every row the procedure yields in a table named
    ''' fm_hdreseprd; the fields are not touched. After a published error it returns Nothing.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable
        Dim sqlCmd As New SqlClient.SqlCommand

        'Set the stored procedure
        sqlCmd.CommandText = "spfm_ResepRdHD_SelectAll"
        sqlCmd.CommandType = CommandType.StoredProcedure
        Dim objTable As DataTable = New DataTable("fm_hdreseprd")


        Dim sqlAdapter As New SqlClient.SqlDataAdapter(sqlCmd)
        sqlCmd.Connection = _mainConnection
        Try
            _mainConnection.Open()
            sqlAdapter.Fill(objTable)
            Return objTable
        Catch ex As Exception
            Common.ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            sqlCmd.Dispose()
            sqlAdapter.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Loads the row of the current Noresep into the fields. Returns the table, empty when no row
    ''' matches, or Nothing when an error was published.
    ''' </summary>
    Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        ' The key is the current _noresep, sent as Char 15. The recStatus argument is not passed
        ' to the query.
        Dim table As DataTable = ExecuteTable("spfm_ResepRdHD_SelectOne", New SqlClient.SqlParameter("@snoresep", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noresep))
        ' Only the first row is copied. Each column is copied only when it is not DBNull, so a
        ' NULL column leaves the earlier field value in place. For example, if the object last
        ' held kdgudang "A" and this row's kdgudang is NULL, Kdgudang still returns "A".
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            With table.Rows(0)
                ' CStr, CDate, CBool and CDbl produce plain .NET values that widen implicitly into
                ' the SqlTypes fields. A column missing from the result makes .Item throw, and
                ' that exception is not caught in this method.
                If Not IsDBNull(.Item("nobuktird")) Then _NobuktiRd = CStr(.Item("nobuktird"))
                If Not IsDBNull(.Item("noresep")) Then _noresep = CStr(.Item("noresep"))
                If Not IsDBNull(.Item("tglresep")) Then _tglresep = CDate(.Item("tglresep"))
                If Not IsDBNull(.Item("jamresep")) Then _jamresep = CStr(.Item("jamresep"))
                If Not IsDBNull(.Item("shift")) Then _shift = CStr(.Item("shift"))
                If Not IsDBNull(.Item("noreg")) Then _noreg = CStr(.Item("noreg"))
                If Not IsDBNull(.Item("tglreg")) Then _tglreg = CDate(.Item("tglreg"))
                If Not IsDBNull(.Item("dokter")) Then _dokter = CStr(.Item("dokter"))
                If Not IsDBNull(.Item("lupdate1")) Then _lupdate1 = CDate(.Item("lupdate1"))
                If Not IsDBNull(.Item("updater")) Then _updater = CStr(.Item("updater"))
                If Not IsDBNull(.Item("tiperesep")) Then _tiperesep = CStr(.Item("tiperesep"))
                If Not IsDBNull(.Item("ppn")) Then _ppn = CBool(.Item("ppn"))
                If Not IsDBNull(.Item("fppn")) Then _fppn = CDbl(.Item("fppn"))
                If Not IsDBNull(.Item("kdgudang")) Then _kdgudang = CStr(.Item("kdgudang"))
                If Not IsDBNull(.Item("tipepasien")) Then _tipepasien = CStr(.Item("tipepasien"))
                If Not IsDBNull(.Item("jnjual")) Then _jnjual = CStr(.Item("jnjual"))
                If Not IsDBNull(.Item("nocm")) Then _nocm = CStr(.Item("nocm"))
                If Not IsDBNull(.Item("kdjmbayar")) Then _kdjmbayar = CStr(.Item("kdjmbayar"))
                If Not IsDBNull(.Item("kdinstansi")) Then _kdinstansi = CStr(.Item("kdinstansi"))
                If Not IsDBNull(.Item("tipepenjualanresep")) Then _TipePenjualanResep = CStr(.Item("tipepenjualanresep"))
                If Not IsDBNull(.Item("selesai")) Then _selesai = CBool(.Item("selesai"))
                If Not IsDBNull(.Item("NoBuktiMD")) Then _NoBuktiMD = CStr(.Item("NoBuktiMD"))
                If Not IsDBNull(.Item("kdPMedis")) Then _kdPMedis = CStr(.Item("kdPMedis"))
                If Not IsDBNull(.Item("batal")) Then _batal = CBool(.Item("batal"))
                If Not IsDBNull(.Item("posting")) Then _posting = CBool(.Item("posting"))
                If Not IsDBNull(.Item("catatanKlinis")) Then _catatanKlinis = CStr(.Item("catatanKlinis"))
                If Not IsDBNull(.Item("NoJO")) Then _NoJO = CStr(.Item("NoJO"))
            End With
        End If
        Return table
    End Function

    ''' <summary>
    ''' Uses the Noresep argument, not the _noresep field. The local posting starts as False, so a
    ''' prescription with no row returns False.
    ''' </summary>
    Public Function Isterimapostingreseprd(ByVal Noresep As String) As Boolean
        Dim posting As Boolean
        Dim sqlCmd As New SqlClient.SqlCommand

        'Set the stored procedure
        sqlCmd.CommandText = "ispostingreseprd"
        sqlCmd.CommandType = CommandType.StoredProcedure
        Dim objTable As DataTable = New DataTable("fm_hdreseprd")

        Dim sqlAdapter As New SqlClient.SqlDataAdapter(sqlCmd)
        sqlCmd.Connection = _mainConnection
        Try
            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@noresep", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Noresep))
            _mainConnection.Open()
            sqlAdapter.Fill(objTable)
            If objTable.Rows.Count > 0 Then

                ' A DBNull posting value makes CBool throw; the exception is published and the
                ' function then returns the Boolean default, False.
                posting = CBool(objTable.Rows(0)("posting"))
            End If

            Return posting
        Catch ex As Exception
            Common.ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            sqlCmd.Dispose()
            sqlAdapter.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Lists the rows for the registration number in _noreg, so Noreg must be set first. After a
    ''' published error it returns Nothing.
    ''' </summary>
    Public Function SelectAll_byNoreg() As DataTable
        Dim sqlCmd As New SqlClient.SqlCommand

        'Set the stored procedure
        sqlCmd.CommandText = "spfm_ResepRdHD_SelectAll_byNoreg"
        sqlCmd.CommandType = CommandType.StoredProcedure
        Dim objTable As DataTable = New DataTable("fm_hdreseprd")

        Dim sqlAdapter As New SqlClient.SqlDataAdapter(sqlCmd)
        sqlCmd.Connection = _mainConnection
        Try
            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noreg))

            _mainConnection.Open()
            sqlAdapter.Fill(objTable)
            Return objTable
        Catch ex As Exception
            Common.ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            sqlCmd.Dispose()
            sqlAdapter.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Queries fm_hdreseprd directly with inline SQL instead of a stored procedure. A Nothing
    ''' argument is sent as the empty string.
    ''' </summary>
    Public Function getIsNotPosted(ByVal noresep As String) As Boolean
        Dim sqlCmd As New SqlClient.SqlCommand

        Dim tbl As New DataTable("Resep")
        sqlCmd.CommandType = CommandType.Text
        sqlCmd.CommandText = "select posting from fm_hdreseprd where noresep=@noresep"
        sqlCmd.Parameters.AddWithValue("@noresep", If(noresep, ""))
        sqlCmd.Connection = _mainConnection
        Try
            _mainConnection.Open()
            Dim adt As New SqlClient.SqlDataAdapter(sqlCmd)
            ' Fill runs on a connection that is already open, so the connection stays open until
            ' the Finally block closes it.
            adt.Fill(tbl)

            If (tbl.Rows.Count > 0) Then
                ' The bit column arrives as a Boolean. CDec turns False into 0 and True into -1,
                ' so an unposted row (False) gives 0 and returns True, and a posted row gives -1
                ' and returns False. A NULL value makes CDec throw; the error is published and the
                ' function returns False.
                If CDec(tbl.Rows(0)(0)) = 0 Then
                    Return True
                Else
                    Return False
                End If
            Else
                ' If no prescription matches, the result is also False, so False does not tell a
                ' posted prescription apart from a missing one.
                Return False
            End If
        Catch ex As Exception
            Common.ExceptionManager.Publish(ex)
        Finally
            sqlCmd.Dispose()
            _mainConnection.Close()
        End Try
    End Function

    ''' <summary>
    ''' Stamps ProcessDateTime and lupdate1 with the database server's clock and sets kdstatus to
    ''' '0002' on the row for the current _noresep. The affected-row count is ignored, so an unknown
    ''' prescription number still returns True.
    ''' </summary>
    Public Function UpdateProcessDateTimeRD() As Boolean
        Dim sqlCmd As New SqlClient.SqlCommand


        sqlCmd.CommandText = "UPDATE fm_hdresepRD SET ProcessDateTime = GETDATE(), kdstatus = '0002', lupdate1 = GETDATE() WHERE noresep = @noresep"

        sqlCmd.CommandType = CommandType.Text
        sqlCmd.Connection = _mainConnection
        Try

            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@noresep", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noresep))

            _mainConnection.Open()
            sqlCmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            Common.ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            sqlCmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Same pattern as UpdateProcessDateTimeRD, but it stamps CompletedDateTime and writes kdstatus
    ''' '0003'. Nothing here checks that the earlier status step was recorded first.
    ''' </summary>
    Public Function UpdateCompletedDateTimeRD() As Boolean
        Dim sqlCmd As New SqlClient.SqlCommand


        sqlCmd.CommandText = "UPDATE fm_hdresepRD SET CompletedDateTime = GETDATE(), kdstatus = '0003', lupdate1 = GETDATE() WHERE noresep = @noresep"
        sqlCmd.CommandType = CommandType.Text
        sqlCmd.Connection = _mainConnection
        Try

            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@noresep", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noresep))

            _mainConnection.Open()
            sqlCmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            Common.ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            sqlCmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Same pattern again: it stamps TakenDateTime and writes kdstatus '0004'. Like the other two,
    ''' it returns True whenever the statement runs, and False only after a published exception.
    ''' </summary>
    Public Function UpdateTakenDateTimeRD() As Boolean
        Dim sqlCmd As New SqlClient.SqlCommand


        sqlCmd.CommandText = "UPDATE fm_hdresepRD SET TakenDateTime = GETDATE(), kdstatus = '0004', lupdate1 = GETDATE() WHERE noresep = @noresep"
        sqlCmd.CommandType = CommandType.Text
        sqlCmd.Connection = _mainConnection
        Try

            sqlCmd.Parameters.Add(New SqlClient.SqlParameter("@noresep", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noresep))

            _mainConnection.Open()
            sqlCmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            Common.ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            sqlCmd.Dispose()
        End Try
    End Function
End Class
End Namespace
