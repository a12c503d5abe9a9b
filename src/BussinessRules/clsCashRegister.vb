' Keeps one header record keyed by Nobukti, plus the fields of one of its detail lines, in memory,
' and moves them to and from SQL Server through stored procedures. A second class reads the
' closing flags of a date. Callers fill the header properties, whose setters mostly reject Null,
' and then call Insert, Update, Delete or Void. Each of these builds a SqlCommand on the inherited
' _mainConnection, opens it, runs one procedure and closes it again. SelectOne and SelectByCounter
' go the other way, copying the first returned row back into the fields. NewTransactionNumber
' builds the next document number from the highest stored one.
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Text
Imports DRAVANIX.Common.Framework
Imports DRAVANIX.Common

Namespace BussinessRules

''' <summary>
''' State lives in private Sql* fields, and their default values report IsNull as True. A field that
''' is never set or loaded is therefore passed to the procedures as a Null value rather than as an
''' empty string, zero or False.
''' </summary>
Public Class cashHd
    Inherits BRInteractionBase

    ''' <summary>
    ''' Header fields are read by Insert, Update, Delete and Void and written back by SelectOne.
    ''' Posting and Batal are sent only by Void.
    ''' </summary>
    Private _posting As SqlBoolean
    Private _ppn As SqlBoolean
    Private _batal As SqlBoolean
    Private _updater, _kdsupplier, _nofpajak, _tglfpajak, _nobukti, _jam As SqlString
    Private _kdgudang, _kdlokasi, _ket As SqlString
    Private _tgl, _lupdate1 As SqlDateTime
    Private _fppn As SqlDouble
    'detail
    Private _counterdt As SqlGuid
    ''' <summary>
    ''' Detail-line fields, used by SelectByCounter, which reads _nobukti and _counterdt and writes
    ''' back the counter, item code, units, factor and price.
    ''' </summary>
    Private _nobatchdt, _nmbarangdt, _kdbarangdt As SqlString
    Private _satuankc, _satuanbs, _satuandt As SqlString
    Private _diskondt, _qtydt, _faktordt As SqlDouble
    ''' <summary>
    ''' Holds either Nothing or a boxed SqlDouble, so a value that was never set can be told apart
    ''' from a stored one; DiskonHD unboxes it.
    ''' </summary>
    Private _diskonhd As Object 'sqlDouble
    Private _hargadt As SqlMoney
    Private _expireddt As SqlDateTime
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Stores the connection string in the inherited ConnectionString property; with the
    ''' parameterless constructor the caller has to set it before any command runs.
    ''' </summary>
    Public Sub New(ByVal strConnectionString As String)
        ConnectionString = strConnectionString
    End Sub

    ''' <summary>
    ''' Sends thirteen header fields as input parameters and returns True only after ExecuteNonQuery
    ''' completes. Any exception is published, and the function then ends without a Return, which
    ''' gives the default False.
    ''' </summary>
    Public Overrides Function Insert() As Boolean
        Dim instance As SqlCommand = New SqlCommand
        With instance
            .CommandText = "spfm_PembCashHD_Insert"
            .CommandType = CommandType.StoredProcedure
            ' _mainConnection is shared by every method of the object and opened once per call, so
            ' it must be closed when a call starts, because Open on an already open SqlConnection
            ' throws.
            .Connection = _mainConnection
            Try
                ' The long SqlParameter constructor takes name, type, size, direction,
                ' nullability, precision, scale, source column, row version and value. For a
                ' direct stored procedure call, the source column and row version play no part.
                .Parameters.Add(New SqlParameter("@snobukti", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))
                .Parameters.Add(New SqlParameter("@datgl", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tgl))
                ' @stglfpajak below is a Char(10) string, not a DateTime, so TglFPajak carries its
                ' date only as text in whatever layout the caller writes.
                .Parameters.Add(New SqlParameter("@sjam", SqlDbType.Char, 4, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _jam))
                .Parameters.Add(New SqlParameter("@skdsupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdsupplier))
                .Parameters.Add(New SqlParameter("@snofpajak", SqlDbType.Char, 20, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nofpajak))
                .Parameters.Add(New SqlParameter("@stglfpajak", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _tglfpajak))
                .Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
                .Parameters.Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
                .Parameters.Add(New SqlParameter("@bppn", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _ppn))
                .Parameters.Add(New SqlParameter("@fppn", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _fppn))
                .Parameters.Add(New SqlParameter("@sket", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _ket))
                .Parameters.Add(New SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _lupdate1))
                .Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))
                ' Opening inside Try means a failed Open is published just like a failed
                ' procedure, and Finally still runs Close, which does nothing harmful on a closed
                ' connection.
                _mainConnection.Open()
                .ExecuteNonQuery()
                Return True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                ' Close and Dispose run on both paths, even after Return True, because Finally
                ' runs before the return completes.
                _mainConnection.Close()
                .Dispose()
            End Try
        End With
    End Function


    ''' <summary>
    ''' Sends the same thirteen parameters in the same order as Insert, so a column added to one
    ''' procedure call needs adding to the other. The result and error handling match Insert.
    ''' </summary>
    Public Overrides Function Update() As Boolean
        Dim instance As SqlCommand = New SqlCommand
        With instance
            .CommandText = "spfm_PembCashHD_Update"
            .CommandType = CommandType.StoredProcedure
            .Connection = _mainConnection
            Try
                .Parameters.Add(New SqlParameter("@snobukti", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))
                .Parameters.Add(New SqlParameter("@datgl", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tgl))
                .Parameters.Add(New SqlParameter("@sjam", SqlDbType.Char, 4, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _jam))
                .Parameters.Add(New SqlParameter("@skdsupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdsupplier))
                .Parameters.Add(New SqlParameter("@snofpajak", SqlDbType.Char, 20, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nofpajak))
                .Parameters.Add(New SqlParameter("@stglfpajak", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _tglfpajak))
                .Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
                .Parameters.Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
                .Parameters.Add(New SqlParameter("@bppn", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _ppn))
                .Parameters.Add(New SqlParameter("@fppn", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _fppn))
                .Parameters.Add(New SqlParameter("@sket", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _ket))
                .Parameters.Add(New SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _lupdate1))
                .Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))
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
    ''' Only Nobukti is sent, so no other field has to be set first; an unset Nobukti goes out as
    ''' its Null default.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        Dim instance As SqlCommand = New SqlCommand
        With instance
            .CommandText = "spfm_PembCashHD_Delete"
            .CommandType = CommandType.StoredProcedure
            .Connection = _mainConnection
            Try
                .Parameters.Add(New SqlParameter("@snobukti", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))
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
    ''' Sends Nobukti with the Batal and Posting flags exactly as they stand in memory. Neither
    ''' setter rejects Null, so a flag never set or loaded goes out as Null rather than False, while
    ''' SelectOne fills both from the stored row.
    ''' </summary>
    Public Function Void() As Boolean
        Dim instance As SqlCommand = New SqlCommand
        With instance
            .CommandText = "spfm_PembCashHD_Void"
            .CommandType = CommandType.StoredProcedure
            .Connection = _mainConnection
            Try
                .Parameters.Add(New SqlParameter("@snobukti", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))
                .Parameters.Add(New SqlParameter("@bbatal", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _batal))
                .Parameters.Add(New SqlParameter("@bposting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _posting))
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
    ''' Fills a table with every row the procedure returns. On error the exception is published and
    ''' the function returns Nothing, since SelectAll is then never assigned.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable
        Dim instance As SqlCommand = New SqlCommand
        With instance
            .CommandText = "spfm_PembCashHD_SelectAll"
            .CommandType = CommandType.StoredProcedure
            Dim retVal As New DataTable("fm_hdpembcash")
            ' The adapter holds a reference to the command, so the Connection set on the next line
            ' is still the one Fill uses.
            Dim da As New SqlDataAdapter(instance)
            .Connection = _mainConnection
            Try
                _mainConnection.Open()
                da.Fill(retVal)
                SelectAll = retVal
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                .Dispose()
                da.Dispose()
            End Try
        End With
    End Function

    ''' <summary>
    ''' Loads the row of the current Nobukti into the fields. Returns the table, empty when no row
    ''' matches, or Nothing when an error was published.
    ''' </summary>
    Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        ' Only columns that are not DBNull overwrite a field, so a DBNull column leaves whatever
        ' the field held before, such as a value from a previously loaded record.
        Dim table As DataTable = ExecuteTable("spfm_PembCashHD_SelectOne", New SqlParameter("@snobukti", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            With table.Rows(0)
                If Not IsDBNull(.Item("nobukti")) Then _nobukti = CStr(.Item("nobukti"))
                If Not IsDBNull(.Item("tgl")) Then _tgl = CDate(.Item("tgl"))
                If Not IsDBNull(.Item("jam")) Then _jam = CStr(.Item("jam"))
                If Not IsDBNull(.Item("kdsupplier")) Then _kdsupplier = CStr(.Item("kdsupplier"))
                If Not IsDBNull(.Item("nofpajak")) Then _nofpajak = CStr(.Item("nofpajak"))
                If Not IsDBNull(.Item("tglfpajak")) Then _tglfpajak = CStr(.Item("tglfpajak"))
                If Not IsDBNull(.Item("kdgudang")) Then _kdgudang = CStr(.Item("kdgudang"))
                If Not IsDBNull(.Item("kdlokasi")) Then _kdlokasi = CStr(.Item("kdlokasi"))
                If Not IsDBNull(.Item("ppn")) Then _ppn = CBool(.Item("ppn"))
                If Not IsDBNull(.Item("fppn")) Then _fppn = CDbl(.Item("fppn"))
                If Not IsDBNull(.Item("ket")) Then _ket = CStr(.Item("ket"))
                If Not IsDBNull(.Item("lupdate1")) Then _lupdate1 = CDate(.Item("lupdate1"))
                If Not IsDBNull(.Item("updater")) Then _updater = CStr(.Item("updater"))
                If Not IsDBNull(.Item("posting")) Then _posting = CBool(.Item("posting"))
                If Not IsDBNull(.Item("batal")) Then _batal = CBool(.Item("batal"))
            End With
        End If
        Return table
    End Function


    ''' <summary>
    ''' Builds the next number as "PC", then the two-digit year of tglTrans, then a six-digit
    ''' running number. Example: if the stored maximum ends in 000041, the result is PC, the year
    ''' digits and 000042. If the maximum is empty, the counter restarts at 000001.
    ''' </summary>
    Public ReadOnly Property NewTransactionNumber(ByVal tglTrans As DateTime) As SqlString
        Get
            Dim instance As SqlCommand = New SqlCommand()
            Dim lastTrans As String
            Dim sNomor As String
            Dim sqlString As New StringBuilder()
            With instance
                .CommandText = "spfm_PembCashHD_GetMaxNoBukti"
                .CommandType = CommandType.StoredProcedure
                Dim retVal As New DataTable("fm_hdpembcash")
                Dim da As New SqlDataAdapter(instance)
                .Connection = _mainConnection
                Try
                    ' The full date goes to the procedure, while only its year is used in the
                    ' prefix built below.
                    .Parameters.Add(New SqlParameter("@datgltrans", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, tglTrans))
                    _mainConnection.Open()
                    da.Fill(retVal)
                    ' When no row comes back, or an error is published, the getter ends without a
                    ' Return and yields the default SqlString, which is Null.
                    If retVal.Rows.Count > 0 Then
                        ' CStr throws on a DBNull noBuktiMax, which is then published, so only an
                        ' empty or blank value leads to the restart at 000001.
                        sNomor = CStr(retVal.Rows(0).Item("noBuktiMax"))

                        If Len(Trim(sNomor)) > 0 Then
                            ' Right takes the last six characters of the trimmed maximum as the
                            ' counter and ignores the rest. CInt throws if those characters are
                            ' not numeric. The format 0##### pads to six digits, and a counter
                            ' past 999999 gives seven.
                            lastTrans = "PC" & Format(tglTrans, "yy") & Format((CInt(Right(sNomor.Trim(), 6)) + 1), "0#####")
                        Else
                            lastTrans = "PC" & Format(tglTrans, "yy") & Format(1, "0#####")
                        End If
                        Return New SqlTypes.SqlString(lastTrans)
                    End If
                Catch ex As Exception
                    ExceptionManager.Publish(ex)
                Finally
                    _mainConnection.Close()
                    .Dispose()
                    da.Dispose()
                End Try
            End With
        End Get
    End Property


    ''' <summary>
    ''' Like most setters in this class, rejects SqlString.Null with ArgumentOutOfRangeException, so
    ''' a field can stay Null only by never being set. Empty and over-long strings are accepted
    ''' here.
    ''' </summary>
    Public Property Nobukti() As SqlString
        Get
            Return _nobukti
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Nobukti", "Nobukti can't be NULL")
            Else
                _nobukti = Value
            End If
        End Set
    End Property
    Public Property Tgl() As SqlDateTime
        Get
            Return _tgl
        End Get
        Set(ByVal Value As SqlDateTime)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Tgl", "Tgl can't be NULL")
            Else
                _tgl = Value
            End If
        End Set
    End Property
    Public Property Jam() As SqlString
        Get
            Return _jam
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Jam", "Jam supplier can't be NULL")
            Else
                _jam = Value
            End If
        End Set
    End Property
    Public Property Kdsupplier() As SqlString
        Get
            Return _kdsupplier
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Kdsupplier", "Kdsupplier can't be NULL")
            Else
                _kdsupplier = Value
            End If
        End Set
    End Property
    Public Property NoFPajak() As SqlString
        Get
            Return _nofpajak
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("NoFPajak", "NoFPajak can't be NULL")
            Else
                _nofpajak = Value
            End If
        End Set
    End Property
    Public Property TglFPajak() As SqlString
        Get
            Return _tglfpajak
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("TglFPajak", "TglFPajak can't be NULL")
            Else
                _tglfpajak = Value
            End If
        End Set
    End Property
    Public Property Kdgudang() As SqlString
        Get
            Return _kdgudang
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Kdgudang", "Kdgudang can't be NULL")
            Else
                _kdgudang = Value
            End If
        End Set
    End Property
    Public Property Kdlokasi() As SqlString
        Get
            Return _kdlokasi
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Kdlokasi", "Kdlokasi can't be NULL")
            Else
                _kdlokasi = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Accepts Null, unlike the string, number and date properties; Posting, Batal and CounterDt
    ''' behave the same way.
    ''' </summary>
    Public Property Ppn() As SqlBoolean
        Get
            Return _ppn
        End Get
        Set(ByVal Value As SqlBoolean)
            _ppn = Value
        End Set
    End Property
    Public Property FPPn() As SqlDouble
        Get
            Return _fppn
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("FPPn", "FPPn can't be NULL")
            Else
                _fppn = Value
            End If
        End Set
    End Property
    Public Property Ket() As SqlString
        Get
            Return _ket
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Ket", "Ket can't be NULL")
            Else
                _ket = Value
            End If
        End Set
    End Property

    Public Property Posting() As SqlBoolean
        Get
            Return _posting
        End Get
        Set(ByVal Value As SqlBoolean)
            _posting = Value
        End Set
    End Property
    Public Property Lupdate1() As SqlDateTime
        Get
            Return _lupdate1
        End Get
        Set(ByVal Value As SqlDateTime)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Lupdate1", "Lupdate1 can't be NULL")
            Else
                _lupdate1 = Value
            End If
        End Set
    End Property
    Public Property Updater() As SqlString
        Get
            Return _updater
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Updater", "Updater can't be NULL")
            Else
                _updater = Value
            End If
        End Set
    End Property
    Public Property Batal() As SqlBoolean
        Get
            Return _batal
        End Get
        Set(ByVal Value As SqlBoolean)
            _batal = Value
        End Set
    End Property
    ''' <summary>
    ''' Names the current detail line for SelectByCounter and is overwritten by it with the counter
    ''' of the returned line, which is how repeated Next or Previous calls step through the lines.
    ''' </summary>
    Public Property CounterDt() As SqlGuid
        Get
            Return _counterdt
        End Get
        Set(ByVal Value As SqlGuid)
            _counterdt = Value
        End Set
    End Property
    Public Property noBatchDt() As SqlString
        Get
            Return _nobatchdt
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("noBatchDt", "noBatchDt can't be NULL")
            Else
                _nobatchdt = Value
            End If
        End Set
    End Property
    Public Property kdBarangDt() As SqlString
        Get
            Return _kdbarangdt
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("kdBarangDt", "kdBarangDt can't be NULL")
            Else
                _kdbarangdt = Value
            End If
        End Set
    End Property
    Public Property nmBarangDt() As SqlString
        Get
            Return _nmbarangdt
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("nmBarangDt", "nmBarangDt can't be NULL")
            Else
                _nmbarangdt = Value
            End If
        End Set
    End Property

    Public Property SatuanDt() As SqlString
        Get
            Return _satuandt
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("SatuanDt", "SatuanDt can't be NULL")
            Else
                _satuandt = Value
            End If
        End Set
    End Property
    Public Property SatuanKc() As SqlString
        Get
            Return _satuankc
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("SatuanKc", "SatuanKc can't be NULL")
            Else
                _satuankc = Value
            End If
        End Set
    End Property

    Public Property SatuanBs() As SqlString
        Get
            Return _satuanbs
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("SatuanBs", "SatuanBs can't be NULL")
            Else
                _satuanbs = Value
            End If
        End Set
    End Property

    Public Property DiskonDt() As SqlDouble
        Get
            Return _diskondt
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("DiskonDt", "DiskonDt can't be NULL")
            Else
                _diskondt = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' While _diskonhd was never set, the getter returns Nothing, which converts to the default
    ''' SqlDouble (Null). Otherwise it unboxes the stored value. The setter boxes only non-Null
    ''' values.
    ''' </summary>
    Public Property DiskonHD() As SqlDouble
        Get
            If _diskonhd Is Nothing Then
                Return Nothing
            Else
                Return CType(_diskonhd, SqlDouble)
            End If
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("DiskonHd", "DiskonHdcan't be NULL")
            Else
                _diskonhd = Value
            End If
        End Set
    End Property

    Public Property QtyDt() As SqlDouble
        Get
            Return _qtydt
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("QtyDt", "QtyDt can't be NULL")
            Else
                _qtydt = Value
            End If
        End Set
    End Property
    Public Property FaktorDt() As SqlDouble
        Get
            Return _faktordt
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("FaktorDt", "FaktorDt can't be NULL")
            Else
                _faktordt = Value
            End If
        End Set
    End Property

    Public Property HargaDt() As SqlMoney
        Get
            Return _hargadt
        End Get
        Set(ByVal Value As SqlMoney)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("HargaDt", "HargaDt can't be NULL")
            Else
                _hargadt = Value
            End If
        End Set
    End Property
    Public Property ExpiredDt() As SqlDateTime
        Get
            Return _expireddt
        End Get
        Set(ByVal Value As SqlDateTime)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("ExpiredDt", "ExpiredDt can't be NULL")
            Else
                _expireddt = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' A line of cash purchase Nobukti: CurrentRecord reads line CounterDt, NextRecord and
    ''' PreviousRecord the neighbouring line. The first row fills CounterDt, kdBarangDt, the units,
    ''' FaktorDt and HargaDt.
    ''' </summary>
    Public Function SelectByCounter(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        ' The procedure is chosen from recStatus: NextRecord and PreviousRecord each pick their
        ' own procedure, and every other value, CurrentRecord included, picks the plain one. Both
        ' parameters use the name-and-value constructor, so their SQL types are inferred from
        ' SqlString and SqlGuid.
        Dim table As DataTable = ExecuteTable(If(recStatus = DRAVANIXRecStatus.NextRecord, "spfm_PembCashHD_SelectNextByCounter", If(recStatus = DRAVANIXRecStatus.PreviousRecord, "spfm_PembCashHD_SelectPrevByCounter", "spfm_PembCashHD_SelectByCounter")), _
            New SqlParameter("@snobukti", _nobukti), New SqlParameter("@guidcounterdt", _counterdt))
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            With table.Rows(0)
                ' The counter is copied only when present. After one NextRecord call, CounterDt
                ' therefore names the new line, and a second call moves one line further. When no
                ' row comes back, CounterDt stays where it was.
                If Not IsDBNull(.Item("counterdt")) Then _counterdt = New SqlGuid(CType(.Item("counterdt"), Guid))
                ' The remaining columns go through ProcessNull helpers and are assigned on every
                ' loaded row, unlike the DBNull checks in SelectOne.
                _kdbarangdt = ProcessNull.GetString(.Item("kdbarangdt"))
                _satuankc = ProcessNull.GetString(.Item("satuankc"))
                _satuanbs = ProcessNull.GetString(.Item("satuanbs"))
                _satuandt = ProcessNull.GetString(.Item("satuandt"))
                _faktordt = ProcessNull.GetDouble(.Item("faktordt"))
                _hargadt = ProcessNull.GetDecimal(.Item("hargadt"))
            End With
        End If
        Return table
    End Function

End Class

''' <summary>
''' The three closing flags of a date, one each for pharmacy, outpatient and inpatient
''' bookkeeping, read by SelectClosingDate. The setters accept Null, and a flag never set stays Null
''' rather than False.
''' </summary>
Public Class Closing
    Inherits BRInteractionBase
    ''' <summary>
    ''' The date SelectClosingDate sends; its setter accepts Null and stores the value as given.
    ''' </summary>
    Private _tgltrans As SqlDateTime
    Private _tutup_fm, _tutup_rj, _tutup_ri As SqlBoolean
    Public Sub New()

    End Sub

    Public Property TglTrans() As SqlDateTime
        Get
            Return _tgltrans
        End Get
        Set(ByVal Value As SqlDateTime)
            _tgltrans = Value
        End Set
    End Property

    ''' <summary>
    ''' The closing of TglTrans; the first row fills Tutup_FM, Tutup_RJ and Tutup_RI.
    ''' </summary>
    Public Function SelectClosingDate() As DataTable
        ' The parameter type is inferred from the SqlDateTime value, and the row is read only when
        ' a table with at least one row comes back.
        Dim table As DataTable = ExecuteTable("spfm_Closing_SelectClosingDate", New SqlParameter("@tgltrans", _tgltrans))
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            With table.Rows(0)
                ' With no row returned, the three flags keep whatever they held before, whether
                ' from an earlier call or from a setter.
                _tutup_fm = ProcessNull.GetBoolean(.Item("tutup_fm"))
                _tutup_rj = ProcessNull.GetBoolean(.Item("tutup_rj"))
                _tutup_ri = ProcessNull.GetBoolean(.Item("tutup_ri"))
            End With
        End If
        Return table
    End Function
    ''' <summary>
    ''' Callers may set the flags, but SelectClosingDate overwrites all three whenever it finds a
    ''' row.
    ''' </summary>
    Public Property Tutup_FM() As SqlBoolean
        Get
            Return _tutup_fm
        End Get
        Set(ByVal Value As SqlBoolean)
            _tutup_fm = Value
        End Set
    End Property
    Public Property Tutup_RJ() As SqlBoolean
        Get
            Return _tutup_rj
        End Get
        Set(ByVal Value As SqlBoolean)
            _tutup_rj = Value
        End Set
    End Property
    Public Property Tutup_RI() As SqlBoolean
        Get
            Return _tutup_ri
        End Get
        Set(ByVal Value As SqlBoolean)
            _tutup_ri = Value
        End Set
    End Property


End Class

End Namespace
