' Writes reorder purchase orders, purchase requests and a reorder-point staging table through SQL
' Server stored procedures, and reads reorder candidates for one warehouse. Insert and
' InsertPermintaan each open their own connection from ConnectionString. Each writes one header
' built from the first row of the caller's DataTable, then one detail per table row, all in a
' single transaction that is committed only after every call succeeds. Update_tblTempROP uses the
' same transaction pattern to run a delete and then insert its rows. The two read methods share
' _mainConnection and the warehouse code set through Kdgudang, which must be assigned before they
' run. The write methods report back through their Boolean return, NewPONumber and Exception
' instead of throwing, except when the connection itself cannot be opened.
Imports System.Text
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.Common

Namespace BussinessRules
''' <summary>
''' Business-rule object for reorder data. Its write methods catch their errors and keep them in the
''' Exception property, so callers must test the returned Boolean.
''' </summary>
Public Class reorderPO
    Inherits BRInteractionBase

    Private _kdGudang As SqlString

#Region " Constructor "
    ''' <summary>
    ''' Leaves ConnectionString as the base class provides it; the three write methods build their
    ''' own connection from that value, so it must hold a usable string before they are called.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Stores the connection string that each write method uses to open a private connection for
    ''' the length of one call.
    ''' </summary>
    Public Sub New(ByVal strConnectionString As String)
        ConnectionString = strConnectionString
    End Sub

#End Region

    ''' <summary>
    ''' Creates one purchase order: a header through spfm_PesananHD_Insert, then one line per row of
    ''' detilRow through spfm_PesananDt_Insert, in one transaction. Each row must carry pbf,
    ''' kodeBrg, satuanBsr, faktor and qtyPesan. A DBNull in any of them makes CStr or CDbl throw,
    ''' which rolls back the whole order and returns False.
    ''' </summary>
    Public Function Insert(ByVal detilRow As DataTable, ByVal tglTrans As Date, ByVal updater As String) As Boolean

        ' Both guards run before the connection is created, so Nothing or an empty table returns
        ' False with no database call and leaves NewPONumber and Exception as they were.
        If detilRow Is Nothing Then Return False
        If detilRow.Rows.Count = 0 Then Return False

        Dim result As Boolean = False
        ' A private connection per call, separate from _mainConnection, so this transaction never
        ' shares a connection with the read methods.
        Dim _con As SqlConnection = New SqlConnection(ConnectionString)

        Dim sqlTrans As SqlTransaction

        Dim MyAdapter As SqlDataAdapter


        Dim sb1, sb2 As StringBuilder

        ' Pesanan HD
        Dim _NoPesan As SqlString
        Dim _kdSupp As SqlString
        Dim _kdPesan As SqlString
        Dim _tglGlPesan As SqlDateTime
        Dim _tglGlKirim As SqlDateTime
        Dim _stofpay As SqlString
        Dim _catatan As SqlString
        Dim _tglExpired As SqlDateTime
        Dim _bppn As SqlBoolean
        Dim _fppn As SqlDouble
        Dim _bposting As SqlBoolean
        Dim _dal As SqlDateTime
        Dim _sl As SqlString
        Dim _sup As SqlString
        ' Kode pesanan baru
        Dim objHD As SqlString
        Dim oSupplier As supplier
        Dim objSV As SetVar
        Dim _mataUang, _deletePO As String

        ' Pesanan DTL
        Dim _kdbarang As SqlString
        Dim _satuanBsr As SqlString
        Dim _Faktor As SqlDouble
        Dim _hargaBsr As SqlMoney
        Dim _qtyPesan As SqlDouble
        Dim _catatanDt As SqlString
        Dim _diskonpc As SqlDouble
        Dim _bbonus, _bbonus2 As SqlBoolean

        sb1 = New StringBuilder
        With sb1
            .Append("spfm_PesananHD_Insert")
        End With

        sb2 = New StringBuilder
        With sb2
            .Append("spfm_PesananDt_Insert")
        End With

        ' Opened outside the Try, so a connection failure reaches the caller as an exception
        ' instead of a False result, and the Finally block that disposes detilRow does not run.
        _con.Open()
        Try
            ' SqlClient rejects a command on a connection with a pending local transaction unless
            ' the command's Transaction is set, so every command below is bound to this one.
            sqlTrans = _con.BeginTransaction

            Dim myCommand As New SqlCommand


            ' The header number comes from the current clock, not from tglTrans. The same value is
            ' sent with every detail line so they attach to this header.
            _NoPesan = New pesananHD().SNoPesan(Date.Now)
            ' The supplier is read only from the first row. Detail lines never read pbf, so every
            ' line of this order goes under this supplier.
            _kdSupp = New SqlString(CStr(detilRow.Rows(0)("pbf")))
            ' The order type is read from the plafon setting for the current application and sent
            ' as @skdpesan, a Char of length 5.
            _kdPesan = New SqlString(Methods.GetSettingParameter("plafon", HisConfiguration.AppId))
            ' The order, delivery and expiry dates all take tglTrans unchanged.
            _tglGlPesan = New SqlDateTime(tglTrans)
            _tglGlKirim = New SqlDateTime(tglTrans)
            _stofpay = New SqlString(String.Empty)
            _catatan = New SqlString(String.Empty)
            _tglExpired = New SqlDateTime(tglTrans)

            'cek apakah ppn
            oSupplier = New supplier
            oSupplier.KdSupplier = _kdSupp
            Dim ds1 As DataTable = oSupplier.SelectOne()
            ' The supplier's PPN flag is sent as @bppn on the header and repeated on every detail
            ' line.
            _bppn = oSupplier.Ppn

            If _bppn.Value = True Then
                _fppn = New SqlDouble(HisConfiguration.SetVar_PPn)
            Else
                _fppn = New SqlDouble(0)
            End If

            oSupplier.Dispose()
            oSupplier = Nothing

            _bposting = New SqlBoolean(False)
            ' The audit timestamp comes from this process's clock at the time of the call; updater
            ' goes out as @supdater, a Char of length 10.
            _dal = New SqlDateTime(Date.Now)
            _sup = New SqlString(updater)

            objHD = New pesananHD().SNoPesan(Date.Now)
            ' Exposed through NewPONumber. It is assigned before any insert runs, so it stays set
            ' even when the call later fails and rolls back.
            _NewPONumber = objHD.Value

            With myCommand
                .CommandText = sb1.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = _con
                .Transaction = sqlTrans
            End With
            objSV = New SetVar
            ' The currency and PO status codes are looked up in SetVar by key and prefix, then
            ' passed as @matauang and @kdStatusPO.
            _mataUang = objSV.GetValue("murp", "LG_")
            _deletePO = objSV.GetValue("dstatpo", "FM_")
            With myCommand.Parameters

                ' In these constructors the DataRowVersion and source-column arguments only matter
                ' to DataAdapter updates; for ExecuteNonQuery, the last argument is the value that
                ' is sent.
                .Add(New SqlParameter("@snopesan", SqlDbType.Char, 10, ParameterDirection.Input, False, _
                0, 0, "", DataRowVersion.Proposed, _NoPesan))
                .Add(New SqlParameter("@skdsupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, _
                0, 0, "", DataRowVersion.Proposed, _kdSupp))
                .Add(New SqlParameter("@datglpesan", SqlDbType.DateTime, 8, ParameterDirection.Input, False, _
                23, 3, "", DataRowVersion.Proposed, _tglGlPesan))
                .Add(New SqlParameter("@datglkirim", SqlDbType.DateTime, 8, ParameterDirection.Input, False, _
                23, 3, "", DataRowVersion.Proposed, _tglGlKirim))
                .Add(New SqlParameter("@skdpesan", SqlDbType.Char, 5, ParameterDirection.Input, False, _
                0, 0, "", DataRowVersion.Proposed, _kdPesan))
                .Add(New SqlParameter("@stofpay", SqlDbType.Char, 5, ParameterDirection.Input, False, _
                0, 0, "", DataRowVersion.Proposed, _stofpay))
                .Add(New SqlParameter("@scatatan", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, _
                0, 0, "", DataRowVersion.Proposed, _catatan))
                .Add(New SqlParameter("@bppn", SqlDbType.Bit, 1, ParameterDirection.Input, False, _
                1, 0, "", DataRowVersion.Proposed, _bppn))
                .Add(New SqlParameter("@fppn", SqlDbType.Float, 8, ParameterDirection.Input, False, _
                38, 0, "", DataRowVersion.Proposed, New SqlDouble(HisConfiguration.SetVar_PPn)))
                .Add(New SqlParameter("@bposting", SqlDbType.Bit, 1, ParameterDirection.Input, False, _
                1, 0, "", DataRowVersion.Proposed, New SqlBoolean(False)))
                .Add(New SqlParameter("@bpostingtrm", SqlDbType.Bit, 1, ParameterDirection.Input, False, _
                1, 0, "", DataRowVersion.Proposed, New SqlBoolean(False)))
                .Add(New SqlParameter("@fob", SqlDbType.Char, 10, ParameterDirection.Input, False, _
                0, 0, "", DataRowVersion.Proposed, New SqlString(String.Empty)))
                .Add(New SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, _
                23, 3, "", DataRowVersion.Proposed, _dal))
                .Add(New SqlParameter("@slupdate2", SqlDbType.Char, 8, ParameterDirection.Input, False, _
                0, 0, "", DataRowVersion.Proposed, _sl))
                .Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, _
                0, 0, "", DataRowVersion.Proposed, _sup))
                .Add(New SqlParameter("@uangmuka", SqlDbType.Money, 8, ParameterDirection.Input, False, _
                19, 4, "", DataRowVersion.Proposed, New SqlMoney(0)))
                .Add(New SqlParameter("@diskonpc", SqlDbType.Float, 8, ParameterDirection.Input, False, _
                38, 0, "", DataRowVersion.Proposed, New SqlDouble(0)))
                .Add(New SqlParameter("@diskonrp", SqlDbType.Money, 8, ParameterDirection.Input, False, _
                19, 4, "", DataRowVersion.Proposed, New SqlMoney(0)))
                .Add(New SqlParameter("@syaratbayar", SqlDbType.Text, 16, ParameterDirection.Input, False, _
                0, 0, "", DataRowVersion.Proposed, New SqlString(String.Empty)))
                .Add(New SqlParameter("@datglexpired", SqlDbType.DateTime, 8, ParameterDirection.Input, False, _
                23, 3, "", DataRowVersion.Proposed, _tglExpired))
                ' The exchange rate is fixed at 1. AddWithValue infers Int for it and NVarChar for
                ' the two SetVar strings.
                .AddWithValue("@kurs", 1)
                .AddWithValue("@matauang", _mataUang)
                .AddWithValue("@kdStatusPO", _deletePO)
            End With
            ' The header is written first; the details follow in row order on the same
            ' transaction.
            myCommand.ExecuteNonQuery()

            With detilRow

                Dim jumlahRecord As Integer = 0
                ' Walks rows 0 to Count-1. With 3 rows this makes one header call plus 3 detail
                ' calls, and a failure on the third undoes all four.
                Do While (.Rows.Count > jumlahRecord)

                    ' A new command for each row, because adding the same parameter names twice to
                    ' one command would fail.
                    Dim sqlComm As New SqlCommand
                    With sqlComm
                        .CommandText = sb2.ToString
                        .CommandType = CommandType.StoredProcedure
                        .Connection = _con
                        .Transaction = sqlTrans
                    End With

                    _kdbarang = New SqlString(CStr(.Rows(jumlahRecord)("kodeBrg")))
                    _satuanBsr = New SqlString(CStr(.Rows(jumlahRecord)("satuanBsr")))
                    _Faktor = New SqlDouble(CDbl(.Rows(jumlahRecord)("faktor")))
                    ' The price comes from the item master through inventoryItem, not from
                    ' detilRow, so the table needs no price column.
                    Dim inventory As New inventoryItem()
                    inventory.KdBarang = _kdbarang
                    Dim ds As DataTable = inventory.SelectOne()
                    ' Hargadsrb is sent as both @curharga and @curharga2.
                    _hargaBsr = inventory.Hargadsrb
                    inventory.Dispose()
                    inventory = Nothing
                    ' Quantity, unit and factor are passed through as they are in the row; no
                    ' conversion by faktor happens here.
                    _qtyPesan = New SqlDouble(CDbl(.Rows(jumlahRecord)("qtyPesan")))
                    _catatanDt = New SqlString(String.Empty)
                    ' The line discount and the bonus flag are always zero or False for these
                    ' reorder lines.
                    _diskonpc = New SqlDouble(0)
                    _bbonus = New SqlBoolean(False)
                    _bbonus2 = New SqlBoolean(False)

                    ' Sets Parameters
                    With sqlComm.Parameters

                        ' Ties the line to the header through the order number generated above.
                        .Add(New SqlParameter("@snopesan", SqlDbType.Char, 10, ParameterDirection.Input, False, _
                        0, 0, "", DataRowVersion.Proposed, _NoPesan))
                        .Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, _
                        0, 0, "", DataRowVersion.Proposed, _kdbarang))
                        .Add(New SqlParameter("@ssatuan", SqlDbType.Char, 10, ParameterDirection.Input, False, _
                        0, 0, "", DataRowVersion.Proposed, _satuanBsr))
                        .Add(New SqlParameter("@ffaktor", SqlDbType.Float, 8, ParameterDirection.Input, False, _
                        38, 0, "", DataRowVersion.Proposed, _Faktor))

                        .Add(New SqlParameter("@curharga", SqlDbType.Money, 8, ParameterDirection.Input, False, _
                        19, 4, "", DataRowVersion.Proposed, _hargaBsr))

                        .Add(New SqlParameter("@fqtypesan", SqlDbType.Float, 8, ParameterDirection.Input, False, _
                        38, 0, "", DataRowVersion.Proposed, _qtyPesan))
                        .Add(New SqlParameter("@scatatan", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, _
                        0, 0, "", DataRowVersion.Proposed, _catatanDt))
                        .AddWithValue("@sspesifikasi", String.Empty)

                        .Add(New SqlParameter("@fdiskonpc", SqlDbType.Float, 8, ParameterDirection.Input, False, _
                        38, 0, "", DataRowVersion.Proposed, _diskonpc))
                        .Add(New SqlParameter("@fdiskonpc2", SqlDbType.Float, 8, ParameterDirection.Input, False, _
                        38, 0, "", DataRowVersion.Proposed, New SqlDouble(0)))
                        .Add(New SqlParameter("@bppn", SqlDbType.Bit, 1, ParameterDirection.Input, False, _
                        1, 0, "", DataRowVersion.Proposed, _bppn))
                        .Add(New SqlParameter("@bbonus", SqlDbType.Bit, 1, ParameterDirection.Input, False, _
                        1, 0, "", DataRowVersion.Proposed, _bbonus))
                        .Add(New SqlParameter("@nominta", SqlDbType.Char, 10, ParameterDirection.Input, False, _
                        0, 0, "", DataRowVersion.Proposed, New SqlString(String.Empty)))
                        .AddWithValue("@curharga2", _hargaBsr)
                    End With

                    sqlComm.ExecuteNonQuery()

                    jumlahRecord += 1
                Loop
            End With

            ' Commits only after the header and every line succeed; any earlier exception leaves
            ' result False.
            sqlTrans.Commit()
            result = True

        Catch ex As Exception
            ' Rollback discards the header and any lines already written. The error is kept in _Ex
            ' for the Exception property rather than rethrown.
            sqlTrans.Rollback()
            _Ex = ex

        Finally
            ' detilRow is disposed whether the inserts succeed or fail, so the caller's table
            ' passes to this method. Setting the ByVal parameter to Nothing affects only the local
            ' reference.
            If detilRow Is Nothing = False Then
                detilRow.Dispose()
            End If
            detilRow = Nothing

            ' Closes and disposes the per-call connection after the transaction has been committed
            ' or rolled back.
            If _con Is Nothing = False Then
                If _con.State = ConnectionState.Open Then
                    _con.Close()
                End If
                _con.Dispose()
            End If
            _con = Nothing
        End Try

        Return result

    End Function

    ' Tambah jam pada permintaan
    Public Function InsertPermintaan(ByVal detilRow As DataTable, ByVal tglTrans As Date, ByVal JamTrans As String, ByVal updater As String) As Boolean

        ' Creates one request: a header through spfm_PermintaanHD_Insert with date, time text,
        ' warehouse, location and remark, then one line per row through spfm_PermintaanDt_Insert,
        ' all in one transaction. It uses the same empty-input guard, rollback and Exception
        ' handling as Insert. Unlike Insert, each line carries its own supplier and discount from
        ' its row.
        If detilRow Is Nothing Then Return False
        If detilRow.Rows.Count = 0 Then Return False

        Dim result As Boolean = False
        Dim _con As SqlConnection = New SqlConnection(ConnectionString)

        Dim sqlTrans As SqlTransaction

        Dim MyAdapter As SqlDataAdapter


        Dim sb1, sb2 As StringBuilder

        ' Pesanan HD
        Dim _NoPesan As SqlString
        Dim _tglPesan As SqlDateTime
        Dim _JamPesan As SqlString
        Dim _kdgudang As SqlString
        Dim _kdlokasi As SqlString
        Dim _dal As SqlDateTime
        Dim _sup As SqlString
        Dim _bposting As SqlBoolean
        Dim _keterangan As SqlString

        ' Kode pesanan baru
        Dim _NewPP As SqlString

        ' Pesanan DTL
        Dim _kdbarang As SqlString
        Dim _SatuanBsr As SqlString
        Dim _faktor As SqlDouble
        Dim _hargaBsr As SqlMoney
        Dim _qtyMinta As SqlDouble
        Dim _supplier As SqlString
        Dim _catatanDt As SqlString
        Dim _diskon As SqlDouble
        Dim _bbonus As SqlBoolean
        Dim _nominta As SqlString

        sb1 = New StringBuilder
        With sb1
            .Append("spfm_PermintaanHD_Insert")
        End With

        sb2 = New StringBuilder
        With sb2
            .Append("spfm_PermintaanDt_Insert")
        End With

        ' As in Insert, a connection failure escapes as an exception instead of a False result.
        _con.Open()
        Try
            sqlTrans = _con.BeginTransaction

            Dim myCommand As New SqlCommand

            ' The request number is taken from permintaanHD for the current clock and reused as
            ' @nominta on every line.
            _NoPesan = New permintaanHD().SNoPermintaan(Date.Now)
            _tglPesan = New SqlDateTime(tglTrans)
            _JamPesan = New SqlString(JamTrans)
            ' The warehouse, location and remark are read only from the first row; these columns
            ' in later rows are ignored.
            _kdgudang = New SqlString(CStr(detilRow.Rows(0)("kdgudang")))
            _kdlokasi = New SqlString(CStr(detilRow.Rows(0)("kdlokasi")))
            _dal = New SqlDateTime(Date.Now)
            ' The trimmed updater is also sent as @usrupdate on each line.
            _sup = New SqlString(Trim(updater))
            _bposting = New SqlBoolean(False)
            _keterangan = New SqlString(CStr(detilRow.Rows(0)("keterangan")))


            _NewPP = _NoPesan
            ' NewPONumber carries the request number here and is set before any insert runs.
            _NewPONumber = _NewPP.Value

            With myCommand
                .CommandText = sb1.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = _con
                .Transaction = sqlTrans
            End With

            With myCommand.Parameters
                .Add(New SqlParameter("@nominta", SqlDbType.Char, 10, ParameterDirection.Input, False, _
                0, 0, "", DataRowVersion.Proposed, _NoPesan))
                .Add(New SqlParameter("@tglminta", SqlDbType.DateTime, 8, ParameterDirection.Input, False, _
                23, 3, "", DataRowVersion.Proposed, _tglPesan))

                ' The time text is sent as a VarChar of size 5; the precision and scale arguments
                ' have no effect on a VarChar parameter.
                .Add(New SqlParameter("@jamminta", SqlDbType.VarChar, 5, ParameterDirection.Input, False, _
                23, 3, "", DataRowVersion.Proposed, _JamPesan))

                .Add(New SqlParameter("@kdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, _
                0, 0, "", DataRowVersion.Proposed, _kdgudang))
                .Add(New SqlParameter("@kdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, _
                0, 0, "", DataRowVersion.Proposed, _kdlokasi))
                .Add(New SqlParameter("@lupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, _
                23, 3, "", DataRowVersion.Proposed, _dal))
                .Add(New SqlParameter("@updater", SqlDbType.Char, 10, ParameterDirection.Input, False, _
                0, 0, "", DataRowVersion.Proposed, _sup))
                .Add(New SqlParameter("@posting", SqlDbType.Bit, 1, ParameterDirection.Input, False, _
                1, 0, "", DataRowVersion.Proposed, _bposting))
                ' Built from a name and a value only, so SqlClient infers NVarChar from the
                ' SqlString and sizes the parameter from the value.
                .Add(New SqlParameter("@keterangan", _keterangan))

            End With
            myCommand.ExecuteNonQuery()

            With detilRow

                Dim jumlahRecord As Integer = 0
                Do While (.Rows.Count > jumlahRecord)

                    Dim sqlComm As New SqlCommand
                    With sqlComm
                        .CommandText = sb2.ToString
                        .CommandType = CommandType.StoredProcedure
                        .Connection = _con
                        .Transaction = sqlTrans
                    End With

                    ' The supplier is taken per line, so one request can hold lines for several
                    ' suppliers.
                    _supplier = New SqlString(CStr(.Rows(jumlahRecord)("pbf")))

                    _kdbarang = New SqlString(CStr(.Rows(jumlahRecord)("kodeBrg")))
                    _SatuanBsr = New SqlString(CStr(.Rows(jumlahRecord)("satuanBsr")))
                    _faktor = New SqlDouble(CDbl(.Rows(jumlahRecord)("faktor")))

                    Dim inventory As New inventoryItem()
                    inventory.KdBarang = _kdbarang
                    Dim ds As DataTable = inventory.SelectOne()
                    Dim _tender As SqlString
                    _tender = inventory.tender
                    ' Chooses the price. When the item's tender field, trimmed, equals the
                    ' fldtender setting for this application, the tender price hrgTender is used;
                    ' any other value gives Hargadsrb. A Null tender makes .Value throw, which
                    ' rolls back the request.
                    If Trim(_tender.Value) <> Methods.GetSettingParameter("fldtender", HisConfiguration.AppId) Then
                        _hargaBsr = inventory.Hargadsrb
                    Else
                        _hargaBsr = inventory.hrgTender
                    End If
                    inventory.Dispose()
                    inventory = Nothing


                    _qtyMinta = New SqlDouble(CDbl(.Rows(jumlahRecord)("qtyPesan")))
                    ' Every row needs a numeric diskon, because CDbl of DBNull throws.
                    _diskon = New SqlDouble(CDbl(.Rows(jumlahRecord)("diskon")))
                    _bbonus = New SqlBoolean(False)

                    ' Sets Parameters
                    With sqlComm.Parameters


                        ' Ties each line to the header through the request number.
                        .Add(New SqlParameter("@nominta", SqlDbType.Char, 10, ParameterDirection.Input, False, _
                        0, 0, "", DataRowVersion.Proposed, _NoPesan))
                        .Add(New SqlParameter("@kdsupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, _
                        0, 0, "", DataRowVersion.Proposed, _supplier))
                        .Add(New SqlParameter("@kdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, _
                        0, 0, "", DataRowVersion.Proposed, _kdbarang))
                        .Add(New SqlParameter("@satuan", SqlDbType.Char, 10, ParameterDirection.Input, False, _
                        0, 0, "", DataRowVersion.Proposed, _SatuanBsr))
                        .Add(New SqlParameter("@faktor", SqlDbType.Float, 8, ParameterDirection.Input, False, _
                        38, 0, "", DataRowVersion.Proposed, _faktor))
                        .Add(New SqlParameter("@harga", SqlDbType.Money, 8, ParameterDirection.Input, False, _
                        19, 4, "", DataRowVersion.Proposed, _hargaBsr))
                        .Add(New SqlParameter("@qtyminta", SqlDbType.Float, 8, ParameterDirection.Input, False, _
                        38, 0, "", DataRowVersion.Proposed, _qtyMinta))
                        .Add(New SqlParameter("@diskonpc", SqlDbType.Float, 8, ParameterDirection.Input, False, _
                        38, 0, "", DataRowVersion.Proposed, _diskon))

                        ' New lines go out with both @deactivate and @approval set to False.
                        .Add(New SqlParameter("@deactivate", SqlDbType.Bit, 1, ParameterDirection.Input, False, _
                        1, 0, "", DataRowVersion.Proposed, _bbonus))
                        .Add(New SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, _
                        0, 0, "", DataRowVersion.Proposed, _sup))
                        ' This is a plain Boolean rather than a SqlBoolean; SqlClient accepts
                        ' either for a Bit parameter.
                        .Add(New SqlParameter("@approval", SqlDbType.Bit, 1, ParameterDirection.Input, False, _
                        1, 0, "", DataRowVersion.Proposed, False))

                    End With

                    sqlComm.ExecuteNonQuery()

                    jumlahRecord += 1
                Loop
            End With

            sqlTrans.Commit()
            result = True

        Catch ex As Exception
            ' Undoes the header and any lines already written, and keeps the error for the
            ' Exception property.
            sqlTrans.Rollback()
            _Ex = ex

        Finally
            ' As in Insert, the caller's table is disposed on both success and failure.
            If detilRow Is Nothing = False Then
                detilRow.Dispose()
            End If
            detilRow = Nothing

            If _con Is Nothing = False Then
                If _con.State = ConnectionState.Open Then
                    _con.Close()
                End If
                _con.Dispose()
            End If
            _con = Nothing
        End Try

        Return result

    End Function

    ''' <summary>
    ''' Reads reorder candidates from spfm_reOrderPemesanan for the warehouse in Kdgudang into a
    ''' table named fm_reorderPO. On failure it publishes the exception and returns Nothing, since
    ''' the Catch returns no value.
    ''' </summary>
    Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As System.Data.DataTable

        Dim sqlComm As New SqlCommand
        Dim sbSQL As String = "spfm_reOrderPemesanan"


        ' Neither branch changes the command, so the result is the same for every recStatus.
        Select Case recStatus
            Case DRAVANIXRecStatus.CurrentRecord

            Case DRAVANIXRecStatus.TraceRecord

        End Select
        With sqlComm
            .CommandText = sbSQL
            .CommandType = CommandType.StoredProcedure
        End With

        Dim result As DataTable = New DataTable("fm_reorderPO")
        Dim myDA As SqlDataAdapter = New SqlDataAdapter(sqlComm)

        ' Uses the shared _mainConnection, opened here and closed in Finally. If it is already
        ' open, Open throws and the call ends in the Catch with a Nothing result.
        sqlComm.Connection = _mainConnection

        Try
            ' Set parameter
            With sqlComm.Parameters
                .Add(New SqlParameter("@kdGudang", SqlDbType.Char, 10, ParameterDirection.Input, False, _
                    0, 0, "", DataRowVersion.Proposed, _kdGudang))
            End With

            ' Open Connection()
            _mainConnection.Open()

            ' Fill uses the connection that is already open and leaves it open; the Finally block
            ' closes it.
            myDA.Fill(result)
            Return result

        Catch ex As Exception
            ExceptionManager.Publish(ex)

        Finally
            _mainConnection.Close()
            sqlComm.Dispose()
            myDA.Dispose()

        End Try
    End Function

    ''' <summary>
    ''' Warehouse filter for both read methods; the write methods take warehouse codes from their
    ''' DataTable rows instead.
    ''' </summary>
    Public Property Kdgudang() As SqlString
        Set(ByVal Value As SqlString)
            _kdGudang = Value
        End Set
        Get
            Return _kdGudang
        End Get
    End Property

    ''' <summary>
    ''' Follows the same pattern as SelectOne but calls spfm_Pesanan_Reorder, filtered by Kdgudang.
    ''' It also returns Nothing after publishing any error.
    ''' </summary>
    Public Function SelectByKdGudang() As DataTable
        Dim sqlComm As New SqlCommand
        Dim sbSQL As String

        sbSQL = "spfm_Pesanan_Reorder"

        With sqlComm
            .CommandText = sbSQL
            .CommandType = CommandType.StoredProcedure
        End With

        Dim result As DataTable = New DataTable("fm_reorderPO")
        Dim myDA As SqlDataAdapter = New SqlDataAdapter(sqlComm)

        sqlComm.Connection = _mainConnection

        Try
            ' Set parameter
            With sqlComm.Parameters
                .Add(New SqlParameter("@kdGudang", SqlDbType.Char, 10, ParameterDirection.Input, False, _
                    0, 0, "", DataRowVersion.Proposed, _kdGudang))
            End With

            ' Open Connection()
            _mainConnection.Open()

            myDA.Fill(result)
            Return result

        Catch ex As Exception
            ExceptionManager.Publish(ex)

        Finally
            _mainConnection.Close()
            sqlComm.Dispose()
            myDA.Dispose()

        End Try
    End Function

    ''' <summary>
    ''' Number generated by the most recent Insert or InsertPermintaan call, assigned before that
    ''' call's inserts run.
    ''' </summary>
    Private _NewPONumber As String
    ''' <summary>
    ''' Last exception caught by a write method. A later successful call does not clear it, so test
    ''' the Boolean result before reading it.
    ''' </summary>
    Private _Ex As Exception

    Public ReadOnly Property NewPONumber() As String
        Get
            Return _NewPONumber
        End Get
    End Property

    Public ReadOnly Property Exception() As Exception
        Get
            Return _Ex
        End Get
    End Property

    ''' <summary>
    ''' Runs spfm_tblTempROP_Delete with no parameters, then spfm_tblTempROP_Insert once per row of
    ''' detilRow, all in one transaction. On any failure the rollback undoes the delete as well as
    ''' the inserts already made. Nothing or an empty table returns False before the delete is
    ''' reached.
    ''' </summary>
    Public Function Update_tblTempROP(ByVal detilRow As DataTable) As Boolean

        If detilRow Is Nothing Then Return False
        If detilRow.Rows.Count = 0 Then Return False

        Dim result As Boolean = False
        Dim _con As SqlConnection = New SqlConnection(ConnectionString)

        Dim sqlTrans As SqlTransaction

        Dim MyAdapter As SqlDataAdapter


        Dim sb1, sb2 As StringBuilder

        ' TampStok DTL
        Dim _kdgudang As SqlString
        Dim _kdlokasi As SqlString
        Dim _kdbarang As SqlString
        Dim _stockMin As SqlDouble
        Dim _stockMax As SqlDouble
        Dim _Ltime As SqlDouble
        Dim _buffer As SqlDouble
        Dim _stime As SqlDouble
        Dim _avg As SqlDouble
        Dim _saldo As SqlDouble
        Dim _saldoall As SqlDouble
        Dim _onorder As SqlDouble
        Dim _onreq As SqlDouble
        Dim _rop As SqlDouble
        Dim _satuan As SqlString
        Dim _pesan As SqlDouble
        Dim _unit As SqlString
        Dim _faktor As SqlDouble
        Dim _pbf As SqlString
        Dim _srop As SqlBoolean

        sb1 = New StringBuilder
        With sb1
            .Append("spfm_tblTempROP_Delete")
        End With


        sb2 = New StringBuilder
        With sb2
            .Append("spfm_tblTempROP_Insert")
        End With

        ' A connection failure here also reaches the caller as an exception.
        _con.Open()
        Try
            sqlTrans = _con.BeginTransaction
            Dim myCommand As New SqlCommand()

            With myCommand
                .CommandText = sb1.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = _con
                .Transaction = sqlTrans
            End With

            ' Runs before the inserts. The guards above mean it never runs on its own without at
            ' least one row to insert after it.
            myCommand.ExecuteNonQuery()

            With detilRow
                Dim jumlahRecord As Integer = 0
                Do While (.Rows.Count > jumlahRecord)
                    Dim sqlComm As New SqlCommand

                    With sqlComm
                        .CommandText = sb2.ToString
                        .CommandType = CommandType.StoredProcedure
                        .Connection = _con
                        .Transaction = sqlTrans
                    End With

                    ' Every column read below must be present and non-null in each row. Note that
                    ' the item code column here is kdbarang, not the kodeBrg used by Insert and
                    ' InsertPermintaan.
                    _kdgudang = New SqlString(CStr(.Rows(jumlahRecord)("kdgudang")))
                    _kdlokasi = New SqlString(CStr(.Rows(jumlahRecord)("kdlokasi")))
                    _kdbarang = New SqlString(CStr(.Rows(jumlahRecord)("kdbarang")))

                    _stockMin = New SqlDouble(CDbl(.Rows(jumlahRecord)("stockmin")))
                    _stockMax = New SqlDouble(CDbl(.Rows(jumlahRecord)("stockmax")))
                    _Ltime = New SqlDouble(CDbl(.Rows(jumlahRecord)("ltime")))
                    _buffer = New SqlDouble(CDbl(.Rows(jumlahRecord)("buffer")))
                    _stime = New SqlDouble(CDbl(.Rows(jumlahRecord)("stime")))
                    _avg = New SqlDouble(CDbl(.Rows(jumlahRecord)("avg")))
                    _saldo = New SqlDouble(CDbl(.Rows(jumlahRecord)("saldo")))
                    _saldoall = New SqlDouble(CDbl(.Rows(jumlahRecord)("saldoall")))
                    _onorder = New SqlDouble(CDbl(.Rows(jumlahRecord)("onorder")))
                    _onreq = New SqlDouble(CDbl(.Rows(jumlahRecord)("onrequest")))
                    _rop = New SqlDouble(CDbl(.Rows(jumlahRecord)("rop")))
                    _satuan = New SqlString(CStr(.Rows(jumlahRecord)("satuan")))
                    _pesan = New SqlDouble(CDbl(.Rows(jumlahRecord)("pesan")))
                    _unit = New SqlString(CStr(.Rows(jumlahRecord)("unit")))
                    _faktor = New SqlDouble(CDbl(.Rows(jumlahRecord)("faktor")))
                    _pbf = New SqlString(CStr(.Rows(jumlahRecord)("pbf")))
                    ' CBool accepts a Boolean or a number, where non-zero gives True; DBNull
                    ' throws and rolls back everything.
                    _srop = New SqlBoolean(CBool(.Rows(jumlahRecord)("srop")))

                    ' set Parameter

                    With sqlComm.Parameters
                        ' Text keys in this method are VarChar of size 10, unlike the Char
                        ' parameters used by the order methods.
                        .Add(New SqlParameter("@kdgudang", SqlDbType.VarChar, 10, ParameterDirection.Input, False, _
                        0, 0, "", DataRowVersion.Proposed, _kdgudang))
                        .Add(New SqlParameter("@kdlokasi", SqlDbType.VarChar, 10, ParameterDirection.Input, False, _
                        0, 0, "", DataRowVersion.Proposed, _kdlokasi))
                        .Add(New SqlParameter("@kdbarang", SqlDbType.VarChar, 10, ParameterDirection.Input, False, _
                        0, 0, "", DataRowVersion.Proposed, _kdbarang))
                        .Add(New SqlParameter("@stockmin", SqlDbType.Float, 8, ParameterDirection.Input, False, _
                        38, 0, "", DataRowVersion.Proposed, _stockMin))
                        .Add(New SqlParameter("@stockmax", SqlDbType.Float, 8, ParameterDirection.Input, False, _
                        38, 0, "", DataRowVersion.Proposed, _stockMax))
                        .Add(New SqlParameter("@ltime", SqlDbType.Float, 8, ParameterDirection.Input, False, _
                        38, 0, "", DataRowVersion.Proposed, _Ltime))
                        .Add(New SqlParameter("@buffer", SqlDbType.Float, 8, ParameterDirection.Input, False, _
                        38, 0, "", DataRowVersion.Proposed, _buffer))
                        .Add(New SqlParameter("@stime", SqlDbType.Float, 8, ParameterDirection.Input, False, _
                        38, 0, "", DataRowVersion.Proposed, _stime))
                        .Add(New SqlParameter("@avg", SqlDbType.Float, 8, ParameterDirection.Input, False, _
                        38, 0, "", DataRowVersion.Proposed, _avg))
                        .Add(New SqlParameter("@saldo", SqlDbType.Float, 8, ParameterDirection.Input, False, _
                        38, 0, "", DataRowVersion.Proposed, _saldo))
                        .Add(New SqlParameter("@saldoall", SqlDbType.Float, 8, ParameterDirection.Input, False, _
                        38, 0, "", DataRowVersion.Proposed, _saldoall))
                        .Add(New SqlParameter("@onorder", SqlDbType.Float, 8, ParameterDirection.Input, False, _
                        38, 0, "", DataRowVersion.Proposed, _onorder))
                        .Add(New SqlParameter("@onrequest", SqlDbType.Float, 8, ParameterDirection.Input, False, _
                        38, 0, "", DataRowVersion.Proposed, _onreq))
                        .Add(New SqlParameter("@rop", SqlDbType.Float, 8, ParameterDirection.Input, False, _
                        38, 0, "", DataRowVersion.Proposed, _rop))
                        .Add(New SqlParameter("@satuan", SqlDbType.VarChar, 10, ParameterDirection.Input, False, _
                        0, 0, "", DataRowVersion.Proposed, _satuan))
                        .Add(New SqlParameter("@pesan", SqlDbType.Float, 8, ParameterDirection.Input, False, _
                        38, 0, "", DataRowVersion.Proposed, _pesan))
                        .Add(New SqlParameter("@unit", SqlDbType.VarChar, 10, ParameterDirection.Input, False, _
                        0, 0, "", DataRowVersion.Proposed, _unit))
                        .Add(New SqlParameter("@faktor", SqlDbType.Float, 8, ParameterDirection.Input, False, _
                        38, 0, "", DataRowVersion.Proposed, _faktor))
                        .Add(New SqlParameter("@pbf", SqlDbType.VarChar, 10, ParameterDirection.Input, False, _
                        0, 0, "", DataRowVersion.Proposed, _pbf))
                        .Add(New SqlParameter("@srop", SqlDbType.Bit, 1, ParameterDirection.Input, False, _
                        1, 0, "", DataRowVersion.Proposed, _srop))

                    End With

                    sqlComm.ExecuteNonQuery()


                    jumlahRecord += 1
                Loop
            End With

            ' Commits the delete and all inserts together, only after every row has been written.
            sqlTrans.Commit()
            result = True

        Catch ex As Exception
            ' Undoes the delete and any inserted rows, and keeps the error for the Exception
            ' property.
            sqlTrans.Rollback()
            _Ex = ex

        Finally
            ' As in the other write methods, the caller's table is disposed on both success and
            ' failure.
            If detilRow Is Nothing = False Then
                detilRow.Dispose()
            End If
            detilRow = Nothing

            If _con Is Nothing = False Then
                If _con.State = ConnectionState.Open Then
                    _con.Close()
                End If
                _con.Dispose()
            End If
            _con = Nothing
        End Try

        Return result


    End Function


End Class
End Namespace
