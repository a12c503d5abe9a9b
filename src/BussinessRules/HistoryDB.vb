' Posts one stock transaction, identified by the class's _noTransaksi value, in a single SQL
' Server transaction. For each row from spfm_History_SelectPembelianTmp it inserts a history row,
' reads back the rows for the returned counter, recomputes weighted average prices against the
' current inventory balance, and writes those prices to the inventory and history records. The
' rows from spfm_History_SelectPembelianNonStock only get their base price raised. The rows from
' the discount query insert or raise supplier discounts. The posting flag is set last, and then
' everything commits together; any exception rolls it all back.
Imports DRAVANIX.Common
Imports DRAVANIX.SystemFrameWork
Imports System.Data.SqlClient
Imports System.Data.SqlTypes

Namespace BussinessRules
Partial Public Class History
    Inherits BRInteractionBase

    ''' <summary>
    ''' Takes no arguments. It reads _noTransaksi for every lookup and the final flag update, and
    ''' _updater for discount writes. All work runs on one connection and one transaction opened
    ''' here, in a fixed order: stock history and prices, non-stock prices, supplier discounts, then
    ''' the posting flag.
    ''' </summary>
    Private Sub postingPembCash()
        ' Receives the counter that spfm_History_Penerimaan_InsertHistory returns through
        ' @icounter. It is then passed to spfm_History_SelectPembelianByCounter to reload the rows
        ' just inserted.
        Dim retVal As Integer
        ' Every command in this method uses this single connection. Once BeginTransaction runs,
        ' SqlClient rejects any command on it whose Transaction property is not set, which is why
        ' each command below is assigned trans.
        Dim cnn As SqlConnection = New SqlConnection(HisConfiguration.ConnectionString)
        Dim sqlCmdInsert_History As New SqlCommand
        Dim sqlCmdSelect_PembelianTmp As New SqlCommand
        Dim sqlCmdSelect_PembelianNonStock As New SqlCommand
        Dim sqlCmdInsert_DiskonSupp As New SqlCommand


        ' The procedure names are kept in StringBuilders and only used through ToString as
        ' CommandText, so changing a procedure name means editing the Append call.
        Dim sqlText_Insert_History As New System.Text.StringBuilder
        sqlText_Insert_History.Append("spfm_History_Penerimaan_InsertHistory")


        Dim sqlText_Select_PembelianTmp As New System.Text.StringBuilder
        sqlText_Select_PembelianTmp.Append("spfm_History_SelectPembelianTmp")
        Dim sqlText_Select_PembelianByCounter As New System.Text.StringBuilder
        sqlText_Select_PembelianByCounter.Append("spfm_History_SelectPembelianByCounter")
        Dim sqlText_Select_PembelianNonStock As New System.Text.StringBuilder
        sqlText_Select_PembelianNonStock.Append("spfm_History_SelectPembelianNonStock")

        Dim sqlText_Update_Inventory As New System.Text.StringBuilder
        sqlText_Update_Inventory.Append("spfm_History_UpdateInventory")
        Dim sqlText_Update_History As New System.Text.StringBuilder
        sqlText_Update_History.Append("spfm_History_UpdateHistory")
        Dim sqlText_Update_Pembelian_Posting As New System.Text.StringBuilder
        sqlText_Update_Pembelian_Posting.Append("spfm_History_UpdatePembelianPosting")
        Dim sqlText_Insert_DiskonSupp As New System.Text.StringBuilder
        sqlText_Insert_DiskonSupp.Append("spfm_DiskonSupplier_Insert")
        Dim sqlText_Update_DiskonSupp As New System.Text.StringBuilder
        sqlText_Update_DiskonSupp.Append("spfm_DiskonSupplier_Update")

        Dim sqlText_SelectDiskonSupplier As System.Text.StringBuilder
        sqlText_SelectDiskonSupplier = New System.Text.StringBuilder
        ' This procedure supplies the supplier and item rows, with a diskon column, that drive the
        ' supplier discount step near the end.
        sqlText_SelectDiskonSupplier.Append("spfm_History_SelectForDiskonSupplierPembCash")

        ' The three select commands are prepared here but only run after the transaction has
        ' started. Their Transaction property is set once trans exists, before any Fill call.
        With sqlCmdSelect_PembelianTmp
            .CommandText = sqlText_Select_PembelianTmp.ToString
            .CommandType = CommandType.StoredProcedure
            .Connection = cnn
            ' All three queries filter on the same _noTransaksi value, so they read the same
            ' transaction's rows.
            .Parameters.Add(New SqlParameter("@snoTransaksi", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
        End With

        With sqlCmdSelect_PembelianNonStock
            .CommandText = sqlText_Select_PembelianNonStock.ToString
            .CommandType = CommandType.StoredProcedure
            .Connection = cnn
            .Parameters.Add(New SqlParameter("@snoTransaksi", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
        End With


        ' This command runs spfm_History_SelectForDiskonSupplierPembCash through
        ' da_DiskonSupplier. The rows it returns decide which supplier discounts are inserted or
        ' updated.
        With sqlCmdInsert_DiskonSupp
            .CommandText = sqlText_SelectDiskonSupplier.ToString
            .CommandType = CommandType.StoredProcedure
            .Connection = cnn
            .Parameters.Add(New SqlParameter("@snoTransaksi", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
        End With

        ' dt_PembelianNonStock is filled from the spfm_History_SelectPembelianTmp command and
        ' drives the history and average price loop. dt_BeliNonStock is filled from
        ' spfm_History_SelectPembelianNonStock and drives the base price only loop.
        Dim dt_PembelianNonStock As New DataTable("PembelianTmp")
        Dim da_PembelianNonStock As New SqlDataAdapter(sqlCmdSelect_PembelianTmp)
        Dim dt_BeliNonStock As New DataTable("BeliNonStock")
        Dim da_BeliNonStock As New SqlDataAdapter(sqlCmdSelect_PembelianNonStock)
        Dim dt_DiskonSupplier As New DataTable("DiskonSupplier")
        Dim da_DiskonSupplier As New SqlDataAdapter(sqlCmdInsert_DiskonSupp)

        ' The connection is opened explicitly, so the Fill calls below use it as is and leave it
        ' open for the following commands in the same transaction.
        cnn.Open()
        Dim trans As SqlTransaction = cnn.BeginTransaction()
        sqlCmdSelect_PembelianTmp.Transaction = trans
        sqlCmdSelect_PembelianNonStock.Transaction = trans
        sqlCmdInsert_DiskonSupp.Transaction = trans

        Try
            ' If this returns no rows, no history is written and the method continues to the
            ' non-stock and discount steps.
            da_PembelianNonStock.Fill(dt_PembelianNonStock)
            Dim dr0() As DataRow = dt_PembelianNonStock.Select()
            If dr0.Length > 0 Then
                ' The loop runs from 1 to Length and indexes with i - 1. With three rows it visits
                ' indexes 0, 1 and 2.
                For i As Int32 = 1 To dr0.Length
                    Dim dRow0 As DataRow = dr0(i - 1)
                    ' Both values are kept for the inventory update procedures in the inner loop.
                    ' A DBNull in tglTransaksi or kdsupplier fails this implicit conversion, which
                    ' rolls back the whole posting.
                    Dim tglTransaksi As DateTime = dRow0("tglTransaksi")
                    Dim kdSupplier As String = dRow0("kdsupplier")

                    ' A new history row is inserted for each source row. Its field values are
                    ' copied column by column from the selected row.
                    Dim sqlComm_Insert_History As New SqlCommand
                    With sqlComm_Insert_History
                        .CommandText = sqlText_Insert_History.ToString
                        .CommandType = CommandType.StoredProcedure
                        .Transaction = trans
                        .Connection = cnn
                        .Parameters.Add(New SqlParameter("@kdTransaksi_i", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(CStr(dRow0("kdTransaksi")))))
                        .Parameters.Add(New SqlParameter("@noTransaksi_i", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(ProcessNull.GetString(dRow0("noTransaksi")))))
                        .Parameters.Add(New SqlParameter("@tglTransaksi_i", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, New SqlDateTime(CDate(dRow0("tglTransaksi")))))
                        .Parameters.Add(New SqlParameter("@kdGudang_i", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(CStr(dRow0("kdgudang")))))
                        .Parameters.Add(New SqlParameter("@kdLokasi_i", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(CStr(dRow0("kdlokasi")))))
                        .Parameters.Add(New SqlParameter("@satuan_i", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(CStr(dRow0("satuan")))))
                        .Parameters.Add(New SqlParameter("@satuanAlt_i", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(CStr(dRow0("satuankc")))))

                        .Parameters.Add(New SqlParameter("@kdBarang_i", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(CStr(dRow0("kdBarang")))))
                        .Parameters.Add(New SqlParameter("@qtyMasuk_i", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, New SqlDouble(CDbl(dRow0("qtyMasuk")))))
                        .Parameters.Add(New SqlParameter("@qtyKeluar_i", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, New SqlDouble(CDbl(dRow0("qtyKeluar")))))
                        .Parameters.Add(New SqlParameter("@faktor_i", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, New SqlDouble(CDbl(dRow0("faktor")))))
                        .Parameters.Add(New SqlParameter("@hpr_i", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(ProcessNull.GetDecimal(dRow0("hpr")))))
                        .Parameters.Add(New SqlParameter("@hprppn_i", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(ProcessNull.GetDecimal(dRow0("hprppn")))))
                        .Parameters.Add(New SqlParameter("@harga_i", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(ProcessNull.GetDecimal(dRow0("harga")))))
                        .Parameters.Add(New SqlParameter("@hargaSatKcl_i", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(ProcessNull.GetDecimal(dRow0("hargaSatKcl")))))
                        ' CStr throws on DBNull. A null NoBatch, satuan or other CStr field aborts
                        ' and rolls back the posting; Keterangan goes through ProcessNull instead.
                        .Parameters.Add(New SqlParameter("@Keterangan_i", SqlDbType.NVarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, New SqlString(ProcessNull.GetString(dRow0("Keterangan")))))
                        .Parameters.Add(New SqlParameter("@NoBatch_i", SqlDbType.Char, 20, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(CStr(dRow0("NoBatch")))))
                        .Parameters.Add(New SqlParameter("@updater_i", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(CStr(dRow0("updater")))))
                        ' This is declared Output, so the value given here, the previous retVal or
                        ' 0, is not what matters. The procedure sets @icounter, and it is read
                        ' back after execution.
                        .Parameters.Add(New SqlParameter("@icounter", SqlDbType.BigInt, 8, ParameterDirection.Output, True, 19, 0, "", DataRowVersion.Proposed, retVal))
                        .ExecuteNonQuery()
                        ' The BigInt output is narrowed to Integer. A counter above Int32.MaxValue
                        ' throws here and undoes the posting.
                        retVal = CType(.Parameters("@icounter").Value, Integer)
                    End With

                    ' The rows for the new counter are reloaded from the database rather than
                    ' reused from dRow0. Prices and quantities below come from those stored rows.
                    Dim sqlComm_Select_Pembelian_ByCounter As New SqlCommand
                    Dim dt_ForInventory As New DataTable("history")
                    With sqlComm_Select_Pembelian_ByCounter
                        .CommandText = sqlText_Select_PembelianByCounter.ToString
                        .CommandType = CommandType.StoredProcedure
                        .Transaction = trans
                        .Connection = cnn
                        .Parameters.Add(New SqlParameter("@icounter", SqlDbType.BigInt, 8, ParameterDirection.Input, True, 19, 0, "", DataRowVersion.Proposed, retVal))
                    End With
                    Dim da_ForInventory As New SqlDataAdapter(sqlComm_Select_Pembelian_ByCounter)
                    da_ForInventory.Fill(dt_ForInventory)

                    Dim dr0_ForInventory() As DataRow = dt_ForInventory.Select
                    If dr0_ForInventory.Length > 0 Then

                        ' Each reloaded row gets its own balance lookup, unit conversion, average
                        ' price calculation and two updates: one to the inventory, one to the
                        ' history row.
                        For j As Int32 = 1 To dr0_ForInventory.Length
                            Dim dr As DataRow = dr0_ForInventory(j - 1)
                            'declare
                            Dim sqlComm_SaldoInventory_Select As New SqlCommand
                            Dim da_SaldoInventory As SqlDataAdapter
                            Dim oParFaktor As SqlTypes.SqlDouble
                            Dim dt_SaldoInventory As DataTable
                            Dim curHargaLama As SqlMoney
                            Dim curHargaAkh As SqlMoney
                            Dim curHargaStock As SqlMoney
                            Dim curHprppn As SqlMoney
                            Dim curHargaDsrBandingan As SqlMoney
                            Dim curHargaSatuanKotor As SqlMoney
                            Dim curHprRata As SqlMoney
                            Dim curHprppnRata As SqlMoney
                            Dim decHargaStock As Decimal
                            Dim decHargaPpn As Decimal
                            Dim decHargaSatKcl As Decimal
                            Dim Saldo As Double
                            Dim total As Double
                            Dim total2 As Double
                            Dim totalPpn As Double
                            Dim totalPpn2 As Double
                            Dim dblFaktor As Double
                            Dim qtyMasuk As Double
                            Dim counter As SqlTypes.SqlInt32
                            Dim kdBarang As SqlTypes.SqlString
                            Dim satuanbs As SqlTypes.SqlString


                            '1. Select SisaInventory
                            With sqlComm_SaldoInventory_Select
                                ' spfm_SaldoInventory returns the item's current row, from which
                                ' hargaakh, saldo, hargastock, hprppn, hargadsr and satuanbs are
                                ' taken. Only the first row is used.
                                .CommandText = "spfm_SaldoInventory"
                                .CommandType = CommandType.StoredProcedure
                                .Connection = cnn
                                .Transaction = trans
                                .Parameters.Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(ProcessNull.GetString(dr("kdBarang")))))

                            End With

                            da_SaldoInventory = New SqlDataAdapter(sqlComm_SaldoInventory_Select)
                            dt_SaldoInventory = New DataTable
                            da_SaldoInventory.Fill(dt_SaldoInventory)
                            Dim objFaktor As New faktor

                            ' With no balance row, Saldo, decHargaStock and decHargaPpn stay 0.
                            ' The SqlMoney and SqlString locals keep their default, which is SQL
                            ' null, so reading curHargaDsrBandingan.Value below then throws and
                            ' the posting is rolled back.
                            If dt_SaldoInventory.Rows.Count > 0 Then
                                curHargaLama = ProcessNull.GetDecimal(dt_SaldoInventory.Rows(0).Item("hargaakh"))
                                Saldo = ProcessNull.GetDouble(dt_SaldoInventory.Rows(0).Item("saldo"))
                                decHargaStock = ProcessNull.GetDouble(dt_SaldoInventory.Rows(0).Item("hargastock"))
                                decHargaPpn = ProcessNull.GetDouble(dt_SaldoInventory.Rows(0).Item("hprppn"))
                                curHargaDsrBandingan = ProcessNull.GetDecimal(dt_SaldoInventory.Rows(0).Item("hargadsr"))
                                satuanbs = ProcessNull.GetString(dt_SaldoInventory.Rows(0).Item("satuanbs"))
                            End If

                            ' Faktor converts row prices and quantities to the smaller unit. A
                            ' zero faktor is treated as 1. Example: harga 120 with faktor 12 gives
                            ' curHargaAkh 10, and qtyMasuk 5 becomes 60.
                            dblFaktor = CType(ProcessNull.GetDecimal(dr("Faktor")), Double)
                            curHargaAkh = CType(ProcessNull.GetDecimal(dr("harga")), Double) / CDbl(IIf(dblFaktor = 0, 1, dblFaktor))
                            curHprppn = CType(ProcessNull.GetDecimal(dr("hprppn")), Double) / CDbl(IIf(dblFaktor = 0, 1, dblFaktor))
                            curHargaSatuanKotor = CType(ProcessNull.GetDecimal(dr("hargaSatKcl")), Double) / CDbl(IIf(dblFaktor = 0, 1, dblFaktor))
                            qtyMasuk = CType(ProcessNull.GetDecimal(dr("qtyMasuk")), Double) * CDbl(IIf(dblFaktor = 0, 1, dblFaktor))
                            kdBarang = ProcessNull.GetString(dr("kdBarang"))
                            ' The counter column is read as a string and converted to Integer, so
                            ' a non-numeric value throws.
                            counter = CType(ProcessNull.GetString(dr("counter")), Integer)

                            ' The faktor object is looked up by item code and the balance row's
                            ' satuanbs. When SelectOne finds no row, oParFaktor defaults to 1.
                            With objFaktor
                                .KdBarang = kdBarang
                                .Satuanalt = satuanbs
                                Dim dtFaktorAlt As DataTable = .SelectOne(DRAVANIXRecStatus.CurrentRecord)
                                If dtFaktorAlt.Rows.Count > 0 Then
                                    oParFaktor = .Faktor
                                Else
                                    oParFaktor = 1
                                End If
                            End With


                            ' The larger of the incoming small-unit price and the stored hargadsr
                            ' is kept. Example: stored 9.5 and incoming 10 keeps 10; stored 11 and
                            ' incoming 10 keeps 11.
                            If curHargaSatuanKotor.Value > curHargaDsrBandingan.Value Then
                                curHargaDsrBandingan = curHargaSatuanKotor
                            End If

                            ' oParFaktor is applied with the same zero-to-one guard as dblFaktor.
                            ' Example: 10 with oParFaktor 12 gives 120.
                            curHargaStock = CType(curHargaDsrBandingan.Value, Double) * CDbl(IIf(oParFaktor.Value = 0, 1, oParFaktor.Value))
                            ' Saldo - qtyMasuk is used as the quantity before this receipt, so the
                            ' average treats Saldo as already including qtyMasuk. Example: Saldo
                            ' 100, qtyMasuk 40, hargastock 10 and curHargaAkh 13 give total 600,
                            ' total2 520 and curHprRata 11.2.
                            total = ((Saldo - qtyMasuk) * decHargaStock)
                            total2 = (qtyMasuk * curHargaAkh.Value)
                            curHprRata = (total + total2) / CDec(IIf(Saldo = 0, 1, Saldo))
                            ' This is the same weighted average applied to the hprppn prices. A
                            ' zero Saldo divides by 1 instead of 0, so the result is just the sum
                            ' of the two totals.
                            totalPpn = ((Saldo - qtyMasuk) * decHargaPpn)
                            totalPpn2 = (qtyMasuk * curHprppn.Value)
                            curHprppnRata = (totalPpn + totalPpn2) / CDec(IIf(Saldo = 0, 1, Saldo))

                            ' The updatepbf setting is read again for every row. When it equals
                            ' "1", the variant procedure is used, which also receives the supplier
                            ' code; any other value uses the plain procedure.
                            If Methods.GetSettingParameter("updatepbf", HisConfiguration.AppId) = "1" Then

                                Dim sqlCommUpdate As New SqlCommand
                                sqlCommUpdate.CommandText = "spfm_History_UpdateInventoryNotHargaDsrWithPBF"
                                sqlCommUpdate.CommandType = CommandType.StoredProcedure
                                sqlCommUpdate.Connection = cnn

                                With sqlCommUpdate.Parameters
                                    .Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, kdBarang))
                                    .Add(New SqlParameter("@curhargalama", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, curHargaLama))
                                    ' @curhargaakh receives the small-unit price derived from
                                    ' hargaSatKcl, not curHargaAkh from harga. @curhargastock and
                                    ' @curhprppn receive the two weighted averages.
                                    .Add(New SqlParameter("@curhargaakh", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, curHargaSatuanKotor))
                                    .Add(New SqlParameter("@curhargastock", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, curHprRata))
                                    .Add(New SqlParameter("@curhprppn", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, curHprppnRata))
                                    .Add(New SqlParameter("@kdsupplier2", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(kdSupplier)))
                                    .Add(New SqlParameter("@tgterima", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, New SqlDateTime(tglTransaksi)))

                                End With
                                sqlCommUpdate.Transaction = trans
                                sqlCommUpdate.ExecuteNonQuery()

                            Else
                                Dim sqlCommUpdate As New SqlCommand
                                sqlCommUpdate.CommandText = "spfm_History_UpdateInventoryNotHargaDsr"
                                sqlCommUpdate.CommandType = CommandType.StoredProcedure
                                sqlCommUpdate.Connection = cnn

                                With sqlCommUpdate.Parameters
                                    .Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, kdBarang))
                                    .Add(New SqlParameter("@curhargalama", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, curHargaLama))
                                    .Add(New SqlParameter("@curhargaakh", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, curHargaSatuanKotor))
                                    .Add(New SqlParameter("@curhargastock", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, curHprRata))
                                    .Add(New SqlParameter("@curhprppn", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, curHprppnRata))
                                    .Add(New SqlParameter("@tgterima", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, New SqlDateTime(tglTransaksi)))

                                End With
                                sqlCommUpdate.Transaction = trans
                                sqlCommUpdate.ExecuteNonQuery()

                            End If


                            ' The history row identified by counter is updated with the same
                            ' averages sent to the inventory, plus the small-unit price, so both
                            ' records hold matching values.
                            Dim sqlComm_Update_History_ As New SqlCommand
                            With sqlComm_Update_History_
                                .CommandText = sqlText_Update_History.ToString
                                .CommandType = CommandType.StoredProcedure
                                .Connection = cnn
                                .Parameters.Add(New SqlParameter("@counter", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, counter))
                                .Parameters.Add(New SqlParameter("@curhpr", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, curHprRata))
                                .Parameters.Add(New SqlParameter("@curhprppn", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, curHprppnRata))
                                ' The SqlMoney value is converted to Decimal and then wrapped in a
                                ' new SqlMoney for the parameter.
                                decHargaSatKcl = curHargaSatuanKotor.Value
                                .Parameters.Add(New SqlParameter("@curhargasatkcl", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(decHargaSatKcl)))
                                .Transaction = trans
                                .ExecuteNonQuery()
                            End With

                        Next

                    End If

                Next
            End If

            ' Non-stock rows do not insert history or compute averages. Only their inventory
            ' prices are updated, using the higher of the stored and incoming base price.
            da_BeliNonStock.Fill(dt_BeliNonStock)
            Dim dr_BeliNonStock() As DataRow = dt_BeliNonStock.Select()
            If dr_BeliNonStock.Length > 0 Then

                For a As Int32 = 1 To dr_BeliNonStock.Length
                    Dim dr_From_BeliNonStock As DataRow = dr_BeliNonStock(a - 1)
                    Dim kdBarang As String = ProcessNull.GetString(dr_From_BeliNonStock("kdbarang"))
                    Dim dblFaktor As Double = CType(ProcessNull.GetDecimal(dr_From_BeliNonStock("Faktor")), Double)
                    ' hargadsr is divided by faktor, with zero treated as 1. Example: hargadsr 60
                    ' with faktor 6 gives 10 per small unit.
                    Dim curHargaDsr As SqlMoney = CType(ProcessNull.GetDecimal(dr_From_BeliNonStock("hargadsr")), Double) / CDbl(IIf(dblFaktor = 0, 1, dblFaktor))
                    Dim tglTransaksi As DateTime = ProcessNull.GetDateTime(dr_From_BeliNonStock("tgltransaksi"))
                    Dim kdSupplier As String = ProcessNull.GetString(dr_From_BeliNonStock("kdsupplier"))

                    Dim sqlComm_SaldoInventory_Select As New SqlCommand
                    Dim da_SaldoInventory As SqlDataAdapter
                    Dim oParFaktor As SqlTypes.SqlDouble
                    Dim dt_SaldoInventory As DataTable

                    Dim curHargaLama As SqlMoney
                    Dim curHargaStock As SqlMoney
                    Dim curHargaDsrBandingan As SqlMoney
                    Dim satuanbs As SqlTypes.SqlString

                    '1. Select SisaInventory
                    With sqlComm_SaldoInventory_Select
                        .CommandText = "spfm_SaldoInventory"
                        .CommandType = CommandType.StoredProcedure
                        .Transaction = trans
                        .Connection = cnn
                        .Parameters.Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(ProcessNull.GetString(kdBarang))))

                    End With

                    da_SaldoInventory = New SqlDataAdapter(sqlComm_SaldoInventory_Select)
                    dt_SaldoInventory = New DataTable
                    da_SaldoInventory.Fill(dt_SaldoInventory)
                    Dim objFaktor As New faktor

                    ' When no balance row exists, curHargaLama, curHargaDsrBandingan and satuanbs
                    ' keep their SQL null defaults. The .Value comparison below then throws and
                    ' the posting is rolled back.
                    If dt_SaldoInventory.Rows.Count > 0 Then

                        curHargaLama = ProcessNull.GetDecimal(dt_SaldoInventory.Rows(0).Item("hargaakh"))
                        curHargaDsrBandingan = ProcessNull.GetDecimal(dt_SaldoInventory.Rows(0).Item("hargadsr"))
                        satuanbs = ProcessNull.GetString(dt_SaldoInventory.Rows(0).Item("satuanbs"))

                    End If

                    With objFaktor
                        ' The item code is trimmed for the faktor lookup here, but is passed
                        ' untrimmed to the balance and update procedures.
                        .KdBarang = Trim(kdBarang)
                        .Satuanalt = satuanbs
                        Dim dtFaktorAlt As DataTable = .SelectOne(DRAVANIXRecStatus.CurrentRecord)
                        If dtFaktorAlt.Rows.Count > 0 Then
                            oParFaktor = .Faktor
                        Else
                            oParFaktor = 1
                        End If
                    End With

                    ' As in the stock loop, the larger price wins. Example: stored 12 and incoming
                    ' 10 keeps 12.
                    If curHargaDsr.Value > curHargaDsrBandingan.Value Then
                        curHargaDsrBandingan = curHargaDsr
                    End If

                    curHargaStock = CType(curHargaDsrBandingan.Value, Double) * CDbl(IIf(oParFaktor.Value = 0, 1, oParFaktor.Value))

                    If Methods.GetSettingParameter("updatepbf", HisConfiguration.AppId) = "1" Then

                        Dim sqlCommUpdate As New SqlCommand
                        sqlCommUpdate.CommandText = "spfm_History_UpdateInventoryNotHargaDsrWithPBF"
                        sqlCommUpdate.CommandType = CommandType.StoredProcedure
                        sqlCommUpdate.Connection = cnn

                        With sqlCommUpdate.Parameters
                            .Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, kdBarang))
                            .Add(New SqlParameter("@curhargalama", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, curHargaLama))
                            ' With no averaging for these rows, the kept base price is sent as
                            ' both @curhargastock and @curhprppn. @curhargaakh receives the
                            ' incoming price.
                            .Add(New SqlParameter("@curhargaakh", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, curHargaDsr))
                            .Add(New SqlParameter("@curhargastock", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, curHargaDsrBandingan))
                            .Add(New SqlParameter("@curhprppn", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, curHargaDsrBandingan))
                            .Add(New SqlParameter("@kdsupplier2", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(kdSupplier)))
                            .Add(New SqlParameter("@tgterima", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, New SqlDateTime(tglTransaksi)))

                        End With

                        sqlCommUpdate.Transaction = trans
                        sqlCommUpdate.ExecuteNonQuery()

                    Else
                        ' This is the same update without the supplier code, used whenever
                        ' updatepbf is not "1".
                        Dim sqlCommUpdate As New SqlCommand
                        sqlCommUpdate.CommandText = "spfm_History_UpdateInventoryNotHargaDsr"
                        sqlCommUpdate.CommandType = CommandType.StoredProcedure
                        sqlCommUpdate.Connection = cnn

                        With sqlCommUpdate.Parameters
                            .Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, kdBarang))
                            .Add(New SqlParameter("@curhargalama", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, curHargaLama))
                            .Add(New SqlParameter("@curhargaakh", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, curHargaDsr))
                            .Add(New SqlParameter("@curhargastock", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, curHargaDsrBandingan))
                            .Add(New SqlParameter("@curhprppn", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, curHargaDsrBandingan))
                            .Add(New SqlParameter("@tgterima", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, New SqlDateTime(tglTransaksi)))

                        End With

                        sqlCommUpdate.Transaction = trans
                        sqlCommUpdate.ExecuteNonQuery()
                    End If

                Next
            End If

            ' Runs after both price loops, inside the same transaction. Each returned row either
            ' raises an existing supplier discount or inserts a new one.
            da_DiskonSupplier.Fill(dt_DiskonSupplier)
            Dim dr_DiskonSupplier() As DataRow = dt_DiskonSupplier.Select()
            If dr_DiskonSupplier.Length > 0 Then
                For b As Int32 = 1 To dr_DiskonSupplier.Length
                    Dim dr_ForDiskonSupplier As DataRow = dr_DiskonSupplier(b - 1)

                    Dim diskon As Double = 0
                    Dim isDiskon As Boolean = False

                    Dim kdSupplier As String = ProcessNull.GetString(dr_ForDiskonSupplier("kdsupplier"))
                    Dim kdBarang As String = ProcessNull.GetString(dr_ForDiskonSupplier("kdbarang"))
                    diskon = ProcessNull.GetDouble(dr_ForDiskonSupplier("diskon"))
                    ' The discount's last-update time comes from the application machine's clock,
                    ' not the transaction date.
                    Dim dDate As DateTime = DateTime.Now


                    Dim StateCommandDisSup_Select As New SqlCommand
                    Dim DtDiskon As SqlDataAdapter
                    Dim Dt As DataTable

                    ' Looks up the existing discount for this supplier and item pair. At most the
                    ' first returned row is compared.
                    With StateCommandDisSup_Select
                        .CommandText = "spfm_DiskonSupplier_SelectOne"
                        .CommandType = CommandType.StoredProcedure
                        .Parameters.Add(New SqlParameter("@KdSupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, kdSupplier))
                        .Parameters.Add(New SqlParameter("@kdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, kdBarang))
                        .Connection = cnn
                        .Transaction = trans
                    End With
                    Dt = New DataTable("supplier")
                    DtDiskon = New SqlDataAdapter(StateCommandDisSup_Select)
                    DtDiskon.Fill(Dt)
                    If Dt.Rows.Count > 0 Then
                        ' A discount is only ever raised: an equal or lower incoming value leaves
                        ' the stored one unchanged. Example: stored 5 and incoming 7.5 updates to
                        ' 7.5; incoming 4 does nothing. A DBNull stored diskon makes CDec throw.
                        If diskon > CDec(Dt.Rows(0).Item("diskon")) Then

                            Dim StateCommandDiskonSupp_Update As New SqlCommand
                            With StateCommandDiskonSupp_Update
                                .CommandText = sqlText_Update_DiskonSupp.ToString
                                .CommandType = CommandType.StoredProcedure
                                .Connection = cnn
                                .Transaction = trans
                                .Parameters.Add(New SqlParameter("@skdsupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, kdSupplier))
                                .Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, kdBarang))
                                .Parameters.Add(New SqlParameter("@fdiskon", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, diskon))
                                .Parameters.Add(New SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, dDate))
                                .Parameters.Add(New SqlParameter("@updater", SqlDbType.VarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))
                                .ExecuteNonQuery()
                            End With
                        End If

                    Else
                        ' When no discount exists for the pair, the incoming value is inserted,
                        ' even if it is 0.
                        Dim scom_update_Diskon2 As New SqlCommand
                        With scom_update_Diskon2
                            .CommandText = sqlText_Insert_DiskonSupp.ToString
                            .CommandType = CommandType.StoredProcedure
                            .Connection = cnn
                            .Transaction = trans
                            .Parameters.Add(New SqlParameter("@skdsupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, kdSupplier))
                            .Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, kdBarang))
                            .Parameters.Add(New SqlParameter("@fdiskon", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, diskon))
                            .Parameters.Add(New SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, dDate))
                            .Parameters.Add(New SqlParameter("@updater", SqlDbType.VarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))
                            .ExecuteNonQuery()
                        End With
                    End If
                Next
            End If


            ' The posting flag is set on _noTransaksi last, so it is only committed together with
            ' all the price, history and discount changes above.
            Dim sqlComm_Update_Pembelian_Posting As New SqlCommand
            With sqlComm_Update_Pembelian_Posting
                .CommandText = sqlText_Update_Pembelian_Posting.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = cnn
                .Parameters.Add(New SqlParameter("@snobukti", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
                .Transaction = trans
                .ExecuteNonQuery()
            End With
            ' This is the only commit. Any exception before it leaves nothing from this posting in
            ' the database.
            trans.Commit()
        Catch ex As Exception
            ' Rollback undoes the history inserts, inventory and history price updates, discount
            ' changes and the posting flag. The exception goes to ExceptionManager.Publish and is
            ' rethrown to the caller.
            trans.Rollback()
            ExceptionManager.Publish(ex)
            Throw
        Finally
            ' Runs on both success and failure. Disposing the connection closes it, so callers
            ' never receive an open connection.
            trans.Dispose()
            trans = Nothing
            cnn.Dispose()
        End Try



    End Sub


End Class
End Namespace
