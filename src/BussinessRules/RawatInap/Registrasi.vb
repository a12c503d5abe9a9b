Imports System
Imports DRAVANIX.DataAccess.Base
Imports DRAVANIX.DataAccess.SqlClient
Imports System.Web
Imports System.Data
Imports System.Data.Odbc
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports DRAVANIX.Common
Imports DRAVANIX.SystemFrameWork.Common
Imports DRAVANIX.BussinessRules.Shared
Imports DRAVANIX.BussinessRules.RawatInap

Namespace BussinessRules.RawatInap
''' <summary>
''' Registration record for an inpatient admission. Holds the admission fields, computes the next
''' registration number and runs two lookups. Every query opens and closes _mainConnection itself.
''' </summary>
Public Class Registrasi
    Inherits BRInteractionBase


#Region " Class Member Declarations "
    ''' <summary>
    ''' Every Sql-typed field starts as null. Most setters below refuse null, so once such a value
    ''' is set it cannot be cleared back to null through its property.
    ''' </summary>
    Private _pilihby, _member, _tutup, _batal, _partus, _bayi, _keluar As SqlBoolean
    ''' <summary>
    ''' SelectOne fills most of these codes, numbers and user names from the loaded row. Fields it
    ''' never reads, such as _oldNoRM, hold only what was set through a property, or stay null.
    ''' </summary>
    Private _nomember, _kdkeadaankeluar, _jamkeluar, _kdstatuspsn, _kdcarakeluar, _notagih, _kddokter, _usrinsert, _usrupdate, _usrbatal, _kdkelaspermintaan, _petugaskeluar, _petugas, _noreg, _jammasuk, _kdcharge, _kdkelas, _kdruang, _kdmasukrs, _nores, _norm, _nopengirim, _kdpengirim, _nottasal, _kdkelasasal, _kdjmbayar, _kdsmfasal, _nott, _kdsmf, _kdruangasal, _noregrj, _noregrd, _kdinstansi, _nminstansi, _kdplafon, _kdpnjmedis, _kdlayan, _notransaksi, _validasi, _oldNoRM As SqlString
    ''' <summary>
    ''' Tglmutasi, Tglkeluar, Tgltutup, Tglbatal, Tglcetak and TglRawatRi have getters only, so
    ''' within this class those six dates change only when SelectOne reads them. TglMasuk, Tglupdate
    ''' and Tglinsert also have setters.
    ''' </summary>
    Private _tglmutasi, _tglinsert, _tglupdate, _tglcetak, _tglmasuk, _tglbatal, _tgltutup, _tglkeluar, _tglrawatri As SqlDateTime
    ''' <summary>
    ''' SelectOne reads jmlumuka with CDec, and the resulting Decimal reaches this SqlMoney field
    ''' through the implicit Decimal-to-SqlMoney conversion.
    ''' </summary>
    Private _jmlumuka As SqlMoney
    ''' <summary>
    ''' SelectOne fills both fields through CDec. Their setters reject null.
    ''' </summary>
    Private _rawatke, _meterai As SqlDecimal
    Private _nobayaradm, _nobayarkartu, _nobukti As SqlString
    ''' <summary>
    ''' Like the other SqlBoolean fields, these are neither True nor False until a value arrives, so
    ''' comparing them with = yields SqlBoolean.Null rather than False.
    ''' </summary>
    Private _biayakartu, _pasienkhusus As SqlBoolean
    ''' <summary>
    ''' SelectOne fills this with CShort, which throws OverflowException for a value outside -32768
    ''' to 32767. SelectOne has no Try, so that exception reaches its caller.
    ''' </summary>
    Private _rawatrike As SqlInt16
    Private _keterangan As SqlString

#End Region

#Region " Class Constructors "

    ''' <summary>
    ''' This constructor sets no ConnectionString; the overload below assigns one after the base
    ''' constructor has run.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal strConnectionString As String)
        MyBase.New()
        ' The base constructor runs before this assignment, so the object ends up as if the
        ' parameterless constructor had been called and ConnectionString set afterwards.
        Me.ConnectionString = strConnectionString
    End Sub

#End Region

    ''' <summary>
    ''' Loads the row of the current Noreg into the fields. Returns the table, empty when no row
    ''' matches, or Nothing when an error was published.
    ''' </summary>
    Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        ' The lookup key is _noreg, sent as a fixed-length Char(15). Noreg must therefore be set,
        ' or loaded by SelectNoBukti, before this call. A null _noreg goes to the procedure as
        ' NULL. The source column and row version only matter for adapter updates, not for this
        ' select.
        Dim table As DataTable = ExecuteTable("spri_Registrasi_SelectOne", New SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noreg))
        ' A Nothing table and an empty table both skip the copy. Every field then keeps exactly
        ' the value it had before the call.
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            ' Only the first row is copied. Any further rows stay in the returned table and never
            ' reach the fields.
            With table.Rows(0)
                ' A column is copied only when it is not DBNull. A DBNull column leaves the
                ' earlier field value in place instead of clearing it, so an instance reused for a
                ' second Noreg keeps first-admission values wherever the second row holds NULL.
                ' Each named column must exist in the result, or Item throws ArgumentException.
                If Not IsDBNull(.Item("tglrawatri")) Then _tglrawatri = CDate(.Item("tglrawatri"))
                If Not IsDBNull(.Item("rawatrike")) Then _rawatrike = CShort(.Item("rawatrike"))
                If Not IsDBNull(.Item("tglmasuk")) Then _tglmasuk = CDate(.Item("tglmasuk"))
                If Not IsDBNull(.Item("kdinstansi")) Then _kdinstansi = CStr(.Item("kdinstansi"))
                If Not IsDBNull(.Item("nminstansi")) Then _nminstansi = CStr(.Item("nminstansi"))
                If Not IsDBNull(.Item("kdplafon")) Then _kdplafon = CStr(.Item("kdplafon"))
                ' The stored noreg replaces the value used for the lookup, so afterwards Noreg
                ' holds the key exactly as the database returned it.
                If Not IsDBNull(.Item("noreg")) Then _noreg = CStr(.Item("noreg"))
                If Not IsDBNull(.Item("noregrj")) Then _noregrj = CStr(.Item("noregrj"))
                If Not IsDBNull(.Item("noregrd")) Then _noregrd = CStr(.Item("noregrd"))
                If Not IsDBNull(.Item("norm")) Then _norm = CStr(.Item("norm"))
                If Not IsDBNull(.Item("nores")) Then _nores = CStr(.Item("nores"))
                If Not IsDBNull(.Item("kdmasukrs")) Then _kdmasukrs = CStr(.Item("kdmasukrs"))
                If Not IsDBNull(.Item("kdpengirim")) Then _kdpengirim = CStr(.Item("kdpengirim"))
                If Not IsDBNull(.Item("nopengirim")) Then _nopengirim = CStr(.Item("nopengirim"))
                ' The admission time arrives as its own string and is not merged into _tglmasuk.
                If Not IsDBNull(.Item("jammasuk")) Then _jammasuk = CStr(.Item("jammasuk"))
                ' CDec yields a Decimal, which is widened implicitly to SqlDecimal on assignment.
                If Not IsDBNull(.Item("rawatke")) Then _rawatke = CDec(.Item("rawatke"))
                If Not IsDBNull(.Item("kdcharge")) Then _kdcharge = CStr(.Item("kdcharge"))
                If Not IsDBNull(.Item("kdruang")) Then _kdruang = CStr(.Item("kdruang"))
                If Not IsDBNull(.Item("kdkelas")) Then _kdkelas = CStr(.Item("kdkelas"))
                If Not IsDBNull(.Item("nott")) Then _nott = CStr(.Item("nott"))
                If Not IsDBNull(.Item("kdsmf")) Then _kdsmf = CStr(.Item("kdsmf"))
                If Not IsDBNull(.Item("kdruangasal")) Then _kdruangasal = CStr(.Item("kdruangasal"))
                If Not IsDBNull(.Item("kdkelasasal")) Then _kdkelasasal = CStr(.Item("kdkelasasal"))
                If Not IsDBNull(.Item("nottasal")) Then _nottasal = CStr(.Item("nottasal"))
                If Not IsDBNull(.Item("kdsmfasal")) Then _kdsmfasal = CStr(.Item("kdsmfasal"))
                If Not IsDBNull(.Item("kdjmbayar")) Then _kdjmbayar = CStr(.Item("kdjmbayar"))
                ' Bit columns go through CBool into SqlBoolean. A NULL bit leaves the flag as it
                ' was, which may still be null.
                If Not IsDBNull(.Item("partus")) Then _partus = CBool(.Item("partus"))
                If Not IsDBNull(.Item("keluar")) Then _keluar = CBool(.Item("keluar"))
                If Not IsDBNull(.Item("tglmutasi")) Then _tglmutasi = CDate(.Item("tglmutasi"))
                If Not IsDBNull(.Item("tglkeluar")) Then _tglkeluar = CDate(.Item("tglkeluar"))
                If Not IsDBNull(.Item("jamkeluar")) Then _jamkeluar = CStr(.Item("jamkeluar"))
                If Not IsDBNull(.Item("kdkeadaankeluar")) Then _kdkeadaankeluar = CStr(.Item("kdkeadaankeluar"))
                If Not IsDBNull(.Item("kdcarakeluar")) Then _kdcarakeluar = CStr(.Item("kdcarakeluar"))
                If Not IsDBNull(.Item("kdstatuspsn")) Then _kdstatuspsn = CStr(.Item("kdstatuspsn"))
                If Not IsDBNull(.Item("tutup")) Then _tutup = CBool(.Item("tutup"))
                If Not IsDBNull(.Item("tgltutup")) Then _tgltutup = CDate(.Item("tgltutup"))
                If Not IsDBNull(.Item("member")) Then _member = CBool(.Item("member"))
                If Not IsDBNull(.Item("nomember")) Then _nomember = CStr(.Item("nomember"))
                If Not IsDBNull(.Item("bayi")) Then _bayi = CBool(.Item("bayi"))
                If Not IsDBNull(.Item("kdkelaspermintaan")) Then _kdkelaspermintaan = CStr(.Item("kdkelaspermintaan"))
                If Not IsDBNull(.Item("batal")) Then _batal = CBool(.Item("batal"))
                If Not IsDBNull(.Item("tglbatal")) Then _tglbatal = CDate(.Item("tglbatal"))
                If Not IsDBNull(.Item("usrbatal")) Then _usrbatal = CStr(.Item("usrbatal"))
                If Not IsDBNull(.Item("petugas")) Then _petugas = CStr(.Item("petugas"))
                If Not IsDBNull(.Item("petugaskeluar")) Then _petugaskeluar = CStr(.Item("petugaskeluar"))
                If Not IsDBNull(.Item("pilihby")) Then _pilihby = CBool(.Item("pilihby"))
                ' Like rawatke, meterai reaches its SqlDecimal field through CDec.
                If Not IsDBNull(.Item("meterai")) Then _meterai = CDec(.Item("meterai"))
                If Not IsDBNull(.Item("tglcetak")) Then _tglcetak = CDate(.Item("tglcetak"))
                If Not IsDBNull(.Item("kddokter")) Then _kddokter = CStr(.Item("kddokter"))
                If Not IsDBNull(.Item("jmlumuka")) Then _jmlumuka = CDec(.Item("jmlumuka"))
                If Not IsDBNull(.Item("notagih")) Then _notagih = CStr(.Item("notagih"))
                If Not IsDBNull(.Item("biayakartu")) Then _biayakartu = CBool(.Item("biayakartu"))
                If Not IsDBNull(.Item("pasienkhusus")) Then _pasienkhusus = CBool(.Item("pasienkhusus"))
                If Not IsDBNull(.Item("nobayaradm")) Then _nobayaradm = CStr(.Item("nobayaradm"))
                If Not IsDBNull(.Item("nobayarkartu")) Then _nobayarkartu = CStr(.Item("nobayarkartu"))
                If Not IsDBNull(.Item("tglupdate")) Then _tglupdate = CDate(.Item("tglupdate"))
                If Not IsDBNull(.Item("tglinsert")) Then _tglinsert = CDate(.Item("tglinsert"))
                If Not IsDBNull(.Item("usrupdate")) Then _usrupdate = CStr(.Item("usrupdate"))
                If Not IsDBNull(.Item("usrinsert")) Then _usrinsert = CStr(.Item("usrinsert"))
                If Not IsDBNull(.Item("keterangan")) Then _keterangan = CStr(.Item("keterangan"))
                ' When this column is not NULL, the loaded Nobukti can go straight to
                ' SelectNoBukti without being set by hand.
                If Not IsDBNull(.Item("nobukti")) Then _nobukti = CStr(.Item("nobukti"))
            End With
        End If
        ' The same table comes back whether or not a row was copied, so callers should test
        ' Rows.Count as well as Nothing.
        Return table
    End Function

#Region " Class Property Declarations "

    ''' <summary>
    ''' Job-order receipts for the admission date and room code held on this object. On any
    ''' exception it publishes it and returns Nothing, so callers must test for Nothing before using
    ''' the table.
    ''' </summary>
    Public Function SelectNoBuktiJobOrder() As DataTable
        ' Each call builds its own command and adapter; only _mainConnection is shared with the
        ' other queries on this instance.
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spri_dttransaksijo_SelectByTglPnj"
        cmdToExecute.CommandType = CommandType.StoredProcedure

        Dim retValue As DataTable
        ' This name becomes the TableName of the returned table.
        Dim objectName As String = "ri_dttransaksijo"
        Dim MyData As DataTable = New DataTable(objectName)
        Dim adapter As SqlDataAdapter
        ' The adapter keeps this command as its SelectCommand. The connection assigned next and
        ' the parameters added inside the Try are therefore the ones Fill uses.
        adapter = New SqlDataAdapter(cmdToExecute)
        ' The connection comes from the base class. Assigning it does not open it, which is why
        ' Open is called explicitly below.
        cmdToExecute.Connection = _mainConnection

        Try
            ' The two-argument Add infers the SQL type from the value, here a SqlDateTime. A null
            ' _tglmasuk is sent as NULL. The full value, including any time of day, is passed.
            cmdToExecute.Parameters.Add("@tgl", _tglmasuk)
            ' @kdpnjmedis is filled from _kdruang, so Kdruang must be set before calling, along
            ' with the admission date used for @tgl.
            cmdToExecute.Parameters.Add("@kdpnjmedis", _kdruang)
            ' Open sits inside the Try, so a connection failure is published like any other error
            ' and the method yields Nothing.
            _mainConnection.Open()
            ' Fill loads every row the procedure returns. With no rows the table is empty but is
            ' still returned.
            adapter.Fill(MyData)
            retValue = MyData
            ' The Return happens inside the Try, and the Finally block then closes the connection
            ' before the caller receives the table.
            Return retValue
        Catch ex As Exception
            ' Publish does not rethrow. Control leaves the Catch with no Return, so the function
            ' yields the default Nothing for a DataTable.
            ExceptionManager.Publish(ex)
        Finally
            ' Finally also runs after the Return, so the connection is closed on every path. Open
            ' throws on a connection that is already open, so calls sharing _mainConnection on one
            ' instance must not overlap.
            _mainConnection.Close()
            cmdToExecute.Dispose()
            ' The command and adapter are disposed, but the connection is only closed, so the next
            ' query on this instance can open it again.
            adapter.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' The admission that job-order receipt Nobukti belongs to; the first row fills Noreg.
    ''' </summary>
    Public Function SelectNoBukti() As DataTable
        ' The two-argument SqlParameter constructor infers the type from the SqlString value. A
        ' null _nobukti is sent as NULL.
        Dim MyData As DataTable = ExecuteTable("spri_Registrasi_SelectNoBukti", New SqlParameter("@nobukti", _nobukti))
        ' If no row matches, _noreg keeps its previous value, so Noreg alone cannot show whether
        ' the lookup found anything; check the returned table. Only the first row's noreg is
        ' taken, even when several admissions match.
        If MyData IsNot Nothing AndAlso MyData.Rows.Count > 0 Then _noreg = ProcessNull.GetString(MyData.Rows(0)("noreg"))
        Return MyData
    End Function

    ''' <summary>
    ''' Looks up days in care for _noreg, so Noreg must be set first. Returns the result table, or
    ''' Nothing after a published exception.
    ''' </summary>
    Public Function SelectForJumlahHariRawat() As DataTable
        ' Uses the same command, adapter, Open, Fill, Close sequence as SelectNoBuktiJobOrder,
        ' against the days-in-care procedure.
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spri_Registrasi_SelectForJumlahHariRawat"
        cmdToExecute.CommandType = CommandType.StoredProcedure

        Dim retValue As DataTable
        ' This name becomes the TableName of the returned table.
        Dim objectName As String = "ri_reg"
        Dim MyData As DataTable = New DataTable(objectName)
        Dim adapter As SqlDataAdapter
        adapter = New SqlDataAdapter(cmdToExecute)
        cmdToExecute.Connection = _mainConnection

        Try
            ' A null _noreg goes to the procedure as NULL through the two-argument Add.
            cmdToExecute.Parameters.Add("@noreg", _noreg)
            _mainConnection.Open()
            ' Fill has loaded all rows by the time it returns, so the row count tested next is
            ' final.
            adapter.Fill(MyData)

            If MyData.Rows.Count > 0 Then
                ' Stores the first row's day count on jmharirawat as a side effect. A DBNull or
                ' non-numeric value there throws before the assignment, so jmharirawat keeps its
                ' old value and the method returns Nothing.
                _jmharirawat = New SqlInt16(MyData.Rows(0)("jmharirawat"))
            Else
                ' No matching row counts as zero days in care, and the empty table is still
                ' returned.
                _jmharirawat = New SqlInt16(0)
            End If

            ' The table is returned only after jmharirawat has been updated. A non-Nothing result
            ' therefore means the property reflects this call.
            retValue = MyData
            Return retValue
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            ' Runs on every path, including after the Return, so the connection is never left open
            ' by this method.
            _mainConnection.Close()
            cmdToExecute.Dispose()
            adapter.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Builds the next inpatient registration number for _tglmasuk from the highest one already
    ''' stored for that date. Each read runs the query again. If no row comes back or any step
    ''' throws, the getter ends without a Return and yields a null SqlString, so callers must check
    ''' IsNull.
    ''' </summary>
    Public ReadOnly Property NewNoReg() As SqlString
        Get
            ' Reading the property stores nothing. Two reads made before a row with the returned
            ' number is stored give the same number.
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spri_registrasi_maxnoregbytglmasuk"
            cmdToExecute.CommandType = CommandType.StoredProcedure

            ' retValue is assigned and returned only inside the row-count branch. Every other path
            ' ends the getter with the default null SqlString.
            Dim retValue As String
            Dim myCode As String
            ' This name becomes the TableName of the one-row result.
            Dim objectName As String = "MaxReg"
            Dim MyData As DataTable = New DataTable(objectName)
            Dim adapter As SqlDataAdapter
            adapter = New SqlDataAdapter(cmdToExecute)
            cmdToExecute.Connection = _mainConnection

            Try
                ' Sized to the SQL Server datetime type: 8 bytes, precision 23, scale 3. Source
                ' column and row version only matter when an adapter updates rows, so they have no
                ' effect on this select. If _tglmasuk is null the procedure receives NULL, and
                ' reading _tglmasuk.Value below then throws into the catch.
                cmdToExecute.Parameters.Add(New SqlParameter("@tglmasuk", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tglmasuk))
                ' Open is inside the Try, so a connection failure also ends in the null result
                ' after being published.
                _mainConnection.Open()
                adapter.Fill(MyData)
                ' Only the first row is read. With zero rows nothing is returned from the Try,
                ' which leads to the null result.
                If MyData.Rows.Count > 0 Then
                    ' Only the first row's NoRegMax is used. ProcessNull.GetString produces the
                    ' String that the length test below checks.
                    myCode = ProcessNull.GetString(MyData.Rows(0).Item("NoRegMax"))
                    ' Trim runs before Len, so a value made only of spaces counts as empty and
                    ' restarts the day's counter.
                    If Len(Trim(myCode)) > 0 Then
                        ' The counter is only the last four characters of the day's highest
                        ' number, plus one, and "0###" pads it to four digits. If NoRegMax ends in
                        ' "0041", the result is "RI", the six yyMMdd digits of _tglmasuk, then
                        ' "0042". Non-numeric trailing characters make CInt throw, which lands in
                        ' the catch below.
                        retValue = "RI" + Format(_tglmasuk.Value, "yyMMdd") + Format(CInt(Microsoft.VisualBasic.Right(myCode.Trim(), 4)) + 1, "0###")
                    Else
                        ' An empty or all-blank maximum means that date has no number yet, so its
                        ' count starts at "0001".
                        retValue = "RI" + Format(_tglmasuk.Value, "yyMMdd") + Format(1, "0###")
                    End If
                    ' The number normally has 12 characters: "RI", six date digits and four
                    ' counter digits. When the stored counter is 9999, the next value 10000 is
                    ' printed in full by "0###", so that number has 13 characters.
                    Return New SqlString(retValue)
                End If

            Catch ex As Exception
                ' The exception is published and swallowed, so callers get the null result instead
                ' of an error.
                ExceptionManager.Publish(ex)
            Finally
                ' The Finally also runs after the Return inside the Try. The connection is closed
                ' whether a number, the null result or a published error comes back.
                _mainConnection.Close()
                cmdToExecute.Dispose()
                adapter.Dispose()
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Read-only. Only SelectOne fills _tglrawatri, so it stays null until a loaded row has that
    ''' column set.
    ''' </summary>
    Public ReadOnly Property TglRawatRi() As SqlDateTime
        Get
            Return _tglrawatri
        End Get
    End Property

    ''' <summary>
    ''' This setter has no null check, so a null SqlInt16 is stored as given.
    ''' </summary>
    Public Property RawatRiKe() As SqlInt16
        Get
            Return _rawatrike
        End Get
        Set(ByVal Value As SqlInt16)
            _rawatrike = Value
        End Set
    End Property

    ''' <summary>
    ''' NewNoReg and SelectNoBuktiJobOrder both read this date, and both need it to be non-null to
    ''' give a useful result.
    ''' </summary>
    Public Property TglMasuk() As SqlDateTime
        Get
            Return _tglmasuk
        End Get
        Set(ByVal Value As SqlDateTime)
            ' Unlike most setters in this class, this one accepts and stores null. NewNoReg uses
            ' only the yyMMdd part of the date for its prefix, while the procedures receive the
            ' full value.
            _tglmasuk = Value
        End Set
    End Property

    Public Property KdInstansi() As SqlString
        Get
            Return _kdinstansi
        End Get
        Set(ByVal Value As SqlString)
            ' Null is rejected with ArgumentOutOfRangeException rather than stored. The other
            ' setters below that throw follow the same rule.
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("kdinstansi", "kdinstansi can't be NULL")
            Else
                _kdinstansi = Value
            End If
        End Set
    End Property

    Public Property Nminstansi() As SqlString
        Get
            Return _nminstansi
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("nminstansi", "nminstansi can't be NULL")
            Else
                _nminstansi = Value
            End If
        End Set
    End Property

    Public Property Kdplafon() As SqlString
        Get
            Return _kdplafon
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("kdplafon", "kdplafon can't be NULL")
            Else
                _kdplafon = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Noreg is the key for SelectOne and SelectForJumlahHariRawat. SelectOne and SelectNoBukti
    ''' also write it, so a lookup can replace the value set here.
    ''' </summary>
    Public Property Noreg() As SqlString
        Get
            Return _noreg
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Noreg", "Noreg can't be NULL")
            Else
                _noreg = Value
            End If
        End Set
    End Property

    Public Property Noregrj() As SqlString
        Get
            Return _noregrj
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("NoregRj", "NoregRj can't be NULL")
            Else
                _noregrj = Value
            End If
        End Set
    End Property

    Public Property NoregRd() As SqlString
        Get
            Return _noregrd
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("NoregRd", "Noregrd can't be NULL")
            Else
                _noregrd = Value
            End If
        End Set
    End Property

    Public Property Norm() As SqlString
        Get
            Return _norm
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Norm", "Norm can't be NULL")
            Else
                _norm = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Backs _oldNoRM, which no query in this class reads or writes, so the getter returns only
    ''' what a caller set. The exception it raises names Norm as its parameter, the same name the
    ''' Norm setter uses.
    ''' </summary>
    Public Property OlNorm() As SqlString
        Get
            Return _oldNoRM
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Norm", "Norm can't be NULL")
            Else
                _oldNoRM = Value
            End If
        End Set
    End Property

    Public Property Nores() As SqlString
        Get
            Return _nores
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Nores", "Nores can't be NULL")
            Else
                _nores = Value
            End If
        End Set
    End Property

    Public Property Kdmasukrs() As SqlString
        Get
            Return _kdmasukrs
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Kdmasukrs", "Kdmasukrs can't be NULL")
            Else
                _kdmasukrs = Value
            End If
        End Set
    End Property

    Public Property Kdpengirim() As SqlString
        Get
            Return _kdpengirim
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Kdpengirim", "Kdpengirim can't be NULL")
            Else
                _kdpengirim = Value
            End If
        End Set
    End Property

    Public Property Nopengirim() As SqlString
        Get
            Return _nopengirim
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Nopengirim", "Nopengirim can't be NULL")
            Else
                _nopengirim = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The admission time is stored as free text, separate from TglMasuk. Nothing here checks its
    ''' format.
    ''' </summary>
    Public Property Jammasuk() As SqlString
        Get
            Return _jammasuk
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Jammasuk", "Jammasuk can't be NULL")
            Else
                _jammasuk = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The property takes a SqlDecimal, so a caller passing a plain Decimal relies on the implicit
    ''' conversion. Null is rejected.
    ''' </summary>
    Public Property Rawatke() As SqlDecimal
        Get
            Return _rawatke
        End Get
        Set(ByVal Value As SqlDecimal)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Rawatke", "Rawatke can't be NULL")
            Else
                _rawatke = Value
            End If
        End Set
    End Property

    Public Property Kdcharge() As SqlString
        Get
            Return _kdcharge
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Kdcharge", "Kdcharge can't be NULL")
            Else
                _kdcharge = Value
            End If
        End Set
    End Property

    Public Property Kdruang() As SqlString
        Get
            Return _kdruang
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Kdruang", "Kdruang can't be NULL")
            Else
                _kdruang = Value
            End If
        End Set
    End Property

    Public Property Kdkelas() As SqlString
        Get
            Return _kdkelas
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Kdkelas", "Kdkelas can't be NULL")
            Else
                _kdkelas = Value
            End If
        End Set
    End Property

    Public Property Nott() As SqlString
        Get
            Return _nott
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Nott", "Nott can't be NULL")
            Else
                _nott = Value
            End If
        End Set
    End Property

    Public Property Kdsmf() As SqlString
        Get
            Return _kdsmf
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Kdsmf", "Kdsmf can't be NULL")
            Else
                _kdsmf = Value
            End If
        End Set
    End Property

    Public Property Kdruangasal() As SqlString
        Get
            Return _kdruangasal
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Kdruangasal", "Kdruangasal can't be NULL")
            Else
                _kdruangasal = Value
            End If
        End Set
    End Property

    Public Property Kdkelasasal() As SqlString
        Get
            Return _kdkelasasal
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Kdkelasasal", "Kdkelasasal can't be NULL")
            Else
                _kdkelasasal = Value
            End If
        End Set
    End Property

    Public Property Nottasal() As SqlString
        Get
            Return _nottasal
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Nottasal", "Nottasal can't be NULL")
            Else
                _nottasal = Value
            End If
        End Set
    End Property

    Public Property Kdsmfasal() As SqlString
        Get
            Return _kdsmfasal
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Kdsmfasal", "Kdsmfasal can't be NULL")
            Else
                _kdsmfasal = Value
            End If
        End Set
    End Property

    Public Property Kdjmbayar() As SqlString
        Get
            Return _kdjmbayar
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Kdjmbayar", "Kdjmbayar can't be NULL")
            Else
                _kdjmbayar = Value
            End If
        End Set
    End Property


    Public Property Partus() As SqlBoolean
        Get
            Return _partus
        End Get
        Set(ByVal Value As SqlBoolean)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Partus", "Partus can't be NULL")
            Else
                _partus = Value
            End If
        End Set
    End Property

    Public Property Keluar() As SqlBoolean
        Get
            Return _keluar
        End Get
        Set(ByVal Value As SqlBoolean)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Keluar", "Keluar can't be NULL")
            Else
                _keluar = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' There is no setter. Like the other read-only dates, this value changes only when SelectOne
    ''' reads a non-NULL tglmutasi.
    ''' </summary>
    Public ReadOnly Property Tglmutasi() As SqlDateTime
        Get
            Return _tglmutasi
        End Get
    End Property

    Public ReadOnly Property Tglkeluar() As SqlDateTime
        Get
            Return _tglkeluar
        End Get
    End Property

    Public Property Jamkeluar() As SqlString
        Get
            Return _jamkeluar
        End Get
        Set(ByVal Value As SqlString)
            ' Unlike most setters here, a null is ignored rather than rejected: the previous value
            ' stays and no exception is raised.
            If Not Value.IsNull Then
                _jamkeluar = Value
            End If
        End Set
    End Property

    Public Property Kdkeadaankeluar() As SqlString
        Get
            Return _kdkeadaankeluar
        End Get
        Set(ByVal Value As SqlString)
            ' Null is ignored and the previous value kept, as with Jamkeluar.
            If Not Value.IsNull Then
                _kdkeadaankeluar = Value
            End If
        End Set
    End Property

    Public Property Kdcarakeluar() As SqlString
        Get
            Return _kdcarakeluar
        End Get
        Set(ByVal Value As SqlString)
            ' Null is ignored and the previous value kept, as with Jamkeluar.
            If Not Value.IsNull Then
                _kdcarakeluar = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Jamkeluar, Kdkeadaankeluar and Kdcarakeluar silently ignore null, but this setter goes back
    ''' to raising ArgumentOutOfRangeException.
    ''' </summary>
    Public Property Kdstatuspsn() As SqlString
        Get
            Return _kdstatuspsn
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Kdstatuspsn", "Kdstatuspsn can't be NULL")
            Else
                _kdstatuspsn = Value
            End If
        End Set
    End Property

    Public Property Tutup() As SqlBoolean
        Get
            Return _tutup
        End Get
        Set(ByVal Value As SqlBoolean)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Tutup", "Tutup can't be NULL")
            Else
                _tutup = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The Tutup flag can be set through its property, but this date can only come from SelectOne.
    ''' On an object changed in memory the two can therefore disagree.
    ''' </summary>
    Public ReadOnly Property Tgltutup() As SqlDateTime
        Get
            Return _tgltutup
        End Get
    End Property

    Public Property Member() As SqlBoolean
        Get
            Return _member
        End Get
        Set(ByVal Value As SqlBoolean)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Member", "Member can't be NULL")
            Else
                _member = Value
            End If
        End Set
    End Property

    Public Property Nomember() As SqlString
        Get
            Return _nomember
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Nomember", "Nomember can't be NULL")
            Else
                _nomember = Value
            End If
        End Set
    End Property

    Public Property Bayi() As SqlBoolean
        Get
            Return _bayi
        End Get
        Set(ByVal Value As SqlBoolean)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Bayi", "Bayi can't be NULL")
            Else
                _bayi = Value
            End If
        End Set
    End Property

    Public Property Kdkelaspermintaan() As SqlString
        Get
            Return _kdkelaspermintaan
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Kdkelaspermintaan", "Kdkelaspermintaan can't be NULL")
            Else
                _kdkelaspermintaan = Value
            End If
        End Set
    End Property

    Public Property Batal() As SqlBoolean
        Get
            Return _batal
        End Get
        Set(ByVal Value As SqlBoolean)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Batal", "Batal can't be NULL")
            Else
                _batal = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' As with Tutup, Batal and Usrbatal can be set here, while the matching date is only ever
    ''' loaded by SelectOne.
    ''' </summary>
    Public ReadOnly Property Tglbatal() As SqlDateTime
        Get
            Return _tglbatal
        End Get
    End Property

    Public Property Usrbatal() As SqlString
        Get
            Return _usrbatal
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Usrbatal", "Usrbatal can't be NULL")
            Else
                _usrbatal = Value
            End If
        End Set
    End Property

    Public Property Petugas() As SqlString
        Get
            Return _petugas
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Petugas", "Petugas can't be NULL")
            Else
                _petugas = Value
            End If
        End Set
    End Property

    Public Property Petugaskeluar() As SqlString
        Get
            Return _petugaskeluar
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Petugaskeluar", "Petugaskeluar can't be NULL")
            Else
                _petugaskeluar = Value
            End If
        End Set
    End Property

    Public Property Pilihby() As SqlBoolean
        Get
            Return _pilihby
        End Get
        Set(ByVal Value As SqlBoolean)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Pilihby", "Pilihby can't be NULL")
            Else
                _pilihby = Value
            End If
        End Set
    End Property

    Public Property Meterai() As SqlDecimal
        Get
            Return _meterai
        End Get
        Set(ByVal Value As SqlDecimal)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Meterai", "Meterai can't be NULL")
            Else
                _meterai = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Read-only; SelectOne is the only code in this class that assigns _tglcetak.
    ''' </summary>
    Public ReadOnly Property Tglcetak() As SqlDateTime
        Get
            Return _tglcetak
        End Get
    End Property

    Public Property Kddokter() As SqlString
        Get
            Return _kddokter
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Kddokter", "Kddokter can't be NULL")
            Else
                _kddokter = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Takes a SqlMoney and rejects null, like the codes and flags above.
    ''' </summary>
    Public Property Jmlumuka() As SqlMoney
        Get
            Return _jmlumuka
        End Get
        Set(ByVal Value As SqlMoney)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Jmlumuka", "Jmlumuka can't be NULL")
            Else
                _jmlumuka = Value
            End If
        End Set
    End Property

    Public Property Notagih() As SqlString
        Get
            Return _notagih
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Notagih", "Notagih can't be NULL")
            Else
                _notagih = Value
            End If
        End Set
    End Property

    Public Property BiayaKartu() As SqlBoolean
        Get
            Return _biayakartu
        End Get
        Set(ByVal Value As SqlBoolean)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("BiayaKartu", "BiayaKartu can't be NULL")
            Else
                _biayakartu = Value
            End If
        End Set
    End Property

    Public Property PasienKhusus() As SqlBoolean
        Get
            Return _pasienkhusus
        End Get
        Set(ByVal Value As SqlBoolean)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("PasienKhusus", "Pasien Khusus can't be NULL")
            Else
                _pasienkhusus = Value
            End If
        End Set
    End Property

    Public Property NoBayarAdm() As SqlString
        Get
            Return _nobayaradm
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("NoBayarAdm", "NoBayarAdm can't be NULL")
            Else
                _nobayaradm = Value
            End If
        End Set
    End Property

    Public Property NoBayarKartu() As SqlString
        Get
            Return _nobayarkartu
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("NoBayarKartu", "NoBayarKartu can't be NULL")
            Else
                _nobayarkartu = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Tglupdate and Tglinsert are date setters that reject null. TglMasuk is the one date setter
    ''' that accepts null.
    ''' </summary>
    Public Property Tglupdate() As SqlDateTime
        Get
            Return _tglupdate
        End Get
        Set(ByVal Value As SqlDateTime)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Tglupdate", "Tglupdate can't be NULL")
            Else
                _tglupdate = Value
            End If
        End Set
    End Property

    Public Property Tglinsert() As SqlDateTime
        Get
            Return _tglinsert
        End Get
        Set(ByVal Value As SqlDateTime)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Tglinsert", "Tglinsert can't be NULL")
            Else
                _tglinsert = Value
            End If
        End Set
    End Property

    Public Property Usrupdate() As SqlString
        Get
            Return _usrupdate
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Usrupdate", "Usrupdate can't be NULL")
            Else
                _usrupdate = Value
            End If
        End Set
    End Property

    Public Property Usrinsert() As SqlString
        Get
            Return _usrinsert
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Usrinsert", "Usrinsert can't be NULL")
            Else
                _usrinsert = Value
            End If
        End Set
    End Property

    Public Property Keterangan() As SqlString
        Get
            Return _keterangan
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Keterangan", "Keterangan can't be NULL")
            Else
                _keterangan = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' This value is the input to SelectNoBukti. SelectOne may also overwrite it from the loaded
    ''' row's nobukti column.
    ''' </summary>
    Public Property Nobukti() As SqlString
        Get
            Return _nobukti
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("nobukti", "nobukti can't be NULL")
            Else
                _nobukti = Value
            End If
        End Set
    End Property

#End Region

#Region " Class Method Declarations "
    ''' <summary>
    ''' Plain Short, not a Sql type, so it is never null and reads 0 until it is set here or by
    ''' SelectForJumlahHariRawat.
    ''' </summary>
    Private _jmharirawat As Short
    ''' <summary>
    ''' A value set by hand is replaced by the next SelectForJumlahHariRawat call that gets past its
    ''' Fill and updates this field.
    ''' </summary>
    Public Property jmharirawat() As Short
        Get
            Return _jmharirawat
        End Get
        Set(ByVal value As Short)
            _jmharirawat = value
        End Set
    End Property
#End Region
End Class

End Namespace
