#Region "Imports"
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.Common
Imports DRAVANIX.SystemFrameWork
#End Region

Namespace BussinessRules
    ''' <summary>
    ''' Business object for one employee record. All state is kept in SqlTypes fields, so a database
    ''' null can be held without a placeholder value. Most setters refuse null, while a few date
    ''' properties and NmKelas accept it. NewNoPegawai is the only member here that reads from the
    ''' database.
    ''' </summary>
    Public Class pegawai
        Inherits BRInteractionBase

#Region "Property"
        ''' <summary>
        ''' String fields. Several may hold digits only, but as SqlString they keep leading zeros
        ''' and get no numeric range or format check here; any text that passes the null check is
        ''' stored as given.
        ''' </summary>
        Dim _nolamaran As SqlString
        Dim _nopegawai As SqlString
        Dim _nip As SqlString
        Dim _noabsensi As SqlString
        Dim _nourutpajak As SqlString
        ''' <summary>
        ''' The three name parts are overwritten by both select methods, so whichever of
        ''' SelectforHeader or SelectOne ran last decides what they hold.
        ''' </summary>
        Dim _nama1 As SqlString
        Dim _nama2 As SqlString
        Dim _nama3 As SqlString
        ''' <summary>
        ''' The title fields are written by SelectforHeader but left untouched by SelectOne.
        ''' </summary>
        Dim _gelardepan As SqlString
        Dim _gelarbelakang As SqlString
        Dim _tmplahir As SqlString
        Dim _kdseks As SqlString
        Dim _kdagama As SqlString
        Dim _nmayah As SqlString
        Dim _nmibu As SqlString
        ''' <summary>
        ''' Loaded by SelectOne together with _kdseks; SelectforHeader leaves both as they were.
        ''' </summary>
        Dim _jalan As SqlString
        Dim _gang As SqlString
        Dim _rt As SqlString
        Dim _rw As SqlString
        Dim _notelepon As SqlString
        Dim _nohp As SqlString
        Dim _kelurahan As SqlString
        Dim _kecamatan As SqlString
        Dim _dati2 As SqlString
        Dim _kdpos As SqlString
        Dim _kdpropinsi As SqlString
        Dim _kdpendidikan As SqlString
        Dim _kdstatuspegawai As SqlString
        Dim _masakerjathn As SqlString
        Dim _masakerjabln As SqlString
        Dim _norekening As SqlString
        Dim _npwp As SqlString
        ''' <summary>
        ''' The starting rank code. No select method here loads it, whereas _kdgolongan below is
        ''' refreshed by SelectforHeader, so the two can drift apart.
        ''' </summary>
        Dim _kdgolonganawal As SqlString
        Dim _kdgolongan As SqlString
        Dim _kddirektorat As SqlString
        Dim _kdbagian As SqlString
        Dim _kdjabatan As SqlString
        Dim _kdjabatanlain As SqlString
        Dim _kdipel As SqlString
        Dim _kdjenistenaga As SqlString
        Dim _kdpendidikanprofil As SqlString
        Dim _kdtenagaprofil As SqlString
        Dim _photo As SqlString
        Dim _kdjam As SqlString
        Dim _stperson As SqlString
        Dim _stpajak As SqlString
        Dim _kdstkawin As SqlString
        Dim _periodecutitahunan As SqlString
        Dim _formasi As SqlString
        Dim _kelompokgaji As SqlString
        Dim _kelompokkwi As SqlString
        Dim _nojamsostek As SqlString
        Dim _nokwi As SqlString
        Dim _statusrl4 As SqlString
        Dim _jnstatrl4 As SqlString
        Dim _kdjobdescription As SqlString
        Dim _kdbank As SqlString
        Dim _golongandarah As SqlString
        Dim _rhesus As SqlString
        ''' <summary>
        ''' Refreshed by SelectforHeader from the same row as _nmkelas. Outside that method the two
        ''' are set separately and nothing keeps them matching.
        ''' </summary>
        Dim _kdkelas As SqlString
        Dim _usrupdate As SqlString
        Dim _usrinsert As SqlString
        ''' <summary>
        ''' These five display fields back read-only properties, so within this class
        ''' SelectforHeader is the only code that assigns them; they stay at their defaults until it
        ''' finds a row.
        ''' </summary>
        Dim _NamaPegawai As SqlString
        Dim _NmGolongan As SqlString
        Dim _NmJabatan As SqlString
        Dim _NmDirektorat As SqlString
        Dim _NmBagian As SqlString
        ''' <summary>
        ''' Held as text, so a value that looks like a date is not parsed or range-checked here.
        ''' </summary>
        Dim _jthTmpCutiBesar As SqlString
        Dim _kdlokasirekrut As SqlString
        Dim _kdwilayah As SqlString
        Dim _kdSebutan As SqlString
        Dim _versi As SqlString

        '--------------------------------------------------------
        Dim _tgllahir As SqlDateTime
        ''' <summary>
        ''' NewNoPegawai formats this value as the eight-digit prefix, so it must be set before that
        ''' property is read.
        ''' </summary>
        Dim _tglmasuk As SqlDateTime
        ''' <summary>
        ''' _tglpegawai, _tglawalkontrak, _tglakhirkontrak, _tglkgb, _tglkeluar, _tglnaikgolongan
        ''' and _tgljamsostek back setters that accept SqlDateTime.Null, so any of them may be null
        ''' when read; _tglpensiun, _tglupdate and _tglinsert back setters that reject null.
        ''' </summary>
        Dim _tglpegawai As SqlDateTime
        Dim _tglawalkontrak As SqlDateTime
        Dim _tglakhirkontrak As SqlDateTime
        Dim _tglkgb As SqlDateTime
        Dim _tglkeluar As SqlDateTime
        Dim _tglpensiun As SqlDateTime
        Dim _tglnaikgolongan As SqlDateTime
        Dim _tgljamsostek As SqlDateTime
        Dim _tglupdate As SqlDateTime
        Dim _tglinsert As SqlDateTime
        Dim _tglproses As SqlDateTime

        '--------------------------------------------------------
        Dim _aktif As SqlBoolean
        ''' <summary>
        ''' SqlBoolean fields from _aktif on. A VB Boolean passed to their properties converts
        ''' implicitly to a non-null SqlBoolean, so their null checks fire only for an explicit
        ''' SqlBoolean.Null.
        ''' </summary>
        Dim _shift As SqlBoolean
        Dim _lawal As SqlBoolean
        Dim _lakhir As SqlBoolean
        Dim _sekolah As SqlBoolean
        Dim _tdkipel As SqlBoolean
        Dim _pajak As SqlBoolean
        Dim _lotomatis As SqlBoolean
        Dim _suster As SqlBoolean
        Dim _prosesgaji As SqlBoolean
        ''' <summary>
        ''' SqlDouble keeps fractional values; nothing here rounds them.
        ''' </summary>
        Dim _sisacutitahunan As SqlDouble
        Dim _pesangon As SqlDouble
        Dim _masaKerja As SqlDouble
        ''' <summary>
        ''' SqlInt16 limits these to -32768..32767. A larger Integer fails with OverflowException
        ''' when the caller converts it to SqlInt16, before the setter runs.
        ''' </summary>
        Dim _level_ As SqlInt16
        Dim _tiket As SqlInt16
        ''' <summary>
        ''' SqlDecimal carries its own precision and scale, up to 38 digits, and keeps them as
        ''' assigned.
        ''' </summary>
        Dim _counterpic As SqlDecimal
        ''' <summary>
        ''' Filled from the NmKelas column by SelectforHeader, and the only string field here whose
        ''' public setter lets SqlString.Null through.
        ''' </summary>
        Dim _nmkelas As SqlString
#End Region

        ''' <summary>
        ''' The header data of employee Nopegawai (name with titles, rank, position); the first
        ''' row fills the name parts, the titles, the codes of rank, position, directorate, section
        ''' and class, and the display names of each.
        ''' </summary>
        Public Function SelectforHeader() As DataTable
            ' The procedure receives one parameter, @nopegawai, whose value is the SqlString held
            ' in _nopegawai. If Nopegawai was not set first, the lookup runs with whatever key
            ' this object last held.
            Dim table As DataTable = ExecuteTable("sppg_pegawai_SelectforHeader", New SqlClient.SqlParameter("@nopegawai", _nopegawai))
            ' Both guards run before any field is touched. A Nothing result, or a table with no
            ' rows, leaves all sixteen fields filled below unchanged, and that same result is
            ' handed back to the caller.
            If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                ' Only row 0 is copied into fields; any further rows stay in the returned table
                ' but do not change this object's state.
                With table.Rows(0)
                    ' Values go straight into the fields, not through the properties, so the
                    ' setters' null checks do not apply to what this method loads. Each .Item
                    ' lookup needs its named column in the result; a missing column makes the
                    ' DataRow indexer throw ArgumentException, and fields assigned before that
                    ' point keep their new values.
                    _nama1 = ProcessNull.GetString(.Item("nama1"))
                    _nama2 = ProcessNull.GetString(.Item("nama2"))
                    _nama3 = ProcessNull.GetString(.Item("nama3"))
                    _gelardepan = ProcessNull.GetString(.Item("gelardepan"))
                    _gelarbelakang = ProcessNull.GetString(.Item("gelarbelakang"))
                    _kdgolongan = ProcessNull.GetString(.Item("kdgolongan"))
                    _kdjabatan = ProcessNull.GetString(.Item("kdjabatan"))
                    _kdbagian = ProcessNull.GetString(.Item("kdbagian"))
                    _kddirektorat = ProcessNull.GetString(.Item("kddirektorat"))
                    _kdkelas = ProcessNull.GetString(.Item("kdkelas"))
                    ' NamaPegawai and the four Nm fields below have only read-only properties, so
                    ' this block is how they get values in this class.
                    _NamaPegawai = ProcessNull.GetString(.Item("NamaPegawai"))
                    _NmGolongan = ProcessNull.GetString(.Item("NmGolongan"))
                    _NmJabatan = ProcessNull.GetString(.Item("NmJabatan"))
                    _NmDirektorat = ProcessNull.GetString(.Item("NmDirektorat"))
                    _NmBagian = ProcessNull.GetString(.Item("NmBagian"))
                    ' Loaded from the same row as _kdkelas, so straight after this method the
                    ' class code and its display name agree with the database row.
                    _nmkelas = ProcessNull.GetString(.Item("NmKelas"))
                End With
            End If
            ' The table is returned whether or not fields were filled, so a caller can test
            ' Rows.Count to learn whether the employee was found.
            Return table
        End Function

        ''' <summary>
        ''' Employee Nopegawai; the first row fills the name parts, street, sex and birth date.
        ''' </summary>
        Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
            ' Uses the same key and parameter as SelectforHeader, with a different procedure. This
            ' method fills a narrower set of fields (the name parts, street, sex code and birth
            ' date) and leaves the title, rank, position and display-name fields as they were.
            Dim table As DataTable = ExecuteTable("sppg_pegawai_SelectOne", New SqlClient.SqlParameter("@nopegawai", _nopegawai))
            If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                With table.Rows(0)
                    _nama1 = ProcessNull.GetString(.Item("nama1"))
                    _nama2 = ProcessNull.GetString(.Item("nama2"))
                    _nama3 = ProcessNull.GetString(.Item("nama3"))
                    _jalan = ProcessNull.GetString(.Item("jalan"))
                    _kdseks = ProcessNull.GetString(.Item("kdseks"))
                    ' The DBNull test leaves an earlier birth date in place when the column is
                    ' null, because the field is skipped rather than cleared. CDate yields a Date
                    ' that converts implicitly to SqlDateTime; a Date outside the range
                    ' SqlDateTime can hold throws SqlTypeException at this point.
                    If Not IsDBNull(.Item("tgllahir")) Then _tgllahir = CDate(.Item("tgllahir"))
                End With
            End If
            ' Returned in every case, including when it has no rows and no field was changed.
            Return table
        End Function

#Region "Property Get,Set"

        ''' <summary>
        ''' Proposes the next employee number. It is the entry date as eight digits (yyyyMMdd)
        ''' followed by a four-digit sequence one above the digits after the date (at least the last
        ''' four) of the highest stored number. Example: a stored maximum ending in "0041" gives the
        ''' suffix "0042", and an empty maximum gives "0001". Reading this property neither saves nor
        ''' reserves the number, so repeated reads before a save return the same proposal.
        ''' </summary>
        Public ReadOnly Property NewNoPegawai() As System.Data.SqlTypes.SqlString
            Get
                ' Every read builds a new command, adapter and table and queries the database
                ' again; the proposed number is not cached in any field, so two reads can differ
                ' if the stored maximum changes between them.
                Dim mySQLCommand As New SqlCommand
                Dim mySQLDataAdapter As SqlDataAdapter
                ' The table name is not used again; the result is read by the column name
                ' NoPegMax, so the procedure must return a column with that name or the row lookup
                ' throws ArgumentException.
                Dim myDataTable As New DataTable("MaxPeg")
                ' Assigned only on the path that finds a row, by one of the two branches below;
                ' the path with no rows leaves the Try without using it.
                Dim mystrReturn As String

                ' The procedure is called with no parameters. The entry date is used only for the
                ' prefix and is never sent, so the sequence continues from whatever maximum the
                ' procedure returns.
                mySQLCommand.CommandText = "sppg_pegawai_maxnopegbytglmasuk"
                ' With StoredProcedure, CommandText is sent as a procedure name rather than parsed
                ' as SQL, and since no parameters are added, every read asks the procedure the
                ' same question.
                mySQLCommand.CommandType = CommandType.StoredProcedure

                ' The adapter is created before Try so the Finally block always has an instance to
                ' dispose.
                mySQLDataAdapter = New SqlDataAdapter(mySQLCommand)
                ' The command uses the shared _mainConnection, which this property opens and
                ' closes itself. SqlConnection.Open throws InvalidOperationException if the
                ' connection is already open, so this property should not be read while another
                ' operation is holding _mainConnection open.
                mySQLCommand.Connection = _mainConnection

                Try
                    ' Scoped to the Try block, so it exists only while the maximum is parsed and
                    ' the result is built.
                    Dim mystrNoPegMax As String

                    ' Opening inside Try means a connection failure is published before it
                    ' reaches the caller.
                    _mainConnection.Open()
                    ' Because the connection was opened before Fill, the adapter leaves it open
                    ' after filling, and closing is left to the Finally block below.
                    mySQLDataAdapter.Fill(myDataTable)


                    ' With no rows, control leaves the Try without a Return, and the caller
                    ' gets the default SqlString value.
                    If myDataTable.Rows.Count > 0 Then
                        ' Only the NoPegMax value of the first row is read; any further rows or
                        ' columns are ignored. How many characters become the sequence: a trimmed
                        ' maximum of twelve characters gives Math.Max(4, 12 - 8) = 4, so its last
                        ' four are taken; thirteen characters give Math.Max(4, 5) = 5, so a suffix
                        ' of 10000 becomes 10001. A seven-character maximum such as 1234567 gives
                        ' Math.Max(4, -1) = 4, so 4567 is taken and the proposal ends in 4568. A
                        ' part of eleven or more digits exceeds Integer and makes CInt throw
                        ' OverflowException.
                        mystrNoPegMax = ProcessNull.GetString(myDataTable.Rows(0)("NoPegMax"))

                        ' An empty or whitespace-only maximum counts as nothing stored and
                        ' restarts the sequence at 0001.
                        If Len(Trim(mystrNoPegMax)) > 0 Then
                            ' Trim runs before Right so trailing padding does not become part of
                            ' the suffix. If the maximum is shorter than four characters, Right
                            ' returns all of it. CInt throws on non-numeric characters, and the
                            ' exception is published like any other. The "0###" format pads to at
                            ' least four digits: 41 + 1 gives "0042". A suffix of 9999 gives
                            ' 10000, which is five digits, so the whole number grows to thirteen
                            ' characters, and the next call reads all five. If _tglmasuk is null,
                            ' .Value throws and the same publish path is taken.
                            mystrReturn = Format(_tglmasuk.Value, "yyyyMMdd") & Format(CInt(Microsoft.VisualBasic.Right(mystrNoPegMax.Trim, Math.Max(4, Len(mystrNoPegMax.Trim) - 8))) + 1, "0###")
                        Else
                            ' Same eight-digit prefix as the other branch, with a fixed sequence
                            ' of 1, which the "0###" format turns into 0001; so a blank maximum
                            ' always restarts the numbering regardless of the entry date.
                            mystrReturn = Format(_tglmasuk.Value, "yyyyMMdd") & Format(1, "0###")
                        End If

                        ' Returning from inside Try still runs Finally, so the connection is
                        ' closed before the caller receives the value.
                        Return New SqlString(mystrReturn)
                    End If

                Catch ex As Exception
                    ' The exception is published and then rethrown, so the caller sees the error
                    ' instead of an empty value.
                    ExceptionManager.Publish(ex)
                    ' Throw with no operand rethrows the same exception object with its original
                    ' stack trace, so the caller can still see where in Open, Fill or the parsing
                    ' the failure happened.
                    Throw
                Finally
                    ' Closing on every path, including after an exception, leaves _mainConnection
                    ' ready for later calls. Close on a SqlConnection that is already closed does
                    ' nothing, so this also holds when Open itself failed.
                    _mainConnection.Close()
                    ' The command and adapter are disposed after Close on every path, including a
                    ' Return from the Try and a rethrown exception, so neither outlives a single
                    ' read of the property.
                    mySQLCommand.Dispose()
                    mySQLDataAdapter.Dispose()
                End Try

            End Get
        End Property

        ''' <summary>
        ''' Any non-null value is accepted; nothing here compares it with the format NewNoPegawai
        ''' produces.
        ''' </summary>
        Public Property Nopegawai() As System.Data.SqlTypes.SqlString
            Get
                ' Returns the key as last stored; reading it does not query the database.
                Return _nopegawai
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                ' Setter rule used by most properties below: a null value throws
                ' ArgumentOutOfRangeException, with the property name as the parameter name, and
                ' the field keeps its previous value. Only IsNull is tested, so an empty or blank
                ' string is accepted and stored.
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Nopegawai", "Nopegawai Can't be Null")
                Else
                    ' Storing a new key does not reload anything. The name and code fields still
                    ' belong to the previous employee until SelectOne or SelectforHeader is called
                    ' again.
                    _nopegawai = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' No select method here loads this value, so it holds only what a caller sets.
        ''' </summary>
        Public Property Nolamaran() As System.Data.SqlTypes.SqlString
            Get
                ' Until a caller sets it, the field holds the default SqlString, which reports
                ' IsNull, so this getter can return null even though the setter rejects null.
                Return _nolamaran
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Nolamaran", "Nolamaran Can't be Null")
                Else
                    _nolamaran = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Nip, Noabsensi and Nourutpajak are independent of Nopegawai; none is derived from it or
        ''' checked against it.
        ''' </summary>
        Public Property Nip() As System.Data.SqlTypes.SqlString
            Get
                Return _nip
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Nip", "Nip Can't be Null")
                Else
                    _nip = Value
                End If
            End Set
        End Property

        Public Property Noabsensi() As System.Data.SqlTypes.SqlString
            Get
                Return _noabsensi
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Noabsensi", "Noabsensi Can't be Null")
                Else
                    _noabsensi = Value
                End If
            End Set
        End Property

        Public Property Nourutpajak() As System.Data.SqlTypes.SqlString
            Get
                Return _nourutpajak
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Nourutpajak", "Nourutpajak Can't be Null")
                Else
                    _nourutpajak = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Both select methods overwrite this field directly, so a value set here is replaced by
        ''' the next load that finds a row.
        ''' </summary>
        Public Property Nama1() As System.Data.SqlTypes.SqlString
            Get
                Return _nama1
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Nama1", "Nama1 Can't be Null")
                Else
                    ' Because the select methods bypass this setter, the non-null guarantee covers
                    ' only values assigned through the property.
                    _nama1 = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Null is rejected, so a caller with no value must pass an empty string instead.
        ''' </summary>
        Public Property Nama2() As System.Data.SqlTypes.SqlString
            Get
                ' May reflect the last load rather than the last assignment, since both select
                ' methods write _nama2.
                Return _nama2
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Nama2", "Nama2 Can't be Null")
                Else
                    _nama2 = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same rule as Nama2: pass an empty string, not null, when there is no value.
        ''' </summary>
        Public Property Nama3() As System.Data.SqlTypes.SqlString
            Get
                Return _nama3
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Nama3", "Nama3 Can't be Null")
                Else
                    _nama3 = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Required as non-null even where no value applies; an empty string is the accepted form.
        ''' </summary>
        Public Property Gelardepan() As System.Data.SqlTypes.SqlString
            Get
                ' Loaded by SelectforHeader but not by SelectOne.
                Return _gelardepan
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Gelardepan", "Gelardepan Can't be Null")
                Else
                    _gelardepan = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Like Gelardepan, this is refreshed only by SelectforHeader, and SelectOne leaves it
        ''' unchanged.
        ''' </summary>
        Public Property Gelarbelakang() As System.Data.SqlTypes.SqlString
            Get
                Return _gelarbelakang
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Gelarbelakang", "Gelarbelakang Can't be Null")
                Else
                    _gelarbelakang = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Held as text, separate from Tgllahir; neither is checked against the other.
        ''' </summary>
        Public Property Tmplahir() As System.Data.SqlTypes.SqlString
            Get
                Return _tmplahir
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Tmplahir", "Tmplahir Can't be Null")
                Else
                    _tmplahir = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' SelectOne writes _kdseks directly from its kdseks column. Nothing here restricts the
        ''' value to a fixed set of codes.
        ''' </summary>
        Public Property Kdseks() As System.Data.SqlTypes.SqlString
            Get
                Return _kdseks
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kdseks", "Kdseks Can't be Null")
                Else
                    _kdseks = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' The code is stored without a lookup, so the class does not check that it exists
        ''' anywhere.
        ''' </summary>
        Public Property Kdagama() As System.Data.SqlTypes.SqlString
            Get
                Return _kdagama
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kdagama", "Kdagama Can't be Null")
                Else
                    _kdagama = Value
                End If
            End Set
        End Property

        Public Property Nmayah() As System.Data.SqlTypes.SqlString
            Get
                Return _nmayah
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Nmayah", "Nmayah Can't be Null")
                Else
                    _nmayah = Value
                End If
            End Set
        End Property

        Public Property Nmibu() As System.Data.SqlTypes.SqlString
            Get
                Return _nmibu
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Nmibu", "Nmibu Can't be Null")
                Else
                    _nmibu = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' SelectOne loads _jalan from its jalan column, so a value set here is replaced when
        ''' SelectOne finds a row.
        ''' </summary>
        Public Property Jalan() As System.Data.SqlTypes.SqlString
            Get
                Return _jalan
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)

                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Jalan", "Jalan Can't be Null")
                Else
                    _jalan = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Null is rejected; an empty string is stored when the value is absent.
        ''' </summary>
        Public Property Gang() As System.Data.SqlTypes.SqlString
            Get
                Return _gang
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Gang", "Gang Can't be Null")
                Else
                    _gang = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Kept as a string, so leading zeros are preserved. No digit check is made.
        ''' </summary>
        Public Property RT() As System.Data.SqlTypes.SqlString
            Get
                Return _rt
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("RT", "RT Can't be Null")
                Else
                    _rt = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Stored as text like RT, with no digit check either; RT and RW are independent of each
        ''' other.
        ''' </summary>
        Public Property RW() As System.Data.SqlTypes.SqlString
            Get
                Return _rw
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("RW", "RW Can't be Null")
                Else
                    _rw = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Phone numbers are kept as text, so a leading plus sign, leading zeros or separators are
        ''' stored exactly as given.
        ''' </summary>
        Public Property Notelepon() As System.Data.SqlTypes.SqlString
            Get
                Return _notelepon
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Notelepon", "Notelepon Can't be Null")
                Else
                    _notelepon = Value
                End If
            End Set
        End Property

        Public Property Nohp() As System.Data.SqlTypes.SqlString
            Get
                Return _nohp
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Nohp", "Nohp Can't be Null")
                Else
                    _nohp = Value
                End If
            End Set
        End Property

        Public Property Kelurahan() As System.Data.SqlTypes.SqlString
            Get
                Return _kelurahan
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kelurahan", "Kelurahan Can't be Null")
                Else
                    _kelurahan = Value
                End If
            End Set
        End Property

        Public Property Kecamatan() As System.Data.SqlTypes.SqlString
            Get
                Return _kecamatan
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kecamatan", "Kecamatan Can't be Null")
                Else
                    _kecamatan = Value
                End If
            End Set
        End Property

        Public Property Dati2() As System.Data.SqlTypes.SqlString
            Get
                Return _dati2
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Dati2", "Dati2 Can't be Null")
                Else
                    _dati2 = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' A string, so leading zeros are preserved; length and digits are not checked.
        ''' </summary>
        Public Property Kdpos() As System.Data.SqlTypes.SqlString
            Get
                Return _kdpos
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kdpos", "Kdpos Can't be Null")
                Else
                    _kdpos = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Stored without being compared with Kdpos, Dati2 or any other address field.
        ''' </summary>
        Public Property Kdpropinsi() As System.Data.SqlTypes.SqlString
            Get
                Return _kdpropinsi
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kdpropinsi", "Kdpropinsi Can't be Null")
                Else
                    _kdpropinsi = Value
                End If
            End Set
        End Property

        Public Property Kdpendidikan() As System.Data.SqlTypes.SqlString
            Get
                Return _kdpendidikan
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kdpendidikan", "Kdpendidikan Can't be Null")
                Else
                    _kdpendidikan = Value
                End If
            End Set
        End Property

        Public Property Kdstatuspegawai() As System.Data.SqlTypes.SqlString
            Get
                Return _kdstatuspegawai
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kdstatuspegawai", "Kdstatuspegawai Can't be Null")
                Else
                    _kdstatuspegawai = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Stored as text; nothing here parses it or limits its range. Masakerjabln follows the
        ''' same rule.
        ''' </summary>
        Public Property Masakerjathn() As System.Data.SqlTypes.SqlString
            Get
                Return _masakerjathn
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Masakerjathn", "Masakerjathn Can't be Null")
                Else
                    _masakerjathn = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Not tied to Masakerjathn: a month count of 12 or more is stored as given and is not
        ''' carried into years.
        ''' </summary>
        Public Property Masakerjabln() As System.Data.SqlTypes.SqlString
            Get
                Return _masakerjabln
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Masakerjabln", "Masakerjabln Can't be Null")
                Else
                    _masakerjabln = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Kept as text, so leading zeros and separators survive unchanged; no format check is
        ''' made.
        ''' </summary>
        Public Property Norekening() As System.Data.SqlTypes.SqlString
            Get
                Return _norekening
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Norekening", "Norekening Can't be Null")
                Else
                    _norekening = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Stored exactly as given; punctuation and length are not checked.
        ''' </summary>
        Public Property Npwp() As System.Data.SqlTypes.SqlString
            Get
                Return _npwp
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Npwp", "Npwp Can't be Null")
                Else
                    _npwp = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Not refreshed by SelectforHeader, which loads only the current rank code into
        ''' _kdgolongan.
        ''' </summary>
        Public Property Kdgolonganawal() As System.Data.SqlTypes.SqlString
            Get
                Return _kdgolonganawal
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kdgolonganawal", "Kdgolonganawal Can't be Null")
                Else
                    _kdgolonganawal = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' SelectforHeader refreshes this together with NmGolongan. Setting it here does not update
        ''' NmGolongan, which keeps the name from the last load until SelectforHeader runs again.
        ''' </summary>
        Public Property Kdgolongan() As System.Data.SqlTypes.SqlString
            Get
                Return _kdgolongan
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kdgolongan", "Kdgolongan Can't be Null")
                Else
                    _kdgolongan = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' No select method here loads KdSebutan; it holds only what a caller assigns.
        ''' </summary>
        Public Property KdSebutan() As System.Data.SqlTypes.SqlString
            Get
                Return _kdSebutan
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdSebutan", "KdSebutan Can't be Null")
                Else
                    _kdSebutan = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Loaded by SelectforHeader alongside NmDirektorat. Changing it here leaves NmDirektorat
        ''' showing the previous directorate's name.
        ''' </summary>
        Public Property Kddirektorat() As System.Data.SqlTypes.SqlString
            Get
                Return _kddirektorat
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kddirektorat", "Kddirektorat Can't be Null")
                Else
                    _kddirektorat = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same pattern as Kddirektorat: NmBagian follows this code only when SelectforHeader
        ''' reloads both.
        ''' </summary>
        Public Property Kdbagian() As System.Data.SqlTypes.SqlString
            Get
                Return _kdbagian
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kdbagian", "Kdbagian Can't be Null")
                Else
                    _kdbagian = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' NmJabatan is loaded with this code by SelectforHeader and is not updated when the code
        ''' is set here.
        ''' </summary>
        Public Property Kdjabatan() As System.Data.SqlTypes.SqlString
            Get
                Return _kdjabatan
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kdjabatan", "Kdjabatan Can't be Null")
                Else
                    _kdjabatan = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' A separate code from Kdjabatan. SelectforHeader does not load it, and NmJabatan does not
        ''' follow it.
        ''' </summary>
        Public Property Kdjabatanlain() As System.Data.SqlTypes.SqlString
            Get
                Return _kdjabatanlain
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kdjabatanlain", "Kdjabatanlain Can't be Null")
                Else
                    _kdjabatanlain = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Kdipel and the Tdkipel flag are stored independently; setting one neither checks nor
        ''' changes the other.
        ''' </summary>
        Public Property Kdipel() As System.Data.SqlTypes.SqlString
            Get
                Return _kdipel
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kdipel", "Kdipel Can't be Null")
                Else
                    _kdipel = Value
                End If
            End Set
        End Property

        Public Property Kdjenistenaga() As System.Data.SqlTypes.SqlString
            Get
                Return _kdjenistenaga
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kdjenistenaga", "Kdjenistenaga Can't be Null")
                Else
                    _kdjenistenaga = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Separate from Kdpendidikan, and no link is kept between the two codes.
        ''' </summary>
        Public Property Kdpendidikanprofil() As System.Data.SqlTypes.SqlString
            Get
                Return _kdpendidikanprofil
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kdpendidikanprofil", "Kdpendidikanprofil Can't be Null")
                Else
                    _kdpendidikanprofil = Value
                End If
            End Set
        End Property

        Public Property Kdtenagaprofil() As System.Data.SqlTypes.SqlString
            Get
                Return _kdtenagaprofil
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kdtenagaprofil", "Kdtenagaprofil Can't be Null")
                Else
                    _kdtenagaprofil = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Holds a string, not image bytes; its content is not checked here.
        ''' </summary>
        Public Property Photo() As System.Data.SqlTypes.SqlString
            Get
                Return _photo
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Photo", "Photo Can't be Null")
                Else
                    _photo = Value
                End If
            End Set
        End Property

        Public Property Kdjam() As System.Data.SqlTypes.SqlString
            Get
                Return _kdjam
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kdjam", "Kdjam Can't be Null")
                Else
                    _kdjam = Value
                End If
            End Set
        End Property

        Public Property Stperson() As System.Data.SqlTypes.SqlString
            Get
                Return _stperson
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Stperson", "Stperson Can't be Null")
                Else
                    _stperson = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Stpajak and the Pajak flag are independent; nothing keeps them consistent.
        ''' </summary>
        Public Property Stpajak() As System.Data.SqlTypes.SqlString
            Get
                Return _stpajak
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Stpajak", "Stpajak Can't be Null")
                Else
                    _stpajak = Value
                End If
            End Set
        End Property

        Public Property Kdstkawin() As System.Data.SqlTypes.SqlString
            Get
                Return _kdstkawin
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kdstkawin", "Kdstkawin Can't be Null")
                Else
                    _kdstkawin = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Stored as text and not parsed here.
        ''' </summary>
        Public Property Periodecutitahunan() As System.Data.SqlTypes.SqlString
            Get
                Return _periodecutitahunan
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Periodecutitahunan", "Periodecutitahunan Can't be Null")
                Else
                    _periodecutitahunan = Value
                End If
            End Set
        End Property

        Public Property Formasi() As System.Data.SqlTypes.SqlString
            Get
                Return _formasi
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Formasi", "Formasi Can't be Null")
                Else
                    _formasi = Value
                End If
            End Set
        End Property

        Public Property Kelompokgaji() As System.Data.SqlTypes.SqlString
            Get
                Return _kelompokgaji
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kelompokgaji", "Kelompokgaji Can't be Null")
                Else
                    _kelompokgaji = Value
                End If
            End Set
        End Property

        Public Property Kelompokkwi() As System.Data.SqlTypes.SqlString
            Get
                Return _kelompokkwi
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kelompokkwi", "Kelompokkwi Can't be Null")
                Else
                    _kelompokkwi = Value
                End If
            End Set
        End Property

        Public Property Nojamsostek() As System.Data.SqlTypes.SqlString
            Get
                Return _nojamsostek
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Nojamsostek", "Nojamsostek Can't be Null")
                Else
                    _nojamsostek = Value
                End If
            End Set
        End Property

        Public Property Nokwi() As System.Data.SqlTypes.SqlString
            Get
                Return _nokwi
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Nokwi", "Nokwi Can't be Null")
                Else
                    _nokwi = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Statusrl4 and Jnstatrl4 are separate strings, and neither is validated against the
        ''' other.
        ''' </summary>
        Public Property Statusrl4() As System.Data.SqlTypes.SqlString
            Get
                Return _statusrl4
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Statusrl4", "Statusrl4 Can't be Null")
                Else
                    _statusrl4 = Value
                End If
            End Set
        End Property

        Public Property Jnstatrl4() As System.Data.SqlTypes.SqlString
            Get
                Return _jnstatrl4
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Jnstatrl4", "Jnstatrl4 Can't be Null")
                Else
                    _jnstatrl4 = Value
                End If
            End Set
        End Property

        Public Property Kdjobdescription() As System.Data.SqlTypes.SqlString
            Get
                Return _kdjobdescription
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kdjobdescription", "Kdjobdescription Can't be Null")
                Else
                    _kdjobdescription = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Kdbank and Norekening are stored separately, so a bank code can be set without an
        ''' account number and vice versa.
        ''' </summary>
        Public Property Kdbank() As System.Data.SqlTypes.SqlString
            Get
                Return _kdbank
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kdbank", "Kdbank Can't be Null")
                Else
                    _kdbank = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Golongandarah and Rhesus are kept as two separate strings and are not combined or
        ''' checked here.
        ''' </summary>
        Public Property Golongandarah() As System.Data.SqlTypes.SqlString
            Get
                Return _golongandarah
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Golongandarah", "Golongandarah Can't be Null")
                Else
                    _golongandarah = Value
                End If
            End Set
        End Property

        Public Property Rhesus() As System.Data.SqlTypes.SqlString
            Get
                Return _rhesus
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Rhesus", "Rhesus Can't be Null")
                Else
                    _rhesus = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Loaded by SelectforHeader along with NmKelas; setting this does not change NmKelas.
        ''' </summary>
        Public Property Kdkelas() As System.Data.SqlTypes.SqlString
            Get
                Return _kdkelas
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kdkelas", "Kdkelas Can't be Null")
                Else
                    _kdkelas = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Required. Nothing compares it with Tglmasuk or any other date.
        ''' </summary>
        Public Property Tgllahir() As System.Data.SqlTypes.SqlDateTime
            Get
                ' After SelectOne finds a row, this holds the loaded birth date unless the column
                ' was null, in which case the earlier value remains.
                Return _tgllahir
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlDateTime)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Tgllahir", "Tgllahir Can't be Null")
                Else
                    ' SelectOne writes _tgllahir directly, bypassing this check. A non-null
                    ' SqlDateTime is already within its type's range, so nothing further is
                    ' checked here.
                    _tgllahir = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Required because NewNoPegawai reads its Value; a null here would make that property
        ''' fail.
        ''' </summary>
        Public Property Tglmasuk() As System.Data.SqlTypes.SqlDateTime
            Get
                Return _tglmasuk
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlDateTime)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Tglmasuk", "Tglmasuk Can't be Null")
                Else
                    ' Changing this date changes the prefix of the next NewNoPegawai read, but not
                    ' its sequence part, which comes from the database maximum alone.
                    _tglmasuk = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Unlike Tgllahir, Tglmasuk and Tglpensiun, this accepts null, so assigning
        ''' SqlDateTime.Null clears it.
        ''' </summary>
        Public Property Tglpegawai() As System.Data.SqlTypes.SqlDateTime
            Get
                Return _tglpegawai
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlDateTime)
                ' Stored with no null or range check; only the SqlDateTime type itself limits the
                ' value.
                _tglpegawai = Value
            End Set
        End Property

        ''' <summary>
        ''' Accepts null. Nothing checks its order against Tglakhirkontrak, so an end before the
        ''' start is stored as given.
        ''' </summary>
        Public Property Tglawalkontrak() As System.Data.SqlTypes.SqlDateTime
            Get
                Return _tglawalkontrak
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlDateTime)
                _tglawalkontrak = Value
            End Set
        End Property

        ''' <summary>
        ''' Accepts null and is not compared with Tglawalkontrak.
        ''' </summary>
        Public Property Tglakhirkontrak() As System.Data.SqlTypes.SqlDateTime
            Get
                Return _tglakhirkontrak
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlDateTime)
                _tglakhirkontrak = Value
            End Set
        End Property

        ''' <summary>
        ''' Accepts null like the contract dates, so assigning SqlDateTime.Null clears it.
        ''' </summary>
        Public Property Tglkgb() As System.Data.SqlTypes.SqlDateTime
            Get
                Return _tglkgb
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlDateTime)
                _tglkgb = Value
            End Set
        End Property

        ''' <summary>
        ''' Accepts null, so it can be cleared. Aktif is not changed when this is set.
        ''' </summary>
        Public Property Tglkeluar() As System.Data.SqlTypes.SqlDateTime
            Get
                Return _tglkeluar
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlDateTime)
                _tglkeluar = Value
            End Set
        End Property

        ''' <summary>
        ''' Required, while neighbouring dates such as Tglkeluar accept null.
        ''' </summary>
        Public Property Tglpensiun() As System.Data.SqlTypes.SqlDateTime
            Get
                Return _tglpensiun
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlDateTime)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Tglpensiun", "Tglpensiun Can't be Null")
                Else
                    ' Not compared with Tgllahir or Tglmasuk, so a date earlier than either is
                    ' stored as given.
                    _tglpensiun = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Accepts null, and setting it does not change Kdgolongan or Kdgolonganawal.
        ''' </summary>
        Public Property Tglnaikgolongan() As System.Data.SqlTypes.SqlDateTime
            Get
                Return _tglnaikgolongan
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlDateTime)
                _tglnaikgolongan = Value
            End Set
        End Property

        ''' <summary>
        ''' Accepts null, and it is not checked against Nojamsostek, so either can be set without
        ''' the other.
        ''' </summary>
        Public Property Tgljamsostek() As System.Data.SqlTypes.SqlDateTime
            Get
                Return _tgljamsostek
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlDateTime)
                _tgljamsostek = Value
            End Set
        End Property

        ''' <summary>
        ''' Required. It is supplied by the caller; nothing here fills it in automatically.
        ''' </summary>
        Public Property Tglupdate() As System.Data.SqlTypes.SqlDateTime
            Get
                Return _tglupdate
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlDateTime)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Tglupdate", "Tglupdate Can't be Null")
                Else
                    ' Nothing orders it against Tglinsert, so an update stamp earlier than the
                    ' insert stamp is stored.
                    _tglupdate = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Required and supplied by the caller, like Tglupdate.
        ''' </summary>
        Public Property Tglinsert() As System.Data.SqlTypes.SqlDateTime
            Get
                Return _tglinsert
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlDateTime)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Tglinsert", "Tglinsert Can't be Null")
                Else
                    _tglinsert = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Independent of Tglkeluar; setting one does not change the other.
        ''' </summary>
        Public Property Aktif() As System.Data.SqlTypes.SqlBoolean
            Get
                Return _aktif
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Aktif", "Aktif Can't be Null")
                Else
                    ' Setting Aktif to False leaves Tglkeluar and Tglpensiun unchanged; any such
                    ' dates must be set separately.
                    _aktif = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Shift is stored independently of Kdjam; neither is checked against the other.
        ''' </summary>
        Public Property Shift() As System.Data.SqlTypes.SqlBoolean
            Get
                Return _shift
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Shift", "Shift Can't be Null")
                Else
                    _shift = Value
                End If
            End Set
        End Property

        Public Property KdLokasiRekrut() As System.Data.SqlTypes.SqlString
            Get
                Return _kdlokasirekrut
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdLokasiRekrut", "KdLokasiRekrut Can't be Null")
                Else
                    _kdlokasirekrut = Value
                End If
            End Set
        End Property

        Public Property Kdwilayah() As System.Data.SqlTypes.SqlString
            Get
                Return _kdwilayah
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    ' The exception names the parameter KdWilayah, with a capital W, so code that
                    ' inspects ParamName must use that spelling rather than the property name
                    ' Kdwilayah.
                    Throw New ArgumentOutOfRangeException("KdWilayah", "Kdwilayah Can't be Null")
                Else
                    _kdwilayah = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Lawal and Lakhir are separate flags that may both be True at once, and nothing ties them
        ''' to Tglawalkontrak or Tglakhirkontrak.
        ''' </summary>
        Public Property Lawal() As System.Data.SqlTypes.SqlBoolean
            Get
                Return _lawal
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Lawal", "Lawal Can't be Null")
                Else
                    _lawal = Value
                End If
            End Set
        End Property

        Public Property Lakhir() As System.Data.SqlTypes.SqlBoolean
            Get
                Return _lakhir
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Lakhir", "Lakhir Can't be Null")
                Else
                    _lakhir = Value
                End If
            End Set
        End Property

        Public Property Sekolah() As System.Data.SqlTypes.SqlBoolean
            Get
                Return _sekolah
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Sekolah", "Sekolah Can't be Null")
                Else
                    _sekolah = Value
                End If
            End Set
        End Property

        Public Property Tdkipel() As System.Data.SqlTypes.SqlBoolean
            Get
                Return _tdkipel
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Tdkipel", "Tdkipel Can't be Null")
                Else
                    _tdkipel = Value
                End If
            End Set
        End Property

        Public Property Pajak() As System.Data.SqlTypes.SqlBoolean
            Get
                Return _pajak
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Pajak", "Pajak Can't be Null")
                Else
                    _pajak = Value
                End If
            End Set
        End Property

        Public Property Lotomatis() As System.Data.SqlTypes.SqlBoolean
            Get
                Return _lotomatis
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Lotomatis", "Lotomatis Can't be Null")
                Else
                    _lotomatis = Value
                End If
            End Set
        End Property

        Public Property Suster() As System.Data.SqlTypes.SqlBoolean
            Get
                Return _suster
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Suster", "Suster Can't be Null")
                Else
                    _suster = Value
                End If
            End Set
        End Property

        Public Property Prosesgaji() As System.Data.SqlTypes.SqlBoolean
            Get
                Return _prosesgaji
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Prosesgaji", "Prosesgaji Can't be Null")
                Else
                    _prosesgaji = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Only null is rejected; negative and fractional values are stored.
        ''' </summary>
        Public Property Sisacutitahunan() As System.Data.SqlTypes.SqlDouble
            Get
                Return _sisacutitahunan
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Sisacutitahunan", "Sisacutitahunan Can't be Null")
                Else
                    ' SqlDouble cannot hold NaN or infinity, so converting such a Double to
                    ' SqlDouble throws OverflowException before this setter runs. A value of 2.5
                    ' is stored as 2.5.
                    _sisacutitahunan = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Stored as given; nothing here compares or increments it.
        ''' </summary>
        Public Property Versi() As System.Data.SqlTypes.SqlString
            Get
                Return _versi
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Versi", "Versi Can't be Null")
                Else
                    _versi = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Any SqlInt16 value is accepted, including negatives.
        ''' </summary>
        Public Property Level_() As System.Data.SqlTypes.SqlInt16
            Get
                Return _level_
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlInt16)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Level_", "Level_ Can't be Null")
                Else
                    _level_ = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Read-only. The read-only properties from here through jthTmpCutiBesar have no setter, so
        ''' callers cannot change them through this class.
        ''' </summary>
        Public ReadOnly Property NamaPegawai() As System.Data.SqlTypes.SqlString
            Get
                ' Returns the combined name from the last SelectforHeader load. It is not rebuilt
                ' when Nama1, Nama2, Nama3 or the titles are changed through their setters.
                Return _NamaPegawai
            End Get
        End Property

        Public ReadOnly Property NmGolongan() As System.Data.SqlTypes.SqlString
            Get
                ' Reflects the rank code at the last header load, not Kdgolongan as currently set.
                Return _NmGolongan
            End Get
        End Property

        Public ReadOnly Property NmJabatan() As System.Data.SqlTypes.SqlString
            Get
                Return _NmJabatan
            End Get
        End Property

        Public ReadOnly Property NmDirektorat() As System.Data.SqlTypes.SqlString
            Get
                Return _NmDirektorat
            End Get
        End Property

        Public ReadOnly Property NmBagian() As System.Data.SqlTypes.SqlString
            Get
                ' Like NmDirektorat and NmJabatan, this shows the name loaded by SelectforHeader
                ' and does not follow later changes to its code.
                Return _NmBagian
            End Get
        End Property

        ''' <summary>
        ''' Returned as a string, not a date, so no date check or conversion applies.
        ''' </summary>
        Public ReadOnly Property jthTmpCutiBesar() As System.Data.SqlTypes.SqlString
            Get
                Return _jthTmpCutiBesar
            End Get
        End Property

        ''' <summary>
        ''' Stored with the precision and scale it arrives with; nothing here rounds it.
        ''' </summary>
        Public Property Counterpic() As System.Data.SqlTypes.SqlDecimal
            Get
                Return _counterpic
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlDecimal)
                If Value.IsNull Then
                    ' This message reads "can't be NULL", worded differently from the other
                    ' setters, so any check on the message text must allow for it.
                    Throw New ArgumentOutOfRangeException("Counterpic", "Counterpic can't be NULL")
                Else
                    _counterpic = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Only null is rejected, so zero and negative values are stored.
        ''' </summary>
        Public Property Tiket() As System.Data.SqlTypes.SqlInt16
            Get
                Return _tiket
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlInt16)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Tiket", "Tiket Can't be Null")
                Else
                    _tiket = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Required. The caller must supply it; nothing here fills it in.
        ''' </summary>
        Public Property Usrinsert() As System.Data.SqlTypes.SqlString
            Get
                Return _usrinsert
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Usrinsert", "Usrinsert Can't be Null")
                Else
                    ' Not compared with Usrupdate; both are free text, and neither is filled in
                    ' automatically.
                    _usrinsert = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Required and supplied by the caller, like Usrinsert.
        ''' </summary>
        Public Property Usrupdate() As System.Data.SqlTypes.SqlString
            Get
                Return _usrupdate
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Usrupdate", "Usrupdate Can't be Null")
                Else
                    _usrupdate = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Read-only, so callers cannot set it through this class.
        ''' </summary>
        Public ReadOnly Property TglProses() As System.Data.SqlTypes.SqlDateTime
            Get
                Return _tglproses
            End Get
        End Property

        ''' <summary>
        ''' Unlike Kdkelas, this accepts null, and it is not kept in step with Kdkelas.
        ''' </summary>
        Public Property NmKelas() As System.Data.SqlTypes.SqlString
            Get
                Return _nmkelas
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                ' No null check, so SqlString.Null is stored as given; SelectforHeader also writes
                ' this field from its NmKelas column, replacing whatever was set here.
                _nmkelas = Value
            End Set
        End Property

#End Region

    End Class

End Namespace
