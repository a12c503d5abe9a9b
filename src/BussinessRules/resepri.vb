Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.Common
Imports DRAVANIX.SystemFramework

Namespace BussinessRules
''' <summary>
''' Inpatient lookups for the pharmacy. The query methods take their inputs as arguments, except
''' SelectNomorResepTambahan, which reads _tglresep. The properties only hold values and accept
''' Null.
''' </summary>
Public Class resepri
    Inherits BRInteractionBase

    ''' <summary>
    ''' Each of these holds the value from the first row that FillPatient last read, except
    ''' _tglresep, which FillPatient never sets and which SelectNomorResepTambahan reads. Until a
    ''' row is loaded or a setter runs, each field holds its type's default, which for these Sql
    ''' types is Null.
    ''' </summary>
    Private _noreg As SqlTypes.SqlString
    Private _norm As SqlTypes.SqlString
    Private _nama As SqlTypes.SqlString
    Private _marga As SqlTypes.SqlString
    Private _alamat As SqlTypes.SqlString
    Private _Alergi As SqlTypes.SqlString
    Private _StatusPasien As SqlTypes.SqlString
    Private _kdtelp As SqlTypes.SqlString
    Private _telp As SqlTypes.SqlString
    Private _umur As SqlTypes.SqlString
    Private _kdruang As SqlTypes.SqlString
    Private _nmruang As SqlTypes.SqlString
    Private _kddokter As SqlTypes.SqlString
    Private _nmdokter As SqlTypes.SqlString
    Private _nott As SqlTypes.SqlString
    Private _kdseks As SqlTypes.SqlString
    Private _kdkelas As SqlTypes.SqlString
    Private _nmkelas As SqlTypes.SqlString
    Private _kdjmbayar As SqlTypes.SqlString
    Private _nmjmbayar As SqlTypes.SqlString
    Private _kdperusahaan As SqlTypes.SqlString
    Private _nmperusahaan As SqlTypes.SqlString
    Private _kdjtkelas As SqlTypes.SqlString
    ''' <summary>
    ''' Date fields stay SqlDateTime values, so a DBNull column becomes SqlDateTime.Null rather than
    ''' a .NET DateTime default.
    ''' </summary>
    Private _tglahir As SqlTypes.SqlDateTime
    Private _tglmasuk As SqlTypes.SqlDateTime
    Private _tglresep As SqlTypes.SqlDateTime
    Private _kdcharge As SqlTypes.SqlString
    Private _nmcharge As SqlTypes.SqlString
    Private _kdpnjmedis As SqlTypes.SqlString
    ''' <summary>
    ''' These four flags come from the tutup, batal, statusvoid and keluar columns through
    ''' ProcessNull.GetBoolean in FillPatient.
    ''' </summary>
    Private _Tutup As SqlTypes.SqlBoolean
    Private _Batal As SqlTypes.SqlBoolean
    Private _statusVoid As SqlTypes.SqlBoolean
    Private _keluar As SqlTypes.SqlBoolean


    ''' <summary>
    ''' Lists inpatient registrations for one ward code. An omitted code is sent as an empty string,
    ''' never as DBNull. Returns Nothing if the query fails and the error is published.
    ''' </summary>
    Public Function GetPatientRIData(Optional ByVal skdRuang As String = Nothing) As DataTable
        ' A fresh command is built on each call and disposed in Finally, so no parameter carries
        ' over between calls.
        Dim cmdToExecute As SqlCommand = New SqlCommand
        ' Both branches below leave xkdRuang as a non-null string, so the Char parameter always
        ' gets a value; an omitted ward code becomes "" and reaches the procedure as an empty
        ' code.
        Dim xkdRuang As String = ""
        If Not skdRuang Is Nothing Then

            xkdRuang = skdRuang
        Else
            xkdRuang = ""
        End If

        With cmdToExecute
            .CommandText = "spfm_RegistrasiRI_SelectByKdRuang"
            .CommandType = CommandType.StoredProcedure

            ' The table name ri_reg is what callers see as TableName; it does not depend on the
            ' procedure's own result naming.
            Dim dtbResult As DataTable = New DataTable("ri_reg")
            ' The adapter wraps this same command, so the connection set below and the parameter
            ' added inside Try still apply when Fill runs.
            Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)

            ' The connection is the shared _mainConnection from the base class, so the Open and
            ' Close pair below must stay balanced for later calls to work.
            .Connection = _mainConnection

            Try
                ' Sent as Char(10), so a ward code longer than 10 characters is cut before it
                ' reaches the procedure.
                .Parameters.Add(New SqlParameter("@kdruang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, xkdRuang))

                ' The connection is opened before Fill; SqlDataAdapter.Fill leaves an already open
                ' connection open, so the Close in Finally is what releases it.
                _mainConnection.Open()
                adapter.Fill(dtbResult)
                ' Assigning the function name sets the return value; if an exception jumps to
                ' Catch first, that value is never set and the caller gets Nothing.
                GetPatientRIData = dtbResult

            Catch ex As Exception
                ' The exception is published and not rethrown, so callers must check for a Nothing
                ' result instead of catching.
                ExceptionManager.Publish(ex)
            Finally
                ' Closing here runs on success and on failure; without it the next call's Open on
                ' the shared connection would throw because it is already open.
                _mainConnection.Close()
                ' Inside the With block this disposes cmdToExecute itself, then the adapter that
                ' wraps it.
                .Dispose()
                adapter.Dispose()
            End Try
        End With
    End Function

    ''' <summary>
    ''' Lists all wards in a table named ruang. Returns Nothing after a published error.
    ''' </summary>
    Public Function dtTableRuangRI() As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand

        With cmdToExecute
            .CommandText = "spri_ruang_SelectAll"
            .CommandType = CommandType.StoredProcedure

            ' Named ruang; the procedure takes no parameters, so the same call returns every ward.
            Dim dtbResult As DataTable = New DataTable("ruang")
            Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)

            ' The connection is set after the adapter is built; this still works because the
            ' adapter holds the command, not a copy of its connection.
            .Connection = _mainConnection
            Try
                _mainConnection.Open()
                adapter.Fill(dtbResult)
                dtTableRuangRI = dtbResult
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                .Dispose()
                adapter.Dispose()
            End Try
        End With
    End Function

    ''' <summary>
    ''' Extra prescription numbers for the date held in _tglresep. A Null date is sent as DBNull.
    ''' Returns Nothing after a published error.
    ''' </summary>
    Public Function SelectNomorResepTambahan() As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand
        With cmdToExecute
            .CommandText = "spfm_ResepRIDT_SelectTambahan"
            .CommandType = CommandType.StoredProcedure

            ' The same table name, fm_dtresepri, is reused by IsFinallBill, so two results merged
            ' into one DataSet would clash on name.
            Dim dtbResult As DataTable = New DataTable("fm_dtresepri")
            Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
            .Connection = _mainConnection
            Try
                ' This Add overload infers the SQL type from the value, here DateTime from the
                ' SqlDateTime.
                .Parameters.Add("@tgl", _tglresep)
                ' Open, Fill, assign and publish follow the same order as GetPatientRIData; a Null
                ' _tglresep still runs the query with DBNull rather than failing.
                _mainConnection.Open()
                adapter.Fill(dtbResult)
                SelectNomorResepTambahan = dtbResult
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                .Dispose()
                adapter.Dispose()
            End Try
        End With
    End Function

    ''' <summary>
    ''' Returns a DataTable rather than a Boolean, so callers read the answer from its rows. The
    ''' result is named fm_dtresepri, the same name as the table from SelectNomorResepTambahan.
    ''' Returns Nothing after a published error.
    ''' </summary>
    Public Function IsFinallBill(ByVal noreg As String) As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand
        With cmdToExecute
            .CommandText = "spfm_isRI_FinalBill"
            .CommandType = CommandType.StoredProcedure

            ' Callers decide final-bill status from the returned rows; an empty table and a
            ' Nothing result after an error are different outcomes.
            Dim dtbResult As DataTable = New DataTable("fm_dtresepri")
            Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
            .Connection = _mainConnection
            Try
                ' The type is inferred from the String value, so @NoReg goes as NVarChar. A
                ' Nothing noreg leaves the parameter value unset rather than DBNull.
                .Parameters.Add("@NoReg", noreg)
                _mainConnection.Open()
                adapter.Fill(dtbResult)
                IsFinallBill = dtbResult
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                .Dispose()
                adapter.Dispose()
            End Try
        End With
    End Function


    ''' <summary>
    ''' The open inpatient registration <paramref name="noreg"/> with its patient, ward, class and
    ''' payer; the first row fills the properties. No row means the registration is closed or
    ''' unknown. Returns Nothing after a published error.
    ''' </summary>
    Public Function GetPatientRIDataByNoreg(ByVal noreg As String) As DataTable
        ' The result of ExecuteTable passes straight into FillPatient, so the properties change
        ' only when at least one row comes back. The parameter is built from a String, so its type
        ' is inferred as NVarChar.
        Return FillPatient(ExecuteTable("spfm_RegistrasiRI_SelectByNoreg", New SqlParameter("@noreg", noreg)))
    End Function

    ''' <summary>
    ''' As GetPatientRIDataByNoreg, for the registration whatever its state.
    ''' </summary>
    Public Function GetPatientRIDataByNoregAll(ByVal noreg As String) As DataTable
        ' Goes through FillPatient too, so calling either by-noreg lookup overwrites the same
        ' properties; whichever ran last with a row wins.
        Return FillPatient(ExecuteTable("spfm_RegistrasiRI_SelectByNoregAll", New SqlParameter("@noreg", noreg)))
    End Function

    ''' <summary>
    ''' The final (settlement) payments of inpatient registration <paramref name="noreg"/>; a row
    ''' means the stay has been settled.
    ''' </summary>
    Public Function IsHasFinalPaymentRIByNoreg(ByVal noreg As String) As DataTable
        ' Not passed through FillPatient, so checking for a settlement leaves the patient
        ' properties as they were.
        Return ExecuteTable("spri_Bayar_SelectPelunasanByNoreg", New SqlParameter("@noreg", noreg))
    End Function

    ''' <summary>
    ''' Loads the properties from a lookup result and hands the same table back unchanged, so
    ''' callers can read both the table and the properties.
    ''' </summary>
    Private Function FillPatient(ByVal dtbResult As DataTable) As DataTable
        ' On Nothing (after a published error) or on zero rows, the properties keep their earlier
        ' values. A failed or empty lookup after a successful one therefore leaves the previous
        ' patient's data in place.
        If dtbResult Is Nothing OrElse dtbResult.Rows.Count = 0 Then Return dtbResult
        ' Only row 0 is read; any further rows stay in the returned table but never reach the
        ' properties.
        Dim row As DataRow = dtbResult.Rows(0)
        ' There is no Try here, and a DataRow lookup by a column name the result lacks throws.
        ' Fields assigned before that point keep their new values while later ones keep old ones,
        ' so every column named below must be in the procedure's result.
        _noreg = ProcessNull.GetString(row("noreg"))
        _norm = ProcessNull.GetString(row("norm"))
        _nama = ProcessNull.GetString(row("nama"))
        _marga = ProcessNull.GetString(row("marga"))
        _alamat = ProcessNull.GetString(row("alamat"))
        _Alergi = ProcessNull.GetString(row("alergi"))
        _StatusPasien = ProcessNull.GetString(row("statuspasien"))
        _kdtelp = ProcessNull.GetString(row("kdtelp"))
        _telp = ProcessNull.GetString(row("telp"))
        _umur = ProcessNull.GetString(row("umur"))
        _kdruang = ProcessNull.GetString(row("kdruang"))
        _nmruang = ProcessNull.GetString(row("nmruang"))
        _kddokter = ProcessNull.GetString(row("kddokter"))
        _nmdokter = ProcessNull.GetString(row("nmdokter"))
        _nott = ProcessNull.GetString(row("nott"))
        _kdseks = ProcessNull.GetString(row("kdseks"))
        _kdkelas = ProcessNull.GetString(row("kdkelas"))
        _nmkelas = ProcessNull.GetString(row("nmkelas"))
        _kdjtkelas = ProcessNull.GetString(row("kdjtkelas"))
        _kdjmbayar = ProcessNull.GetString(row("kdjmbayar"))
        _nmjmbayar = ProcessNull.GetString(row("nmjmbayar"))
        _kdperusahaan = ProcessNull.GetString(row("kdperusahaan"))
        _nmperusahaan = ProcessNull.GetString(row("nmperusahaan"))
        _kdcharge = ProcessNull.GetString(row("kdcharge"))
        _nmcharge = ProcessNull.GetString(row("nmcharge"))
        ' DBNull becomes SqlDateTime.Null. Otherwise the value goes through CDate into
        ' SqlDateTime, which accepts only 1753-01-01 to 9999-12-31 and rounds to about 1/300
        ' second. A birth date of 1700-05-01 throws, and 12:00:00.001 is stored as 12:00:00.000.
        _tglahir = If(IsDBNull(row("tglahir")), SqlDateTime.Null, New SqlDateTime(CDate(row("tglahir"))))
        ' The admission date follows the same rules as tglahir.
        _tglmasuk = If(IsDBNull(row("tglmasuk")), SqlDateTime.Null, New SqlDateTime(CDate(row("tglmasuk"))))
        ' The flag columns are read after the string and date columns, so a missing flag column
        ' fails only after those fields have already been overwritten.
        _Tutup = ProcessNull.GetBoolean(row("tutup"))
        _Batal = ProcessNull.GetBoolean(row("batal"))
        _statusVoid = ProcessNull.GetBoolean(row("statusvoid"))
        _keluar = ProcessNull.GetBoolean(row("keluar"))
        Return dtbResult
    End Function

#Region " Property Declarations "
    ''' <summary>
    ''' Plain holders. Unlike resepOdcHd, no setter in this region rejects Null.
    ''' </summary>
    Public Property StatusPasien() As SqlString
        Get
            ' Returns the stored value as is, with no trimming or defaulting.
            Return _StatusPasien
        End Get
        Set(ByVal Value As SqlString)
            _StatusPasien = Value
        End Set

    End Property
    Public Property Alergi() As SqlString
        Get
            Return _Alergi
        End Get
        Set(ByVal Value As SqlString)
            _Alergi = Value
        End Set

    End Property
    ''' <summary>
    ''' Setting this does not change what the lookups query; they use their noreg argument, and a
    ''' returned row overwrites this value.
    ''' </summary>
    Public Property NoReg() As SqlString
        Get
            Return _noreg
        End Get
        Set(ByVal Value As SqlString)
            _noreg = Value
        End Set

    End Property
    Public Property NoRM() As SqlString
        Get
            Return _norm
        End Get
        Set(ByVal Value As SqlString)
            _norm = Value
        End Set

    End Property
    Public Property Nama() As SqlString
        Get
            Return _nama
        End Get
        Set(ByVal Value As SqlString)
            _nama = Value
        End Set

    End Property
    Public Property Marga() As SqlString
        Get
            Return _marga
        End Get
        Set(ByVal Value As SqlString)
            _marga = Value
        End Set

    End Property
    Public Property Alamat() As SqlString
        Get
            Return _alamat
        End Get
        Set(ByVal Value As SqlString)
            _alamat = Value
        End Set

    End Property
    Public Property KdTelp() As SqlString
        Get
            Return _kdtelp
        End Get
        Set(ByVal Value As SqlString)
            _kdtelp = Value
        End Set

    End Property
    Public Property Telp() As SqlString
        Get
            Return _telp
        End Get
        Set(ByVal Value As SqlString)
            _telp = Value
        End Set

    End Property
    Public Property Umur() As SqlString
        Get
            Return _umur
        End Get
        Set(ByVal Value As SqlString)
            _umur = Value
        End Set

    End Property
    ''' <summary>
    ''' Holds SqlDateTime.Null when the tglahir column was DBNull; check IsNull before reading
    ''' Value, which throws on Null.
    ''' </summary>
    Public Property TgLahir() As SqlDateTime
        Get
            Return _tglahir
        End Get
        Set(ByVal Value As SqlDateTime)
            _tglahir = Value
        End Set

    End Property
    Public Property KdRuang() As SqlString
        Get
            Return _kdruang
        End Get
        Set(ByVal Value As SqlString)
            _kdruang = Value
        End Set

    End Property
    Public Property NmRuang() As SqlString
        Get
            Return _nmruang
        End Get
        Set(ByVal Value As SqlString)
            _nmruang = Value
        End Set

    End Property
    Public Property KdDokter() As SqlString
        Get
            Return _kddokter
        End Get
        Set(ByVal Value As SqlString)
            _kddokter = Value
        End Set

    End Property
    Public Property NmDokter() As SqlString
        Get
            Return _nmdokter
        End Get
        Set(ByVal Value As SqlString)
            _nmdokter = Value
        End Set

    End Property
    Public Property NoTT() As SqlString
        Get
            Return _nott
        End Get
        Set(ByVal Value As SqlString)
            _nott = Value
        End Set

    End Property
    Public Property KdSeks() As SqlString
        Get
            Return _kdseks
        End Get
        Set(ByVal Value As SqlString)
            _kdseks = Value
        End Set

    End Property
    Public Property KdKelas() As SqlString
        Get
            Return _kdkelas
        End Get
        Set(ByVal Value As SqlString)
            _kdkelas = Value
        End Set

    End Property
    Public Property NmKelas() As SqlString
        Get
            Return _nmkelas
        End Get
        Set(ByVal Value As SqlString)
            _nmkelas = Value
        End Set

    End Property
    ''' <summary>
    ''' The only property here named in lower case, matching its field; it is filled from the
    ''' kdjtkelas column.
    ''' </summary>
    Public Property kdjtkelas() As SqlString
        Get
            Return _kdjtkelas
        End Get
        Set(ByVal Value As SqlString)
            _kdjtkelas = Value
        End Set

    End Property
    Public Property KdJmBayar() As SqlString
        Get
            Return _kdjmbayar
        End Get
        Set(ByVal Value As SqlString)
            _kdjmbayar = Value
        End Set

    End Property
    Public Property NmJmBayar() As SqlString
        Get
            Return _nmjmbayar
        End Get
        Set(ByVal Value As SqlString)
            _nmjmbayar = Value
        End Set

    End Property
    Public Property KdPerusahaan() As SqlString
        Get
            Return _kdperusahaan
        End Get
        Set(ByVal Value As SqlString)
            _kdperusahaan = Value
        End Set

    End Property
    Public Property NmPerusahaan() As SqlString
        Get
            Return _nmperusahaan
        End Get
        Set(ByVal Value As SqlString)
            _nmperusahaan = Value
        End Set

    End Property
    Public Property KdCharge() As SqlString
        Get
            Return _kdcharge
        End Get
        Set(ByVal Value As SqlString)
            _kdcharge = Value
        End Set

    End Property
    Public Property NmCharge() As SqlString
        Get
            Return _nmcharge
        End Get
        Set(ByVal Value As SqlString)
            _nmcharge = Value
        End Set

    End Property
    ''' <summary>
    ''' SqlBoolean has three states. Test with IsTrue or IsFalse, because converting Null to Boolean
    ''' throws SqlNullValueException.
    ''' </summary>
    Public Property Tutup() As SqlBoolean
        Get
            Return _Tutup
        End Get
        Set(ByVal Value As SqlBoolean)
            _Tutup = Value
        End Set

    End Property
    ''' <summary>
    ''' Filled from the batal column; a Null here means the column was DBNull or the property was
    ''' never loaded.
    ''' </summary>
    Public Property Batal() As SqlBoolean
        Get
            Return _Batal
        End Get
        Set(ByVal Value As SqlBoolean)
            _Batal = Value
        End Set

    End Property
    ''' <summary>
    ''' Filled from the statusvoid column; as with Tutup, use IsTrue to test it.
    ''' </summary>
    Public Property StatusVoid() As SqlBoolean
        Get
            Return _statusVoid
        End Get
        Set(ByVal Value As SqlBoolean)
            _statusVoid = Value
        End Set

    End Property

    ''' <summary>
    ''' Filled from the keluar column by FillPatient and, like the other flags, left unchanged when
    ''' a lookup returns no row.
    ''' </summary>
    Public Property Keluar() As SqlBoolean
        Get
            Return _keluar
        End Get
        Set(ByVal Value As SqlBoolean)
            _keluar = Value
        End Set

    End Property

#End Region

End Class

End Namespace
