' Reads and writes inpatient transaction detail rows through stored procedures, with one instance
' holding one row's columns in SqlTypes fields. A caller sets the properties an operation needs
' and then calls it. Update sends nearly every field as a named parameter. Delete removes one
' detail row by counter and then, in the same transaction, removes the header for nobukti when
' spri_hdtransaksi_selectone still finds it. Each Select method, like UpdateDiskonProrata, fills
' and returns a new DataTable. Every method opens the shared _mainConnection itself and closes it
' in Finally, so one instance serves one call at a time; errors caught in a Try are published and
' end as False or Nothing, except in fHeaderExists, which rethrows them to Delete.
Imports System.Data.SqlClient

Namespace BussinessRules.RawatInap
    ''' <summary>
    ''' Gets its connection and transaction handling from BRInteractionBase (_mainConnection,
    ''' _transaction, Begintrans, CommitTrans, RollBackTrans, ConnectionString); Update, Delete and
    ''' SelectAll override members of that base.
    ''' </summary>
    Public Class dttransaksiri
        Inherits BRInteractionBase

#Region "Member Variables"
        ''' <summary>
        ''' Each field is a SqlTypes structure whose default value is Null, so a field that was
        ''' never assigned is sent to the procedure as a database null rather than as False, empty
        ''' or zero.
        ''' </summary>
        Private _cito, _penyulit, _adm, _costshr, _layanvar, _nonaskes, _nonastek, _batal As SqlTypes.SqlBoolean
        Private _posting, _piutinst, _paket, _layandiskon, _all, _verifikasiflag As SqlTypes.SqlBoolean
        ''' <summary>
        ''' _kdcharge, _notagih and _usrupdate reach only Update, under parameters of the same
        ''' names.
        ''' </summary>
        Private _kdcharge, _notagih, _usrupdate, _usrinsert As SqlTypes.SqlString
        Private _nobukti, _noreg, _jamtrans, _kdruanglayan, _kdruangrawat, _kdkelas, _kddokter, _kdlayan As SqlTypes.SqlString
        Private _noregrj, _noregrd, _noresep, _jnsdiskon As SqlTypes.SqlString
        ''' <summary>
        ''' Tgltrans, Tgltagih, TglAwal and TglAkhir are exposed read-only, so within this class
        ''' these dates are only read into parameters.
        ''' </summary>
        Private _tgltrans, _tglupdate, _tglinsert, _tgltagih, _tglawal, _tglakhir As SqlTypes.SqlDateTime
        Private _komptr1, _komptr2, _komptr3, _komptr4 As SqlTypes.SqlMoney
        Private _komptr1sl, _komptr2sl, _komptr3sl, _komptr4sl As SqlTypes.SqlMoney
        Private _komptr1bb, _komptr2bb, _komptr3bb, _komptr4bb As SqlTypes.SqlMoney
        Private _dkomptr1, _dkomptr2, _dkomptr3, _dkomptr4 As SqlTypes.SqlMoney
        ''' <summary>
        ''' Both go to Update and to UpdateDiskonProrata, which also reads tpasien.Value and so
        ''' needs _tpasien to be non-null.
        ''' </summary>
        Private _tpasien, _tinstansi As SqlTypes.SqlMoney
        ''' <summary>
        ''' The cito and penyulit amounts use the same no-suffix, sl and bb split as the komptr
        ''' sets, and each goes to the Update parameter with its own name.
        ''' </summary>
        Private _amtcito, _amtpenyulit, _amtcitosl, _amtpenyulitsl, _amtcitobb, _amtpenyulitbb As SqlTypes.SqlMoney
        ''' <summary>
        ''' _counter picks the detail row that Delete removes and is also sent by Update and
        ''' UpdateDiskonProrata; the latter declares it as decimal(18,0).
        ''' </summary>
        Private _qty, _counter As SqlTypes.SqlDecimal
        Private _pcdiskon As SqlTypes.SqlDouble
#End Region

#Region "Parameters"

        Public Property LayanDiskon() As SqlTypes.SqlBoolean
            Get
                Return _layandiskon
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                _layandiskon = Value
            End Set
        End Property

        Public Property Cito() As SqlTypes.SqlBoolean
            Get
                Return _cito
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                _cito = Value
            End Set
        End Property

        Public Property Penyulit() As SqlTypes.SqlBoolean
            Get
                Return _penyulit
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                _penyulit = Value
            End Set
        End Property

        Public Property Adm() As SqlTypes.SqlBoolean
            Get
                Return _adm
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                _adm = Value
            End Set
        End Property

        Public Property Costshr() As SqlTypes.SqlBoolean
            Get
                Return _costshr
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                _costshr = Value
            End Set
        End Property

        Public Property Layanvar() As SqlTypes.SqlBoolean
            Get
                Return _layanvar
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                _layanvar = Value
            End Set
        End Property

        Public Property Nonaskes() As SqlTypes.SqlBoolean
            Get
                Return _nonaskes
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                _nonaskes = Value
            End Set
        End Property

        Public Property Nonastek() As SqlTypes.SqlBoolean
            Get
                Return _nonastek
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                _nonastek = Value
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

        Public Property Posting() As SqlTypes.SqlBoolean
            Get
                Return _posting
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                _posting = Value
            End Set
        End Property

        Public Property Piutinst() As SqlTypes.SqlBoolean
            Get
                Return _piutinst
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                _piutinst = Value
            End Set
        End Property

        Public Property Paket() As SqlTypes.SqlBoolean
            Get
                Return _paket
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                _paket = Value
            End Set
        End Property

        Public Property Kdcharge() As SqlTypes.SqlString
            Get
                Return _kdcharge
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                _kdcharge = Value
            End Set
        End Property

        Public Property Notagih() As SqlTypes.SqlString
            Get
                Return _notagih
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                _notagih = Value
            End Set
        End Property

        Public Property Usrupdate() As SqlTypes.SqlString
            Get
                Return _usrupdate
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                _usrupdate = Value
            End Set
        End Property

        Public Property Usrinsert() As SqlTypes.SqlString
            Get
                Return _usrinsert
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                _usrinsert = Value
            End Set
        End Property

        Public Property VerifikasiFlag() As SqlTypes.SqlBoolean
            Get
                Return _verifikasiflag
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                If Not Value.IsNull Then _verifikasiflag = Value
            End Set
        End Property

        Public Property Nobukti() As SqlTypes.SqlString
            Get
                Return _nobukti
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                _nobukti = Value
            End Set
        End Property

        Public Property Noreg() As SqlTypes.SqlString
            Get
                Return _noreg
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                _noreg = Value
            End Set
        End Property

        ''' <summary>
        ''' Uses the same Null guard as VerifikasiFlag. An instance reused for another row keeps its
        ''' old NoregRj unless a non-null value replaces it, and both Update and SelectByNoRegRj
        ''' then use the value it kept.
        ''' </summary>
        Public Property NoregRj() As SqlTypes.SqlString
            Get
                Return _noregrj
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Not Value.IsNull Then _noregrj = Value
            End Set
        End Property

        ''' <summary>
        ''' Null assignments are skipped, as in NoregRj; the value it keeps feeds both Update and
        ''' SelectByNoRegRd.
        ''' </summary>
        Public Property NoregRd() As SqlTypes.SqlString
            Get
                Return _noregrd
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Not Value.IsNull Then _noregrd = Value
            End Set
        End Property

        ''' <summary>
        ''' Null assignments are skipped, as in NoregRj.
        ''' </summary>
        Public Property NoResep() As SqlTypes.SqlString
            Get
                Return _noresep
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Not Value.IsNull Then _noresep = Value
            End Set
        End Property

        Public Property Jamtrans() As SqlTypes.SqlString
            Get
                Return _jamtrans
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                _jamtrans = Value
            End Set
        End Property

        Public Property Kdruanglayan() As SqlTypes.SqlString
            Get
                Return _kdruanglayan
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                _kdruanglayan = Value
            End Set
        End Property

        Public Property Kdruangrawat() As SqlTypes.SqlString
            Get
                Return _kdruangrawat
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                _kdruangrawat = Value
            End Set
        End Property

        Public Property Kdkelas() As SqlTypes.SqlString
            Get
                Return _kdkelas
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                _kdkelas = Value
            End Set
        End Property

        Public Property Kddokter() As SqlTypes.SqlString
            Get
                Return _kddokter
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                _kddokter = Value
            End Set
        End Property

        Public Property Kdlayan() As SqlTypes.SqlString
            Get
                Return _kdlayan
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                _kdlayan = Value
            End Set
        End Property

        Public Property JnsDiskon() As SqlTypes.SqlString
            Get
                Return _jnsdiskon
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Not Value.IsNull Then _jnsdiskon = Value
            End Set
        End Property

        Public ReadOnly Property Tgltrans() As SqlTypes.SqlDateTime
            Get
                Return _tgltrans
            End Get
        End Property

        Public Property Tglupdate() As SqlTypes.SqlDateTime
            Get
                Return _tglupdate
            End Get
            Set(ByVal Value As SqlTypes.SqlDateTime)
                _tglupdate = Value
            End Set
        End Property

        Public Property Tglinsert() As SqlTypes.SqlDateTime
            Get
                Return _tglinsert
            End Get
            Set(ByVal Value As SqlTypes.SqlDateTime)
                _tglinsert = Value
            End Set
        End Property

        Public ReadOnly Property Tgltagih() As SqlTypes.SqlDateTime
            Get
                Return _tgltagih
            End Get
        End Property

        Public Property Komptr1() As SqlTypes.SqlMoney
            Get
                Return _komptr1
            End Get
            Set(ByVal Value As SqlTypes.SqlMoney)
                _komptr1 = Value
            End Set
        End Property

        Public Property Komptr2() As SqlTypes.SqlMoney
            Get
                Return _komptr2
            End Get
            Set(ByVal Value As SqlTypes.SqlMoney)
                _komptr2 = Value
            End Set
        End Property

        Public Property Komptr3() As SqlTypes.SqlMoney
            Get
                Return _komptr3
            End Get
            Set(ByVal Value As SqlTypes.SqlMoney)
                _komptr3 = Value
            End Set
        End Property

        Public Property Komptr4() As SqlTypes.SqlMoney
            Get
                Return _komptr4
            End Get
            Set(ByVal Value As SqlTypes.SqlMoney)
                _komptr4 = Value
            End Set
        End Property

        Public Property Komptr1sl() As SqlTypes.SqlMoney
            Get
                Return _komptr1sl
            End Get
            Set(ByVal Value As SqlTypes.SqlMoney)
                _komptr1sl = Value
            End Set
        End Property

        Public Property Komptr2sl() As SqlTypes.SqlMoney
            Get
                Return _komptr2sl
            End Get
            Set(ByVal Value As SqlTypes.SqlMoney)
                _komptr2sl = Value
            End Set
        End Property

        Public Property Komptr3bb() As SqlTypes.SqlMoney
            Get
                Return _komptr3bb
            End Get
            Set(ByVal Value As SqlTypes.SqlMoney)
                _komptr3bb = Value
            End Set
        End Property

        Public Property Komptr4bb() As SqlTypes.SqlMoney
            Get
                Return _komptr4bb
            End Get
            Set(ByVal Value As SqlTypes.SqlMoney)
                _komptr4bb = Value
            End Set
        End Property

        Public Property Komptr1bb() As SqlTypes.SqlMoney
            Get
                Return _komptr1bb
            End Get
            Set(ByVal Value As SqlTypes.SqlMoney)
                _komptr1bb = Value
            End Set
        End Property

        Public Property Komptr2bb() As SqlTypes.SqlMoney
            Get
                Return _komptr2bb
            End Get
            Set(ByVal Value As SqlTypes.SqlMoney)
                _komptr2bb = Value
            End Set
        End Property

        Public Property Komptr3sl() As SqlTypes.SqlMoney
            Get
                Return _komptr3sl
            End Get
            Set(ByVal Value As SqlTypes.SqlMoney)
                _komptr3sl = Value
            End Set
        End Property

        Public Property Komptr4sl() As SqlTypes.SqlMoney
            Get
                Return _komptr4sl
            End Get
            Set(ByVal Value As SqlTypes.SqlMoney)
                _komptr4sl = Value
            End Set
        End Property

        Public Property Dkomptr1() As SqlTypes.SqlMoney
            Get
                Return _dkomptr1
            End Get
            Set(ByVal Value As SqlTypes.SqlMoney)
                _dkomptr1 = Value
            End Set
        End Property

        Public Property Dkomptr2() As SqlTypes.SqlMoney
            Get
                Return _dkomptr2
            End Get
            Set(ByVal Value As SqlTypes.SqlMoney)
                _dkomptr2 = Value
            End Set
        End Property

        Public Property Dkomptr3() As SqlTypes.SqlMoney
            Get
                Return _dkomptr3
            End Get
            Set(ByVal Value As SqlTypes.SqlMoney)
                _dkomptr3 = Value
            End Set
        End Property

        Public Property Dkomptr4() As SqlTypes.SqlMoney
            Get
                Return _dkomptr4
            End Get
            Set(ByVal Value As SqlTypes.SqlMoney)
                _dkomptr4 = Value
            End Set
        End Property

        Public Property Qty() As SqlTypes.SqlDecimal
            Get
                Return _qty
            End Get
            Set(ByVal Value As SqlTypes.SqlDecimal)
                _qty = Value
            End Set
        End Property

        ''' <summary>
        ''' Picks the row for Delete. UpdateDiskonProrata reads Counter.Value, so it must be
        ''' non-null before that call.
        ''' </summary>
        Public Property Counter() As SqlTypes.SqlDecimal
            Get
                Return _counter
            End Get
            Set(ByVal Value As SqlTypes.SqlDecimal)
                _counter = Value
            End Set
        End Property

        Public Property tpasien() As SqlTypes.SqlMoney
            Get
                Return _tpasien
            End Get
            Set(ByVal Value As SqlTypes.SqlMoney)
                _tpasien = Value
            End Set
        End Property

        Public Property tinstansi() As SqlTypes.SqlMoney
            Get
                Return _tinstansi
            End Get
            Set(ByVal Value As SqlTypes.SqlMoney)
                _tinstansi = Value
            End Set
        End Property

        Public Property amtcito() As SqlTypes.SqlMoney
            Get
                Return _amtcito
            End Get
            Set(ByVal Value As SqlTypes.SqlMoney)
                _amtcito = Value
            End Set
        End Property

        Public Property amtcitosl() As SqlTypes.SqlMoney
            Get
                Return _amtcitosl
            End Get
            Set(ByVal Value As SqlTypes.SqlMoney)
                _amtcitosl = Value
            End Set
        End Property

        Public Property amtcitobb() As SqlTypes.SqlMoney
            Get
                Return _amtcitobb
            End Get
            Set(ByVal Value As SqlTypes.SqlMoney)
                _amtcitobb = Value
            End Set
        End Property

        Public Property amtpenyulit() As SqlTypes.SqlMoney
            Get
                Return _amtpenyulit
            End Get
            Set(ByVal Value As SqlTypes.SqlMoney)
                _amtpenyulit = Value
            End Set
        End Property

        Public Property amtpenyulitsl() As SqlTypes.SqlMoney
            Get
                Return _amtpenyulitsl
            End Get
            Set(ByVal Value As SqlTypes.SqlMoney)
                _amtpenyulitsl = Value
            End Set
        End Property

        Public Property amtpenyulitbb() As SqlTypes.SqlMoney
            Get
                Return _amtpenyulitbb
            End Get
            Set(ByVal Value As SqlTypes.SqlMoney)
                _amtpenyulitbb = Value
            End Set
        End Property

        Public Property All() As SqlTypes.SqlBoolean
            Get
                Return _all
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                _all = Value
            End Set
        End Property

        ''' <summary>
        ''' Has no setter; together with TglAkhir and All it makes up the range sent by
        ''' SelectForDetilTransaksi.
        ''' </summary>
        Public ReadOnly Property TglAwal() As SqlTypes.SqlDateTime
            Get
                Return _tglawal
            End Get
        End Property

        Public ReadOnly Property TglAkhir() As SqlTypes.SqlDateTime
            Get
                Return _tglakhir
            End Get
        End Property

        Public Property PcDiskon() As SqlTypes.SqlDouble
            Get
                Return _pcdiskon
            End Get
            Set(ByVal Value As SqlTypes.SqlDouble)
                _pcdiskon = Value
            End Set
        End Property


#End Region
        ''' <summary>
        ''' This parameterless form sets no connection string, unlike the overload below.
        ''' </summary>
        Sub New()
        End Sub
        ''' <summary>
        ''' Passes the connection string to BRInteractionBase through MyBase.ConnectionString.
        ''' </summary>
        Sub New(ByVal strConnectionString As String)
            MyBase.ConnectionString = strConnectionString
        End Sub

#Region "Methods"
        ''' <summary>
        ''' Sends the row's fields as parameters of spri_dttransaksi_Update and leaves it to the
        ''' procedure to decide which row they change. Returns True after ExecuteNonQuery. Any
        ''' exception in the Try is published, and the function then runs off its end and returns
        ''' False, the Boolean default. No transaction is attached to this command.
        ''' </summary>
        Public Overrides Function Update() As Boolean

            Dim SqlCmd As New SqlCommand

            With SqlCmd
                .CommandText = "dbo.[spri_dttransaksi_Update]"
                .CommandType = CommandType.StoredProcedure
                .Connection = _mainConnection

                Try
                    ' Parameters.Add with a name and a value lets SqlClient infer each SqlDbType
                    ' from the SqlTypes value: SqlMoney gives money, SqlString gives nvarchar and
                    ' SqlDecimal gives decimal. A Null field is sent as a database null.
                    .Parameters.Add("@counter", _counter)
                    .Parameters.Add("@nobukti", _nobukti)
                    .Parameters.Add("@noreg", _noreg)
                    .Parameters.Add("@tgltrans", _tgltrans)
                    .Parameters.Add("@jamtrans", _jamtrans)
                    .Parameters.Add("@kdruanglayan", _kdruanglayan)
                    .Parameters.Add("@kdruangrawat", _kdruangrawat)
                    .Parameters.Add("@kdkelas", _kdkelas)
                    .Parameters.Add("@kddokter", _kddokter)
                    .Parameters.Add("@kdlayan", _kdlayan)
                    .Parameters.Add("@qty", _qty)
                    .Parameters.Add("@komptr1", _komptr1)
                    .Parameters.Add("@komptr2", _komptr2)
                    .Parameters.Add("@komptr3", _komptr3)
                    .Parameters.Add("@komptr4", _komptr4)
                    .Parameters.Add("@komptr1sl", _komptr1sl)
                    .Parameters.Add("@komptr2sl", _komptr2sl)
                    .Parameters.Add("@komptr3sl", _komptr3sl)
                    .Parameters.Add("@komptr4sl", _komptr4sl)
                    .Parameters.Add("@dkomptr1", _dkomptr1)
                    .Parameters.Add("@dkomptr2", _dkomptr2)
                    .Parameters.Add("@dkomptr3", _dkomptr3)
                    .Parameters.Add("@dkomptr4", _dkomptr4)
                    .Parameters.Add("@komptr1bb", _komptr1bb)
                    .Parameters.Add("@komptr2bb", _komptr2bb)
                    .Parameters.Add("@komptr3bb", _komptr3bb)
                    .Parameters.Add("@komptr4bb", _komptr4bb)
                    .Parameters.Add("@cito", _cito)
                    .Parameters.Add("@penyulit", _penyulit)
                    .Parameters.Add("@adm", _adm)
                    .Parameters.Add("@costshr", _costshr)
                    .Parameters.Add("@layanvar", _layanvar)
                    .Parameters.Add("@nonaskes", _nonaskes)
                    .Parameters.Add("@nonastek", _nonastek)
                    .Parameters.Add("@batal", _batal)
                    .Parameters.Add("@posting", _posting)
                    .Parameters.Add("@piutinst", _piutinst)
                    .Parameters.Add("@kdcharge", _kdcharge)
                    .Parameters.Add("@notagih", _notagih)
                    .Parameters.Add("@tgltagih", _tgltagih)
                    .Parameters.Add("@amtcito", _amtcito)
                    .Parameters.Add("@amtcitosl", _amtcitosl)
                    .Parameters.Add("@amtcitobb", _amtcitobb)
                    .Parameters.Add("@amtpenyulit", _amtpenyulit)
                    .Parameters.Add("@amtpenyulitsl", _amtpenyulitsl)
                    .Parameters.Add("@amtpenyulitbb", _amtpenyulitbb)
                    .Parameters.Add("@tpasien", _tpasien)
                    .Parameters.Add("@tinstansi", _tinstansi)
                    .Parameters.Add("@usrupdate", _usrupdate)
                    .Parameters.Add("@paket", _paket)
                    .Parameters.Add("@layandiskon", _layandiskon)
                    .Parameters.Add("@noregrj", _noregrj)
                    .Parameters.Add("@noregrd", _noregrd)
                    ' The property is JnsDiskon, but the procedure parameter is @kdalsdiskon; keep
                    ' this pairing if either one is renamed.
                    .Parameters.Add("@kdalsdiskon", _jnsdiskon)
                    .Parameters.Add("@verifikasiflag", _verifikasiflag)
                    .Parameters.Add("@pcdiskon", _pcdiskon)

                    ' The connection is opened only after the command is complete. Finally closes
                    ' it on both success and failure, including after Return True.
                    _mainConnection.Open()
                    .ExecuteNonQuery()
                    Return True

                Catch ex As Exception
                    ' After the error is published, execution leaves the Try and the function ends
                    ' with no Return, so the caller gets False.
                    Common.ExceptionManager.Publish(ex)
                Finally
                    _mainConnection.Close()
                    ' This Dispose belongs to the SqlCommand from the With block.
                    .Dispose()
                End Try
            End With
        End Function

        ''' <summary>
        ''' Deletes one detail row by _counter and, when a header for _nobukti still exists, deletes
        ''' that header too. Both steps run in one transaction, so a failure in either step rolls
        ''' back both. _counter and _nobukti must both be set. Returns True after the commit; on an
        ''' error inside the Try it rolls back, publishes the error and returns False.
        ''' </summary>
        Public Overrides Function Delete() As Boolean
            Dim SqlCmd As New SqlCommand

            With SqlCmd
                .CommandText = "dbo.[spri_dttransaksi_Delete]"
                .CommandType = CommandType.StoredProcedure
                ' Open and Begintrans run before the Try. An error in them therefore propagates to
                ' the caller without being published, and the Finally below, with its Close, does
                ' not run for it.
                _mainConnection.Open()
                .Connection = _mainConnection
                .Parameters.Add("@counter", _counter)

                ' Begintrans must come before the next line, which reads _transaction. The command
                ' has to be bound to the pending transaction before ExecuteNonQuery.
                Begintrans()
                .Transaction = _transaction

                Try
                    .ExecuteNonQuery()
                    ' The header check runs after the detail delete, on the same open connection
                    ' and transaction, so the lookup sees the data as this transaction has left
                    ' it.
                    If fHeaderExists() Then

                        ' A second command is built instead of reusing SqlCmd, because SqlCmd's
                        ' parameter list already holds @counter.
                        Dim cmd As New SqlCommand

                        With cmd
                            .CommandText = "spri_hdtransaksi_delete"
                            .CommandType = CommandType.StoredProcedure
                            .Connection = _mainConnection
                            .Transaction = _transaction
                            .Parameters.Add("@nobukti", _nobukti)

                            .ExecuteNonQuery()

                        End With
                    End If

                    ' Reached only when the detail delete, the header check and any header delete
                    ' have all succeeded; the Return after it still passes through Finally.
                    CommitTrans()
                    Return True

                Catch ex As Exception
                    ' Also undoes the detail delete when the header step was the part that failed.
                    RollBackTrans()
                    Common.ExceptionManager.Publish(ex)
                Finally
                    _mainConnection.Close()
                    .Dispose()
                    ' _transaction is disposed whether the commit or the rollback ran.
                    _transaction.Dispose()
                End Try
            End With
        End Function


        ''' <summary>
        ''' Expects the caller to have opened _mainConnection and begun _transaction, as Delete
        ''' does. The command must carry _transaction because SqlClient refuses to execute a command
        ''' without it on a connection with a pending local transaction. Any error here is rethrown
        ''' to the caller, so Delete rolls back the detail delete as well.
        ''' </summary>
        Function fHeaderExists() As Boolean

            Dim SqlCmd As New SqlCommand
            With SqlCmd
                .CommandText = "spri_hdtransaksi_selectone"
                .CommandType = CommandType.StoredProcedure
                Dim dt As New DataTable("hdtansaksi") ' kita buat variable kosong, nanti datanya diisikan dari command di atas
                ' The adapter holds this same command object, so the Connection, Transaction and
                ' parameter set on the lines below are in effect when Fill runs.
                Dim da As New SqlDataAdapter(SqlCmd)
                .Connection = _mainConnection
                .Transaction = _transaction

                Try
                    .Parameters.Add("@nobukti", _nobukti)
                    ' The connection is already open from Delete, so Fill leaves it open, and the
                    ' header delete that follows this call needs it open.
                    da.Fill(dt)
                    ' Any row count above zero counts as present; for example, two rows for one
                    ' nobukti still give True.
                    Return (dt.Rows.Count > 0)
                Catch ex As Exception
                    Throw
                Finally
                    ' Disposes only the command and the adapter; the open connection and the
                    ' transaction stay with Delete.
                    SqlCmd.Dispose()
                    da.Dispose()
                End Try
            End With

        End Function
        ''' <summary>
        ''' Fills a table named ri_dttransaksi from spri_dttransaksi_SelectAll with no parameters,
        ''' so no property needs to be set. On error the exception is published and the function
        ''' returns Nothing rather than an empty table, so callers must check for Nothing before
        ''' reading Rows.
        ''' </summary>
        Public Overrides Function SelectAll() As DataTable
            Dim SqlCmd As New SqlCommand
            With SqlCmd
                .CommandText = "dbo.[spri_dttransaksi_SelectAll]"
                .CommandType = CommandType.StoredProcedure

                Dim dt As New DataTable("ri_dttransaksi")
                Dim da As New SqlDataAdapter(SqlCmd)
                .Connection = _mainConnection

                Try
                    ' Fill leaves a connection it did not open as it finds it, so the Close in
                    ' Finally is what closes it.
                    _mainConnection.Open()
                    da.Fill(dt)
                    Return dt
                Catch ex As Exception
                    Common.ExceptionManager.Publish(ex)
                Finally
                    _mainConnection.Close()
                    .Dispose()
                    da.Dispose()
                End Try
            End With
        End Function

        ''' <summary>
        ''' Follows the same fill-and-return pattern as SelectAll, filtered by NoregRj. Because its
        ''' setter ignores Null, the filter is the last non-null value assigned, or Null on a new
        ''' instance.
        ''' </summary>
        Public Function SelectByNoRegRj() As DataTable
            Dim SqlCmd As New SqlCommand
            With SqlCmd
                .CommandText = "dbo.[spri_dttransaksi_SelectByNoRegRJ]"
                .CommandType = CommandType.StoredProcedure

                Dim dt As New DataTable("ri_dttransaksi")
                Dim da As New SqlDataAdapter(SqlCmd)
                .Connection = _mainConnection

                Try
                    .Parameters.Add("@noregrj", _noregrj)
                    _mainConnection.Open()
                    da.Fill(dt)
                    Return dt
                Catch ex As Exception
                    Common.ExceptionManager.Publish(ex)
                Finally
                    _mainConnection.Close()
                    .Dispose()
                    da.Dispose()
                End Try
            End With
        End Function

        ''' <summary>
        ''' Follows the same pattern, filtered by NoregRd, whose setter also ignores Null
        ''' assignments.
        ''' </summary>
        Public Function SelectByNoRegRd() As DataTable
            Dim SqlCmd As New SqlCommand
            With SqlCmd
                .CommandText = "dbo.[spri_dttransaksi_SelectByNoRegRD]"
                .CommandType = CommandType.StoredProcedure

                Dim dt As New DataTable("ri_dttransaksi")
                Dim da As New SqlDataAdapter(SqlCmd)
                .Connection = _mainConnection

                Try
                    .Parameters.Add("@noregrd", _noregrd)

                    _mainConnection.Open()
                    da.Fill(dt)
                    Return dt
                Catch ex As Exception
                    Common.ExceptionManager.Publish(ex)
                Finally
                    _mainConnection.Close()
                    .Dispose()
                    da.Dispose()
                End Try
            End With
        End Function

        ''' <summary>
        ''' Filtered by Nobukti. Returns Nothing on error and a table with no rows when nothing
        ''' matches.
        ''' </summary>
        Public Function SelectByNoBukti() As DataTable
            Dim SqlCmd As New SqlCommand
            With SqlCmd
                .CommandText = "dbo.[spri_dttransaksi_SelectByNoBukti]"
                .CommandType = CommandType.StoredProcedure

                Dim dt As New DataTable("ri_dttransaksi")
                Dim da As New SqlDataAdapter(SqlCmd)
                .Connection = _mainConnection

                Try
                    .Parameters.Add("@nobukti", _nobukti)

                    _mainConnection.Open()
                    da.Fill(dt)
                    Return dt
                Catch ex As Exception
                    Common.ExceptionManager.Publish(ex)
                Finally
                    _mainConnection.Close()
                    .Dispose()
                    da.Dispose()
                End Try
            End With
        End Function

        ''' <summary>
        ''' Filtered by Noreg alone, through spri_dttransaksi_SelectByNoreg.
        ''' </summary>
        Public Function SelectByNoreg() As DataTable
            Dim SqlCmd As New SqlCommand
            With SqlCmd
                .CommandText = "dbo.[spri_dttransaksi_SelectByNoreg]"
                .CommandType = CommandType.StoredProcedure

                Dim dt As New DataTable("ri_dttransaksi")
                Dim da As New SqlDataAdapter(SqlCmd)
                .Connection = _mainConnection

                Try
                    .Parameters.Add("@noreg", _noreg)

                    _mainConnection.Open()
                    da.Fill(dt)
                    Return dt
                Catch ex As Exception
                    Common.ExceptionManager.Publish(ex)
                Finally
                    _mainConnection.Close()
                    .Dispose()
                    da.Dispose()
                End Try
            End With
        End Function

        ''' <summary>
        ''' Uses the same Noreg filter as SelectByNoreg but a separate procedure; which rows count
        ''' as verified is decided there, not here.
        ''' </summary>
        Public Function SelectByNoregAfterVerification() As DataTable
            Dim SqlCmd As New SqlCommand
            With SqlCmd
                .CommandText = "dbo.[spri_dttransaksi_SelectByNoregAfterVerification]"
                .CommandType = CommandType.StoredProcedure

                Dim dt As New DataTable("ri_dttransaksi")
                Dim da As New SqlDataAdapter(SqlCmd)
                .Connection = _mainConnection

                Try
                    .Parameters.Add("@noreg", _noreg)

                    _mainConnection.Open()
                    da.Fill(dt)
                    Return dt
                Catch ex As Exception
                    Common.ExceptionManager.Publish(ex)
                Finally
                    _mainConnection.Close()
                    .Dispose()
                    da.Dispose()
                End Try
            End With
        End Function

        ''' <summary>
        ''' Noreg filter through the RinciPasien procedure; SelectByNoregRinciInstansi below differs
        ''' only in the procedure it names.
        ''' </summary>
        Public Function SelectByNoregRinciPasien() As DataTable
            Dim SqlCmd As New SqlCommand
            With SqlCmd
                .CommandText = "dbo.[spri_dttransaksi_SelectByNoregRinciPasien]"
                .CommandType = CommandType.StoredProcedure

                Dim dt As New DataTable("ri_dttransaksi")
                Dim da As New SqlDataAdapter(SqlCmd)
                .Connection = _mainConnection

                Try
                    .Parameters.Add("@noreg", _noreg)

                    _mainConnection.Open()
                    da.Fill(dt)
                    Return dt
                Catch ex As Exception
                    Common.ExceptionManager.Publish(ex)
                Finally
                    _mainConnection.Close()
                    .Dispose()
                    da.Dispose()
                End Try
            End With
        End Function

        ''' <summary>
        ''' Same Noreg-only call as SelectByNoregRinciPasien, through the RinciInstansi procedure.
        ''' </summary>
        Public Function SelectByNoregRinciInstansi() As DataTable
            Dim SqlCmd As New SqlCommand
            With SqlCmd
                .CommandText = "dbo.[spri_dttransaksi_SelectByNoregRinciInstansi]"
                .CommandType = CommandType.StoredProcedure

                Dim dt As New DataTable("ri_dttransaksi")
                Dim da As New SqlDataAdapter(SqlCmd)
                .Connection = _mainConnection

                Try
                    .Parameters.Add("@noreg", _noreg)
                    _mainConnection.Open()
                    da.Fill(dt)
                    Return dt
                Catch ex As Exception
                    Common.ExceptionManager.Publish(ex)
                Finally
                    _mainConnection.Close()
                    .Dispose()
                    da.Dispose()
                End Try
            End With
        End Function
        ''' <summary>
        ''' Noreg filter. The returned table is named ri_dttransaksi like the others, whatever
        ''' columns the billing procedure returns.
        ''' </summary>
        Public Function SelectForBilling() As DataTable
            Dim SqlCmd As New SqlCommand
            With SqlCmd
                .CommandText = "dbo.[spri_dttransaksi_SelectForBilling]"
                .CommandType = CommandType.StoredProcedure

                Dim dt As New DataTable("ri_dttransaksi")
                Dim da As New SqlDataAdapter(SqlCmd)
                .Connection = _mainConnection

                Try
                    .Parameters.Add("@noreg", _noreg)

                    _mainConnection.Open()
                    da.Fill(dt)
                    Return dt
                Catch ex As Exception
                    Common.ExceptionManager.Publish(ex)
                Finally
                    _mainConnection.Close()
                    .Dispose()
                    da.Dispose()
                End Try
            End With
        End Function

        ''' <summary>
        ''' Sends four parameters: Noreg, the TglAwal to TglAkhir range and the All flag. TglAwal
        ''' and TglAkhir have no setters, so their values come straight from the fields, and a Null
        ''' in any of the four is sent as a database null.
        ''' </summary>
        Public Function SelectForDetilTransaksi() As DataTable
            Dim SqlCmd As New SqlCommand
            With SqlCmd
                .CommandText = "dbo.[spri_dttransaksi_SelectForDetilTransaksi]"
                .CommandType = CommandType.StoredProcedure

                Dim dt As New DataTable("ri_dttransaksi")
                Dim da As New SqlDataAdapter(SqlCmd)
                .Connection = _mainConnection

                Try
                    .Parameters.Add("@noreg", _noreg)
                    .Parameters.Add("@tglawal", _tglawal)
                    .Parameters.Add("@tglakhir", _tglakhir)
                    .Parameters.Add("@all", _all)
                    _mainConnection.Open()
                    da.Fill(dt)
                    Return dt
                Catch ex As Exception
                    Common.ExceptionManager.Publish(ex)
                Finally
                    _mainConnection.Close()
                    .Dispose()
                    da.Dispose()
                End Try
            End With
        End Function
        Public Function SelectBynolab() As DataTable
            Dim SqlCmd As New SqlCommand
            With SqlCmd
                .CommandText = "dbo.[splb_TransaksiDTRi_SelectBynolab]"
                .CommandType = CommandType.StoredProcedure

                Dim dt As New DataTable("lb_trnsdtRi")
                Dim da As New SqlDataAdapter(SqlCmd)
                .Connection = _mainConnection

                Try
                    .Parameters.Add("@nolab", _nobukti)

                    _mainConnection.Open()
                    da.Fill(dt)
                    Return dt
                Catch ex As Exception
                    Common.ExceptionManager.Publish(ex)
                Finally
                    _mainConnection.Close()
                    .Dispose()
                    da.Dispose()
                End Try
            End With
        End Function
        Public Function SelectForInfoLab() As DataTable
            Dim SqlCmd As New SqlCommand
            With SqlCmd
                .CommandText = "dbo.[splb_TransaksiDTRi_SelectForInformasiLab]"
                .CommandType = CommandType.StoredProcedure

                Dim dt As New DataTable("lb_trnsdtRi")
                Dim da As New SqlDataAdapter(SqlCmd)
                .Connection = _mainConnection

                Try
                    .Parameters.Add("@nolab", _nobukti)

                    _mainConnection.Open()
                    da.Fill(dt)
                    Return dt
                Catch ex As Exception
                    Common.ExceptionManager.Publish(ex)
                Finally
                    _mainConnection.Close()
                    .Dispose()
                    da.Dispose()
                End Try
            End With
        End Function

        ''' <summary>
        ''' Filtered by Noreg and Tgltrans; Tgltrans is read-only, so the date comes from _tgltrans
        ''' as it stands.
        ''' </summary>
        Public Function SelectByNoRegTglTrans() As DataTable
            Dim SqlCmd As New SqlCommand
            With SqlCmd
                .CommandText = "dbo.[spri_dttransaksi_SelectByNoRegTglTrans]"
                .CommandType = CommandType.StoredProcedure

                Dim dt As New DataTable("ri_dttransaksi")
                Dim da As New SqlDataAdapter(SqlCmd)
                .Connection = _mainConnection

                Try
                    .Parameters.Add("@noreg", _noreg)
                    .Parameters.Add("@tgltrans", _tgltrans)
                    _mainConnection.Open()
                    da.Fill(dt)
                    Return dt
                Catch ex As Exception
                    Common.ExceptionManager.Publish(ex)
                Finally
                    _mainConnection.Close()
                    .Dispose()
                    da.Dispose()
                End Try
            End With
        End Function

        ''' <summary>
        ''' Runs spri_dttrtransaksi_UpdateProrata through a data adapter, so any result set the
        ''' procedure selects comes back in the returned table, named ri_dttrobat. A procedure that
        ''' selects nothing yields a table without rows. Unlike the other methods, it builds each
        ''' parameter with an explicit SqlDbType and size instead of letting SqlClient infer them.
        ''' </summary>
        Public Function UpdateDiskonProrata() As DataTable
            Dim SqlCmd As New SqlCommand
            With SqlCmd
                .CommandText = "dbo.[spri_dttrtransaksi_UpdateProrata]"
                .CommandType = CommandType.StoredProcedure

                Dim dt As New DataTable("ri_dttrobat")
                Dim da As New SqlDataAdapter(SqlCmd)
                .Connection = _mainConnection
                Try
                    ' Noreg and Nobukti are declared as char(15). CType to Object boxes the
                    ' SqlString, and SqlClient sends a Null one as a database null.
                    .Parameters.Add(New SqlClient.SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, CType(_noreg, Object)))
                    .Parameters.Add(New SqlClient.SqlParameter("@nobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, CType(_nobukti, Object)))
                    ' Precision 18 and scale 0 declare @counter as decimal(18,0), so a counter
                    ' with a fractional part does not reach the procedure unchanged.
                    .Parameters.Add(New SqlClient.SqlParameter("@counter", SqlDbType.Decimal, 9, ParameterDirection.Input, False, CType(18, Byte), CType(0, Byte), "", DataRowVersion.Proposed, CType(_counter, Object)))
                    .Parameters.Add(New SqlClient.SqlParameter("@komptr1bb", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(8, Byte), CType(0, Byte), "", DataRowVersion.Proposed, CType(_komptr1bb, Object)))
                    .Parameters.Add(New SqlClient.SqlParameter("@tpasien", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(8, Byte), CType(0, Byte), "", DataRowVersion.Proposed, CType(_tpasien, Object)))
                    .Parameters.Add(New SqlClient.SqlParameter("@tinstansi", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(8, Byte), CType(0, Byte), "", DataRowVersion.Proposed, CType(_tinstansi, Object)))

                    ' These reads of .Value throw SqlNullValueException when Counter, Nobukti,
                    ' Noreg or tpasien is Null. The Catch then publishes the error, and the method
                    ' returns Nothing before the connection opens, so the procedure never runs;
                    ' set all four first.
                    Dim cntr As Decimal = Counter.Value
                    Dim nobkti As String = Nobukti.Value
                    Dim strNoreg As String = Noreg.Value
                    Dim decKomptr1bb As Decimal = tpasien.Value
                    Dim decKomptr2bb As Decimal = tpasien.Value
                    _mainConnection.Open()
                    ' Fill runs the procedure on the connection opened just above, which stays
                    ' open until Finally closes it.
                    da.Fill(dt)

                    Return dt
                Catch ex As Exception
                    Common.ExceptionManager.Publish(ex)
                Finally
                    _mainConnection.Close()
                    .Dispose()
                    da.Dispose()
                End Try
            End With
        End Function


        ''' <summary>
        ''' Reads through sprj_Transaksi_ForTransferRI_Detil, whose name carries the sprj_ prefix
        ''' rather than spri_, filters by Noreg and returns the rows in a table named transaksi, or
        ''' Nothing on error.
        ''' </summary>
        Public Function SelectForTransferRJ_Detil() As DataTable
            Dim SqlCmd As New SqlCommand
            With SqlCmd
                .CommandText = "dbo.[sprj_Transaksi_ForTransferRI_Detil]"
                .CommandType = CommandType.StoredProcedure

                Dim dt As New DataTable("transaksi")
                Dim da As New SqlDataAdapter(SqlCmd)
                .Connection = _mainConnection

                Try

                    .Parameters.Add("@noreg", _noreg)

                    _mainConnection.Open()
                    da.Fill(dt)
                    Return dt
                Catch ex As Exception
                    Common.ExceptionManager.Publish(ex)
                Finally
                    _mainConnection.Close()
                    .Dispose()
                    da.Dispose()
                End Try
            End With
        End Function
#End Region

    End Class

End Namespace
