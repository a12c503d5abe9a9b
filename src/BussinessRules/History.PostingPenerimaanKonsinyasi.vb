' Posts one consignment receipt, keyed by the class field _noTransaksi, as a single SQL Server
' transaction on a connection the method opens and disposes itself. Each temp receipt row is first
' inserted into history through a procedure whose output counter then selects the history rows to
' process. For each history row, current inventory figures are read, per-small-unit prices and a
' quantity-weighted average cost are computed, and the item master and the history row are
' updated. Non-stock lines then get price updates without averaging, the receipt is marked posted,
' supplier discounts are updated or inserted, and the status procedure runs last. Any exception
' rolls back every step and is published and rethrown.
Imports System.Data.SqlClient
Imports System.Text
Imports DRAVANIX.Common
Imports DRAVANIX.Medinfras.Common
Imports DRAVANIX.Common.Methods

#Region "DRAVANIX.BussinessRules"

Namespace BussinessRules
    Partial Public Class History
        Inherits BRInteractionBase

        ''' <summary>
        ''' Takes no arguments and reads _noTransaksi and _updater from the instance, so both must
        ''' be set before the call. The locals below are declared once and are not reset per loop
        ''' iteration, so a variable that a later row does not reassign keeps the previous row's
        ''' value.
        ''' </summary>
        Private Sub postingPenerimaanKonsinyasi()
            ' Carries the @icounter output of each history insert into the lookup of the history
            ' rows tied to that counter.
            Dim objCounter As Decimal
            Dim _hargaTerimaAkhirKonversi As SqlTypes.SqlMoney
            Dim _hargaDasarKonversi As SqlTypes.SqlMoney
            Dim _hppTerimaAkhir As Decimal
            Dim _hppnAvgOld As Decimal
            ' Holds the item's "saldo" from spfm_SaldoInventory; the averaging below treats this
            ' balance as already including the quantity being received.
            Dim _qtyOnESA As Double
            Dim _satuan As SqlTypes.SqlString
            Dim _hargaDasar As SqlTypes.SqlMoney
            Dim _hargaTerimaAkhir As SqlTypes.SqlMoney
            Dim _satuanNonStok As SqlTypes.SqlString

            Dim _fHPP As SqlTypes.SqlMoney
            Dim _hargaSatKclKonversi As SqlTypes.SqlMoney
            Dim _fHPPDppn As SqlTypes.SqlMoney
            Dim _hargaDasarBesar As SqlTypes.SqlMoney
            Dim _hargaAvgNew As SqlTypes.SqlMoney
            Dim _hppnAvgNew As SqlTypes.SqlMoney

            ' _tglTerima, _kdSupplier and _jenisCOA are set once per temp row and reused for every
            ' history row found under that row's counter.
            Dim _tglTerima As Date
            Dim _kdSupplier As String
            Dim _jenisCOA As Double
            Dim _qtyTerima As Double
            Dim _skdBarang As SqlTypes.SqlString
            Dim _counter As SqlTypes.SqlInt32
            Dim _faktor As Double
            Dim _faktorBesar As SqlTypes.SqlDouble

            ' These NonStok variables are used only in the second phase, which handles the lines
            ' returned by spfm_History_SelectPenerimaanNonStock.
            Dim _kdBarang As String
            Dim _kdSupplierNonStok As String
            Dim _tglTerimaNonStok As Date
            Dim _faktorNonStok As Double
            Dim _faktorBesarNonStok As SqlTypes.SqlDouble
            Dim _hargaDasarNonStok As SqlTypes.SqlMoney
            Dim _hargaDasarBesarNonStok As SqlTypes.SqlMoney

            Dim sourceConnection As New SqlConnection(HisConfiguration.ConnectionString)

            Dim sqlString_DiskonInsert As StringBuilder = New StringBuilder
            Dim selectCommandString_Stokin As StringBuilder = New StringBuilder
            Dim sqlString_Diskon As StringBuilder = New StringBuilder
            Dim sqlString_Stock As StringBuilder = New StringBuilder
            Dim sqlString_Stock2 As StringBuilder = New StringBuilder
            Dim sqlStringm As StringBuilder = New StringBuilder
            Dim sqlString_Status As StringBuilder = New StringBuilder
            Dim sqlString_DiskonUpdate As StringBuilder = New StringBuilder
            Dim sqlString_History As StringBuilder = New StringBuilder
            Dim sqlStringh As StringBuilder = New StringBuilder
            Dim sqlString_Posting As StringBuilder = New StringBuilder

            Dim sqlCMm As New SqlCommand
            Dim sqlcm_Stock2 As New SqlCommand
            Dim cmdm As New SqlCommand
            Dim cmd As New SqlCommand

            Dim dt_Stokin As DataRow()
            Dim row_Stokin As DataRow
            Dim dt_Stock2 As DataRow()
            Dim row_Stock2 As DataRow

            ' Procedure names are kept in StringBuilders and handed to commands through ToString;
            ' sqlString_Posting feeds two commands near the end, and sqlStringh is shared by the
            ' stock and non-stock inventory updates.
            selectCommandString_Stokin.Append("spfm_History_TRKonsinyasi_InsertHistory")
            sqlString_Status.Append("spfm_Update_Status_Konsinyasi")
            sqlStringm.Append("spfm_History_SelectTRKonsinyasiTmp")
            sqlString_Stock.Append("spfm_History_SelectTRKonsinyasiByCounter")
            sqlString_Stock2.Append("spfm_History_SelectPenerimaanNonStock")
            sqlStringh.Append("spfm_History_UpdateInventory")
            sqlString_History.Append("spfm_History_UpdateHistory")
            sqlString_Posting.Append("spfm_History_UpdateTRKonsinyasiPosting")
            sqlString_DiskonInsert.Append("spfm_DiskonSupplier_Insert")
            sqlString_DiskonUpdate.Append("spfm_DiskonSupplier_Update")
            sqlString_Diskon.Append("spfm_History_SelectForDiskonSupplierKonsinyasi")

            ' Four commands bound to _noTransaksi are built up front: sqlcm_Stock2 reads non-stock
            ' lines, cmd runs the status procedure as the final step, sqlCMm reads the temp
            ' receipt rows and cmdm reads discount rows. Their Transaction is assigned only after
            ' BeginTransaction below.
            sqlcm_Stock2.CommandText = sqlString_Stock2.ToString
            sqlcm_Stock2.CommandType = CommandType.StoredProcedure
            sqlcm_Stock2.Connection = sourceConnection
            sqlcm_Stock2.Parameters.Add(New SqlParameter("@snoTransaksi", SqlDbType.NVarChar, 15))
            sqlcm_Stock2.Parameters("@snoTransaksi").Direction = ParameterDirection.Input
            sqlcm_Stock2.Parameters("@snoTransaksi").SourceVersion = DataRowVersion.Proposed
            sqlcm_Stock2.Parameters("@snoTransaksi").Value = _noTransaksi

            cmd.CommandText = sqlString_Status.ToString
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = sourceConnection
            cmd.Parameters.Add(New SqlParameter("@snoTransaksi", SqlDbType.NVarChar, 15))
            cmd.Parameters("@snoTransaksi").Direction = ParameterDirection.Input
            cmd.Parameters("@snoTransaksi").SourceVersion = DataRowVersion.Proposed
            cmd.Parameters("@snoTransaksi").Value = _noTransaksi

            sqlCMm.CommandText = sqlStringm.ToString
            sqlCMm.CommandType = CommandType.StoredProcedure
            sqlCMm.Connection = sourceConnection
            sqlCMm.Parameters.Add(New SqlParameter("@snoTransaksi", SqlDbType.NVarChar, 15))
            sqlCMm.Parameters("@snoTransaksi").Direction = ParameterDirection.Input
            sqlCMm.Parameters("@snoTransaksi").SourceVersion = DataRowVersion.Proposed
            sqlCMm.Parameters("@snoTransaksi").Value = _noTransaksi

            cmdm.CommandText = sqlString_Diskon.ToString
            cmdm.CommandType = CommandType.StoredProcedure
            cmdm.Connection = sourceConnection
            cmdm.Parameters.Add(New SqlParameter("@snoTransaksi", SqlDbType.NVarChar, 15))
            cmdm.Parameters("@snoTransaksi").Direction = ParameterDirection.Input
            cmdm.Parameters("@snoTransaksi").SourceVersion = DataRowVersion.Proposed
            cmdm.Parameters("@snoTransaksi").Value = _noTransaksi

            ' Each adapter wraps one of those commands, so its Fill runs on the already-open
            ' connection and inside the transaction the command carries.
            Dim ds_Stokin As New DataTable("terimaTmp")
            Dim da_Stokin As New SqlDataAdapter(sqlCMm)
            Dim dsh As New DataTable("terimaNonStock")
            Dim dah As New SqlDataAdapter(sqlcm_Stock2)
            Dim ds_Diskon As New DataTable("DiskonSupplier")
            Dim da_Diskon As New SqlDataAdapter(cmdm)

            ' The connection must be open before BeginTransaction. Every command created later in
            ' this method is given this transaction, because SqlClient refuses to execute a
            ' command that lacks it on a connection with a pending local transaction.
            sourceConnection.Open()
            ' Start a local transaction.
            Dim transaction As SqlTransaction
            transaction = sourceConnection.BeginTransaction

            ' Enlist the command in the current transaction.
            sqlCMm.Transaction = transaction
            sqlcm_Stock2.Transaction = transaction
            cmdm.Transaction = transaction
            cmd.Transaction = transaction

            Try
                ' First phase: one row per temp receipt line. An empty result skips straight to
                ' the non-stock phase.
                da_Stokin.Fill(ds_Stokin)
                dt_Stokin = ds_Stokin.Select()
                If dt_Stokin.Length > 0 Then
                    ' The loop runs 1-based and indexes with i - 1, so every row returned by
                    ' Select() with no filter is visited in table order.
                    For i As Integer = 1 To dt_Stokin.Length
                        '------update History / Inventory :
                        row_Stokin = dt_Stokin(i - 1)
                        ' CDate, CStr and CDbl throw on a DBNull column, so a missing date,
                        ' supplier or jenis aborts the loop and rolls back the whole posting. The
                        ' supplier and date later go to the inventory update, and jenis picks
                        ' which inventory procedure runs.
                        _tglTerima = CDate(row_Stokin.Item("tglTransaksi"))
                        _kdSupplier = CStr(row_Stokin.Item("kdsupplier"))
                        _jenisCOA = CDbl(row_Stokin.Item("jenis"))

                        Dim cmdHead As New SqlCommand
                        cmdHead.CommandText = selectCommandString_Stokin.ToString
                        cmdHead.CommandType = CommandType.StoredProcedure
                        cmdHead.Transaction = transaction
                        cmdHead.Connection = sourceConnection
                        ' String parameters carry fixed sizes (Char 5 or 10, NVarChar 15 or 255).
                        ' Updater goes through CStr, so a null value throws; a null Keterangan
                        ' goes through ProcessNull and is sent as an empty string.
                        cmdHead.Parameters.Add(New SqlParameter("@kdTransaksi_i", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlTypes.SqlString(CStr(row_Stokin.Item("kdTransaksi")))))
                        cmdHead.Parameters.Add(New SqlParameter("@noTransaksi_i", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlTypes.SqlString(ProcessNull.GetString(row_Stokin.Item("noTransaksi")))))
                        cmdHead.Parameters.Add(New SqlParameter("@tglTransaksi_i", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, New SqlTypes.SqlDateTime(CDate(row_Stokin.Item("tglTransaksi")))))
                        cmdHead.Parameters.Add(New SqlParameter("@kdGudang_i", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlTypes.SqlString(CStr(row_Stokin.Item("kdgudang")))))
                        cmdHead.Parameters.Add(New SqlParameter("@kdLokasi_i", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlTypes.SqlString(CStr(row_Stokin.Item("kdlokasi")))))
                        cmdHead.Parameters.Add(New SqlParameter("@satuan_i", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlTypes.SqlString(CStr(row_Stokin.Item("satuan")))))
                        cmdHead.Parameters.Add(New SqlParameter("@satuanAlt_i", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlTypes.SqlString(CStr(row_Stokin.Item("satuankc")))))
                        cmdHead.Parameters.Add(New SqlParameter("@kdBarang_i", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlTypes.SqlString(CStr(row_Stokin.Item("kdBarang")))))
                        ' Quantities and faktor are sent exactly as stored; the division and
                        ' multiplication by faktor happen only later, on the rows read back by
                        ' counter.
                        cmdHead.Parameters.Add(New SqlParameter("@qtyMasuk_i", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, New SqlTypes.SqlDouble(CDbl(row_Stokin.Item("qtyMasuk")))))
                        cmdHead.Parameters.Add(New SqlParameter("@qtyKeluar_i", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, New SqlTypes.SqlDouble(CDbl(row_Stokin.Item("qtyKeluar")))))
                        cmdHead.Parameters.Add(New SqlParameter("@faktor_i", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, New SqlTypes.SqlDouble(CDbl(row_Stokin.Item("faktor")))))
                        cmdHead.Parameters.Add(New SqlParameter("@hpr_i", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlTypes.SqlMoney(ProcessNull.GetDecimal(row_Stokin.Item("hpr")))))
                        cmdHead.Parameters.Add(New SqlParameter("@hprppn_i", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlTypes.SqlMoney(ProcessNull.GetDecimal(row_Stokin.Item("hprppn")))))
                        cmdHead.Parameters.Add(New SqlParameter("@harga_i", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlTypes.SqlMoney(ProcessNull.GetDecimal(row_Stokin.Item("harga")))))
                        cmdHead.Parameters.Add(New SqlParameter("@hargaSatKcl_i", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlTypes.SqlMoney(ProcessNull.GetDecimal(row_Stokin.Item("hargaSatKcl")))))
                        cmdHead.Parameters.Add(New SqlParameter("@Keterangan_i", SqlDbType.NVarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, New SqlTypes.SqlString(ProcessNull.GetString(row_Stokin.Item("Keterangan")))))
                        cmdHead.Parameters.Add(New SqlParameter("@updater_i", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlTypes.SqlString(CStr(row_Stokin.Item("updater")))))
                        ' @icounter is an output BigInt; objCounter here only supplies its initial
                        ' value, and the procedure's value is read back after ExecuteNonQuery.
                        cmdHead.Parameters.Add(New SqlParameter("@icounter", SqlDbType.BigInt, 8, ParameterDirection.Output, True, 19, 0, "", DataRowVersion.Proposed, objCounter))

                        cmdHead.ExecuteNonQuery()
                        ' CDec throws if the output comes back null, which rolls back the posting.
                        ' The counter becomes the only input of
                        ' spfm_History_SelectTRKonsinyasiByCounter below.
                        objCounter = CDec(cmdHead.Parameters("@icounter").Value)
                        cmdHead = Nothing

                        Dim sqlcm As New SqlCommand
                        Dim ds As New DataTable("history")

                        sqlcm.CommandText = sqlString_Stock.ToString
                        sqlcm.CommandType = CommandType.StoredProcedure
                        sqlcm.Transaction = transaction
                        sqlcm.Connection = sourceConnection
                        sqlcm.Parameters.Add(New SqlParameter("@icounter", SqlDbType.BigInt, 8, ParameterDirection.Input, True, 19, 0, "", DataRowVersion.Proposed, objCounter))
                        Dim da As New SqlDataAdapter(sqlcm)
                        ' Each returned row is handled on its own. An empty result leaves this
                        ' receipt line with no inventory or history update.
                        da.Fill(ds)

                        Dim dt As DataRow()
                        Dim row As DataRow

                        dt = ds.Select
                        If dt.Length > 0 Then
                            For x As Integer = 1 To dt.Length
                                row = dt(x - 1)

                                ' Current inventory figures for the item are read from the first
                                ' returned row only. If no row comes back, the price, balance and
                                ' satuan variables keep whatever the previous iteration set.
                                Dim cmd_s As New SqlCommand
                                With cmd_s
                                    .CommandText = "spfm_SaldoInventory"
                                    .CommandType = CommandType.StoredProcedure
                                    .Connection = sourceConnection
                                    .Transaction = transaction
                                    .Parameters.Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlTypes.SqlString(ProcessNull.GetString(row.Item("kdBarang")))))
                                End With
                                Dim da_S As New SqlDataAdapter(cmd_s)
                                Dim ds_s As New DataTable
                                da_S.Fill(ds_s)

                                Dim objFaktor As New faktor
                                If ds_s.Rows.Count > 0 Then
                                    _hargaTerimaAkhirKonversi = CType(ProcessNull.GetDecimal(ds_s.Rows(0).Item("hargaakh")), SqlTypes.SqlMoney)
                                    _qtyOnESA = ProcessNull.GetDouble(ds_s.Rows(0).Item("saldo"))
                                    _hppTerimaAkhir = CDec(ProcessNull.GetDouble(ds_s.Rows(0).Item("hargastock")))
                                    _hppnAvgOld = CDec(ProcessNull.GetDouble(ds_s.Rows(0).Item("hprppn")))
                                    _hargaDasarKonversi = CType(ProcessNull.GetDecimal(ds_s.Rows(0).Item("hargadsr")), SqlTypes.SqlMoney)
                                    _satuan = CType(ProcessNull.GetString(ds_s.Rows(0).Item("satuanbs")), SqlTypes.SqlString)
                                End If

                                ' Row prices are divided by Faktor and qtyMasuk is multiplied by
                                ' it, with a Faktor of 0 treated as 1. Example: harga 60,000,
                                ' hprppn 66,000, hargaSatKcl 60,000, qtyMasuk 2 and Faktor 12 give
                                ' _fHPP 5,000, _fHPPDppn 5,500, _hargaSatKclKonversi 5,000 and
                                ' _qtyTerima 24.
                                _faktor = CDbl(ProcessNull.GetDecimal(row.Item("Faktor")))
                                _fHPP = CType(CDbl(ProcessNull.GetDecimal(row.Item("harga"))) / CDbl(IIf(_faktor = 0, 1, _faktor)), SqlTypes.SqlMoney)
                                _fHPPDppn = CType(CDbl(ProcessNull.GetDecimal(row.Item("hprppn"))) / CDbl(IIf(_faktor = 0, 1, _faktor)), SqlTypes.SqlMoney)
                                _hargaSatKclKonversi = CType(CDbl(ProcessNull.GetDecimal(row.Item("hargaSatKcl"))) / CDbl(IIf(_faktor = 0, 1, _faktor)), SqlTypes.SqlMoney)
                                _qtyTerima = CDbl(ProcessNull.GetDecimal(row.Item("qtyMasuk"))) * CDbl(IIf(_faktor = 0, 1, _faktor))
                                _skdBarang = New SqlTypes.SqlString(ProcessNull.GetString(row.Item("kdBarang")))
                                ' The counter column is read as a string and converted with CInt,
                                ' so an empty or non-numeric value throws and rolls everything
                                ' back.
                                _counter = New SqlTypes.SqlInt32(CInt(ProcessNull.GetString(row.Item("counter"))))

                                ' Looks up the conversion factor for the item and the satuanbs
                                ' read above. When SelectOne finds no row, the factor falls back
                                ' to 1.
                                With objFaktor
                                    .KdBarang = _skdBarang
                                    .Satuanalt = _satuan
                                    If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                                        _faktorBesar = .Faktor
                                    Else
                                        _faktorBesar = New SqlTypes.SqlDouble(1)
                                    End If
                                End With

                                ' The stored base price is raised to the converted receipt price
                                ' whenever it is lower, and never lowered. The large-unit base
                                ' price is then that value times _faktorBesar, with 0 treated as
                                ' 1. Example: hargadsr 4,500 against 60,000 / 12 = 5,000 raises
                                ' the base price to 5,000, and with _faktorBesar 12 gives
                                ' _hargaDasarBesar 60,000.
                                If _hargaDasarKonversi.Value < _hargaSatKclKonversi.Value Then
                                    _hargaDasarKonversi = _hargaSatKclKonversi
                                End If
                                _hargaDasarBesar = CType(CDbl(_hargaDasarKonversi.Value) * CDbl(IIf(_faktorBesar.Value = 0, 1, _faktorBesar.Value)), SqlTypes.SqlMoney)

                                '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                                Dim _totalHPPLalu, _totalHPPStokMasuk As Double
                                Dim _totalHPPnLalu, _totalHPPnStokMasuk As Double
                                ' Moving average: old stock is saldo minus _qtyTerima at the old
                                ' hargastock, plus the receipt at _fHPP, all divided by saldo (0
                                ' treated as 1). Example: saldo 34, _qtyTerima 24, hargastock
                                ' 4,000 and _fHPP 5,000 give (10 × 4,000 + 24 × 5,000) / 34 =
                                ' 160,000 / 34 ≈ 4,705.8824 as SqlMoney. If saldo is below
                                ' _qtyTerima, the old-stock term goes negative.
                                _totalHPPLalu = (_qtyOnESA - _qtyTerima) * CDbl(_hppTerimaAkhir)
                                _totalHPPStokMasuk = _qtyTerima * CDbl(_fHPP.Value)
                                _hargaAvgNew = CType((_totalHPPLalu + _totalHPPStokMasuk) / CDbl(CDec(IIf(_qtyOnESA = 0, 1, _qtyOnESA))), SqlTypes.SqlMoney)
                                ' The same weighting is applied to hprppn using _fHPPDppn,
                                ' producing _hppnAvgNew.
                                _totalHPPnLalu = (_qtyOnESA - _qtyTerima) * CDbl(_hppnAvgOld)
                                _totalHPPnStokMasuk = _qtyTerima * CDbl(_fHPPDppn.Value)
                                _hppnAvgNew = CType((_totalHPPnLalu + _totalHPPnStokMasuk) / CDbl(CDec(IIf(_qtyOnESA = 0, 1, _qtyOnESA))), SqlTypes.SqlMoney)
                                '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

                                ' update harga beli di master barang
                                If _jenisCOA = CDbl(GetSettingParameter("supnonhrg", HisConfiguration.AppId)) Or GetSettingParameter("priceinc", HisConfiguration.AppId) = "0" Then
                                    ' This branch runs when jenis equals the numeric value of the
                                    ' supnonhrg setting, or when priceinc is "0". VB's Or
                                    ' evaluates both operands, so both settings are always read,
                                    ' and CDbl throws if supnonhrg is not numeric. Neither
                                    ' procedure here receives @curhargadsr or @curhargadsrb, so
                                    ' the base prices computed above are not sent. Setting
                                    ' updatepbf to "1" selects the WithPBF variant, which also
                                    ' takes the supplier code.
                                    If GetSettingParameter("updatepbf", HisConfiguration.AppId) = "1" Then
                                        Dim cmdhr As New SqlCommand
                                        cmdhr.CommandText = "spfm_History_UpdateInventoryNotHargaDsrWithPBF"
                                        cmdhr.CommandType = CommandType.StoredProcedure
                                        cmdhr.Connection = sourceConnection
                                        cmdhr.Parameters.Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _skdBarang))
                                        cmdhr.Parameters.Add(New SqlParameter("@curhargalama", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargaTerimaAkhirKonversi))
                                        ' @curhargalama receives the stored hargaakh read before
                                        ' this receipt, while @curhargaakh receives the receipt's
                                        ' converted hargaSatKcl.
                                        cmdhr.Parameters.Add(New SqlParameter("@curhargaakh", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargaSatKclKonversi))
                                        cmdhr.Parameters.Add(New SqlParameter("@curhargastock", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargaAvgNew))
                                        cmdhr.Parameters.Add(New SqlParameter("@curhprppn", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hppnAvgNew))
                                        cmdhr.Parameters.Add(New SqlParameter("@kdsupplier2", SqlDbType.Char, 10,
                                                               ParameterDirection.Input, False, 0, 0, String.Empty,
                                                               DataRowVersion.Proposed, _kdSupplier))

                                        cmdhr.Parameters.Add(New SqlParameter("@tgterima", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, CType(_tglTerima, SqlTypes.SqlDateTime)))
                                        cmdhr.Transaction = transaction
                                        cmdhr.ExecuteNonQuery()
                                        cmdhr = Nothing
                                    Else
                                        Dim cmdhr As New SqlCommand
                                        cmdhr.CommandText = "spfm_History_UpdateInventoryNotHargaDsr"
                                        cmdhr.CommandType = CommandType.StoredProcedure
                                        cmdhr.Connection = sourceConnection
                                        cmdhr.Parameters.Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _skdBarang))
                                        cmdhr.Parameters.Add(New SqlParameter("@curhargalama", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargaTerimaAkhirKonversi))
                                        cmdhr.Parameters.Add(New SqlParameter("@curhargaakh", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargaSatKclKonversi))
                                        cmdhr.Parameters.Add(New SqlParameter("@curhargastock", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargaAvgNew))
                                        cmdhr.Parameters.Add(New SqlParameter("@curhprppn", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hppnAvgNew))
                                        cmdhr.Parameters.Add(New SqlParameter("@tgterima", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, CType(_tglTerima, SqlTypes.SqlDateTime)))
                                        cmdhr.Transaction = transaction
                                        cmdhr.ExecuteNonQuery()
                                        cmdhr = Nothing
                                    End If
                                Else
                                    ' Otherwise the full update also sends the floored base price
                                    ' and the large-unit base price. Again, updatepbf "1" selects
                                    ' the WithPBF procedure with @kdsupplier2; any other value
                                    ' selects the procedure in sqlStringh.
                                    If GetSettingParameter("updatepbf", HisConfiguration.AppId) = "1" Then
                                        Dim cmdhr As New SqlCommand
                                        cmdhr.CommandText = "spfm_History_UpdateInventoryWithPBF"
                                        cmdhr.CommandType = CommandType.StoredProcedure
                                        cmdhr.Connection = sourceConnection
                                        cmdhr.Parameters.Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _skdBarang))
                                        cmdhr.Parameters.Add(New SqlParameter("@curhargalama", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargaTerimaAkhirKonversi))
                                        cmdhr.Parameters.Add(New SqlParameter("@curhargaakh", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargaSatKclKonversi))
                                        cmdhr.Parameters.Add(New SqlParameter("@curhargadsr", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargaDasarKonversi))
                                        cmdhr.Parameters.Add(New SqlParameter("@curhargadsrb", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargaDasarBesar))
                                        cmdhr.Parameters.Add(New SqlParameter("@curhargastock", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargaAvgNew))
                                        cmdhr.Parameters.Add(New SqlParameter("@curhprppn", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hppnAvgNew))
                                        cmdhr.Parameters.Add(New SqlParameter("@kdsupplier2", SqlDbType.Char, 10,
                                                               ParameterDirection.Input, False, 0, 0, String.Empty,
                                                               DataRowVersion.Proposed, _kdSupplier))

                                        cmdhr.Parameters.Add(New SqlParameter("@tgterima", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, CType(_tglTerima, SqlTypes.SqlDateTime)))
                                        cmdhr.Transaction = transaction
                                        cmdhr.ExecuteNonQuery()
                                        cmdhr = Nothing
                                    Else
                                        Dim cmdhr As New SqlCommand
                                        ' Sends the same prices as the WithPBF call above, but
                                        ' without the supplier code.
                                        cmdhr.CommandText = sqlStringh.ToString
                                        cmdhr.CommandType = CommandType.StoredProcedure
                                        cmdhr.Connection = sourceConnection
                                        cmdhr.Parameters.Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _skdBarang))
                                        cmdhr.Parameters.Add(New SqlParameter("@curhargalama", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargaTerimaAkhirKonversi))
                                        cmdhr.Parameters.Add(New SqlParameter("@curhargaakh", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargaSatKclKonversi))
                                        cmdhr.Parameters.Add(New SqlParameter("@curhargadsr", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargaDasarKonversi))
                                        cmdhr.Parameters.Add(New SqlParameter("@curhargadsrb", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargaDasarBesar))
                                        cmdhr.Parameters.Add(New SqlParameter("@curhargastock", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargaAvgNew))
                                        cmdhr.Parameters.Add(New SqlParameter("@curhprppn", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hppnAvgNew))
                                        cmdhr.Parameters.Add(New SqlParameter("@tgterima", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, CType(_tglTerima, SqlTypes.SqlDateTime)))
                                        cmdhr.Transaction = transaction
                                        cmdhr.ExecuteNonQuery()
                                        cmdhr = Nothing
                                    End If

                                End If

                                ' The history row, identified by its own counter, gets the new
                                ' averages whichever inventory branch ran above.
                                Dim cmdha As New SqlCommand

                                cmdha.CommandText = sqlString_History.ToString
                                cmdha.CommandType = CommandType.StoredProcedure
                                cmdha.Connection = sourceConnection
                                cmdha.Parameters.Add(New SqlParameter("@counter", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, _counter))
                                cmdha.Parameters.Add(New SqlParameter("@curhpr", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargaAvgNew))
                                cmdha.Parameters.Add(New SqlParameter("@curhprppn", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hppnAvgNew))

                                ' The small-unit price written to history is _fHPP (harga /
                                ' Faktor). The master update uses _hargaSatKclKonversi instead.
                                Dim _hargasatkc As Decimal = _fHPP.Value
                                cmdha.Parameters.Add(New SqlParameter("@curhargasatkcl", SqlDbType.Money, 8,
                                                                      ParameterDirection.Input, False, 19, 4,
                                                                      String.Empty, DataRowVersion.Proposed, CType(_hargasatkc, SqlTypes.SqlMoney)))

                                cmdha.Transaction = transaction
                                cmdha.ExecuteNonQuery()
                                cmdha = Nothing
                            Next
                        End If
                    Next
                End If

                ' Second phase: the receipt's non-stock lines get no history insert and no
                ' averaging.
                dah.Fill(dsh)
                dt_Stock2 = dsh.Select
                If dt_Stock2.Length > 0 Then
                    For k As Integer = 1 To dt_Stock2.Length
                        row_Stock2 = dt_Stock2(k - 1)

                        _kdBarang = ProcessNull.GetString(row_Stock2.Item("kdbarang"))
                        _faktorNonStok = CDbl(ProcessNull.GetDecimal(row_Stock2.Item("Faktor")))
                        ' Example: hargadsr 24,000 with Faktor 12 gives _hargaDasarNonStok 2,000;
                        ' a Faktor of 0 is treated as 1.
                        _hargaDasarNonStok = CType(CDbl(ProcessNull.GetDecimal(row_Stock2.Item("hargadsr"))) / CDbl(IIf(_faktorNonStok = 0, 1, _faktorNonStok)), SqlTypes.SqlMoney)
                        _tglTerimaNonStok = ProcessNull.GetDateTime(row_Stock2.Item("tgltransaksi"))
                        _kdSupplierNonStok = ProcessNull.GetString(row_Stock2.Item("kdsupplier"))

                        Dim cmd_conv As New SqlCommand
                        With cmd_conv
                            .CommandText = "spfm_SaldoInventory"
                            .CommandType = CommandType.StoredProcedure
                            .Connection = sourceConnection
                            .Transaction = transaction
                            .Parameters.Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlTypes.SqlString(ProcessNull.GetString(_kdBarang))))
                        End With
                        Dim da_convHead As New SqlDataAdapter(cmd_conv)
                        Dim ds_convHead As New DataTable
                        ' Only hargaakh, hargadsr and satuanbs are read here. If no row returns,
                        ' the values from the previous line are kept.
                        da_convHead.Fill(ds_convHead)

                        Dim objFaktor As New faktor
                        If ds_convHead.Rows.Count > 0 Then
                            _hargaTerimaAkhir = CType(ProcessNull.GetDecimal(ds_convHead.Rows(0).Item("hargaakh")), SqlTypes.SqlMoney)
                            _hargaDasar = CType(ProcessNull.GetDecimal(ds_convHead.Rows(0).Item("hargadsr")), SqlTypes.SqlMoney)
                            _satuanNonStok = CType(ProcessNull.GetString(ds_convHead.Rows(0).Item("satuanbs")), SqlTypes.SqlString)
                        End If

                        With objFaktor
                            ' The item code is trimmed for this lookup, whereas the stock phase
                            ' passes the untrimmed SqlString.
                            .KdBarang = Trim(_kdBarang)
                            .Satuanalt = _satuanNonStok
                            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                                _faktorBesarNonStok = .Faktor
                            Else
                                _faktorBesarNonStok = New SqlTypes.SqlDouble(1)
                            End If
                        End With

                        ' The same floor rule applies, and the resulting _hargaDasar is also sent
                        ' as the stock price and hprppn. Example: stored hargadsr 1,800 against
                        ' converted 2,000 sends 2,000 to @curhargadsr, @curhargastock and
                        ' @curhprppn, and with factor 12 sends 24,000 to @curhargadsrb.
                        If _hargaDasar.Value < _hargaDasarNonStok.Value Then
                            _hargaDasar = _hargaDasarNonStok
                        End If
                        _hargaDasarBesarNonStok = CType(CDbl(_hargaDasar.Value) * CDbl(IIf(_faktorBesarNonStok.Value = 0, 1, _faktorBesarNonStok.Value)), SqlTypes.SqlMoney)

                        ' Unlike the stock phase, there is no supnonhrg or priceinc check here;
                        ' only updatepbf chooses the procedure, and both choices send base prices.
                        If GetSettingParameter("updatepbf", HisConfiguration.AppId) = "1" Then
                            Dim cmdhr As New SqlClient.SqlCommand
                            cmdhr.CommandText = "spfm_History_UpdateInventoryWithPBF"
                            cmdhr.CommandType = CommandType.StoredProcedure
                            cmdhr.Connection = sourceConnection
                            ' _kdBarang is passed untrimmed as a plain String, while the faktor
                            ' lookup above used the trimmed code.
                            cmdhr.Parameters.Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdBarang))
                            cmdhr.Parameters.Add(New SqlParameter("@curhargalama", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargaTerimaAkhir))
                            cmdhr.Parameters.Add(New SqlParameter("@curhargaakh", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargaDasarNonStok))
                            cmdhr.Parameters.Add(New SqlParameter("@curhargadsr", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargaDasar))
                            cmdhr.Parameters.Add(New SqlParameter("@curhargadsrb", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargaDasarBesarNonStok))
                            cmdhr.Parameters.Add(New SqlParameter("@curhargastock", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargaDasar))
                            cmdhr.Parameters.Add(New SqlParameter("@curhprppn", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargaDasar))
                            cmdhr.Parameters.Add(New SqlParameter("@kdsupplier2", SqlDbType.Char, 10,
                                                    ParameterDirection.Input, False, 0, 0, String.Empty,
                                                    DataRowVersion.Proposed, _kdSupplierNonStok))

                            cmdhr.Parameters.Add(New SqlParameter("@tgterima", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, CType(_tglTerimaNonStok, SqlTypes.SqlDateTime)))
                            cmdhr.Transaction = transaction
                            cmdhr.ExecuteNonQuery()
                            cmdhr = Nothing
                        Else
                            Dim cmdhr As New SqlClient.SqlCommand
                            cmdhr.CommandText = sqlStringh.ToString
                            cmdhr.CommandType = CommandType.StoredProcedure
                            cmdhr.Connection = sourceConnection
                            cmdhr.Parameters.Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdBarang))
                            cmdhr.Parameters.Add(New SqlParameter("@curhargalama", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargaTerimaAkhir))
                            cmdhr.Parameters.Add(New SqlParameter("@curhargaakh", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargaDasarNonStok))
                            cmdhr.Parameters.Add(New SqlParameter("@curhargadsr", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargaDasar))
                            cmdhr.Parameters.Add(New SqlParameter("@curhargadsrb", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargaDasarBesarNonStok))
                            cmdhr.Parameters.Add(New SqlParameter("@curhargastock", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargaDasar))
                            cmdhr.Parameters.Add(New SqlParameter("@curhprppn", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargaDasar))
                            cmdhr.Parameters.Add(New SqlParameter("@tgterima", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, CType(_tglTerimaNonStok, SqlTypes.SqlDateTime)))
                            cmdhr.Transaction = transaction
                            cmdhr.ExecuteNonQuery()
                            cmdhr = Nothing
                        End If

                    Next

                End If

                ' Runs spfm_History_UpdateTRKonsinyasiPosting for the receipt before discounts are
                ' handled. The same procedure runs again after them at cmdupdateOva.
                Dim cmdupdateStatus As New SqlCommand
                With cmdupdateStatus
                    .CommandText = sqlString_Posting.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = sourceConnection

                    .Parameters.Add(New SqlParameter("@noterima", SqlDbType.NVarChar, 15))
                    .Parameters("@noterima").Direction = ParameterDirection.Input
                    .Parameters("@noterima").SourceVersion = DataRowVersion.Proposed
                    .Parameters("@noterima").Value = _noTransaksi

                    .Transaction = transaction
                    .ExecuteNonQuery()
                    cmdupdateStatus = Nothing
                End With

                'UPDATE DISKON SUPPLIER
                da_Diskon.Fill(ds_Diskon)

                Dim row_Diskon As DataRow
                ' One row per discount entry from spfm_History_SelectForDiskonSupplierKonsinyasi;
                ' no rows means no discount write.
                Dim dt_Diskon As DataRow() = ds_Diskon.Select

                Dim _diskonItem As Double
                Dim _addNewDiskon As Boolean
                Dim _kdBrg As String
                Dim _kdSup As String
                If dt_Diskon.Length > 0 Then
                    For i As Integer = 1 To dt_Diskon.Length
                        row_Diskon = dt_Diskon(i - 1)
                        ' Per-row values are reset so nothing carries over from the previous
                        ' discount row.
                        _diskonItem = 0
                        _addNewDiskon = False
                        _kdSup = ProcessNull.GetString(row_Diskon.Item("kdsupplier"))
                        _kdBrg = ProcessNull.GetString(row_Diskon.Item("kdbarang"))
                        _diskonItem = ProcessNull.GetDouble(row_Diskon.Item("diskon"))

                        ' Each row is stamped with the local time at the moment it is processed,
                        ' which is sent as @dalupdate1.
                        Dim _tgData As DateTime = DateTime.Now
                        Dim _diskonSupplier As New diskonSupplier
                        With _diskonSupplier
                            .KdSupplier = Trim(_kdSup)
                            .KdBarang = Trim(_kdBrg)
                            ' Despite its name, _addNewDiskon is True when SelectOne finds an
                            ' existing record for the trimmed supplier and item codes, which
                            ' routes to the update procedure; False routes to the insert. The
                            ' untrimmed codes are what both procedures receive.
                            _addNewDiskon = .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0
                        End With

                        If _addNewDiskon = True Then
                            Dim cmdru As New SqlCommand
                            cmdru.CommandText = sqlString_DiskonUpdate.ToString
                            cmdru.CommandType = CommandType.StoredProcedure
                            cmdru.Connection = sourceConnection
                            cmdru.Transaction = transaction

                            cmdru.Parameters.Add(New SqlParameter("@skdsupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdSup))
                            cmdru.Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdBrg))
                            cmdru.Parameters.Add(New SqlParameter("@fdiskon", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _diskonItem))
                            cmdru.Parameters.Add(New SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tgData))
                            ' @updater comes from the class field _updater as VarChar(15), not
                            ' from the discount row.
                            cmdru.Parameters.Add(New SqlParameter("@updater", SqlDbType.VarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))
                            cmdru.ExecuteNonQuery()
                            cmdru = Nothing
                        Else
                            Dim cmdru As New SqlCommand
                            cmdru.CommandText = sqlString_DiskonInsert.ToString
                            cmdru.CommandType = CommandType.StoredProcedure
                            cmdru.Connection = sourceConnection
                            cmdru.Transaction = transaction

                            cmdru.Parameters.Add(New SqlParameter("@skdsupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdSup))
                            cmdru.Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdBrg))
                            cmdru.Parameters.Add(New SqlParameter("@fdiskon", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _diskonItem))
                            cmdru.Parameters.Add(New SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tgData))
                            cmdru.Parameters.Add(New SqlParameter("@updater", SqlDbType.VarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))
                            cmdru.ExecuteNonQuery()
                            cmdru = Nothing
                        End If
                    Next
                End If


                ' Runs the posting procedure again for the same receipt, this time after the
                ' discount writes.
                Dim cmdupdateOva As New SqlCommand
                With cmdupdateOva
                    .CommandText = sqlString_Posting.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = sourceConnection

                    .Parameters.Add(New SqlParameter("@noterima", SqlDbType.NVarChar, 15))
                    .Parameters("@noterima").Direction = ParameterDirection.Input
                    .Parameters("@noterima").SourceVersion = DataRowVersion.Proposed
                    .Parameters("@noterima").Value = _noTransaksi

                    .Transaction = transaction
                    .ExecuteNonQuery()
                    cmdupdateOva = Nothing
                End With

                ' The status procedure, prepared at the top with _noTransaksi, is the final write
                ' before commit.
                cmd.ExecuteNonQuery()

                ' Commit happens only after every phase succeeds; an exception anywhere above
                ' skips it and goes to the rollback.
                transaction.Commit()
            Catch ex As Exception
                ' Attempt to roll back the transaction.
                transaction.Rollback()
                ' The exception is published and rethrown, so the caller learns that the receipt
                ' stays unposted.
                ExceptionManager.Publish(ex)
                ' Throw with no operand rethrows the same exception and keeps its original stack
                ' trace.
                Throw
            Finally
                ' Runs on both success and failure. The transaction is disposed before the
                ' connection, and disposing the connection also closes it.
                transaction.Dispose()
                transaction = Nothing
                sourceConnection.Dispose()
            End Try
        End Sub

    End Class
End Namespace

#End Region
