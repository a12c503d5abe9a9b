' Posts a production transaction into the stock history and inventory tables. It first reads the
' production's detail lines and checks, outside any transaction, that each item's balance at its
' warehouse and location covers the requested quantity; if one does not, it stops with a message.
' Inside a single SQL Server transaction it then runs the posting update and the detail history
' insert. Next it writes one history header row per header row read back, and for each resulting
' history row recomputes the item's small-unit, base and weighted-average stock prices from the
' item's current inventory balance. Those prices are written both to the inventory record and to
' the history row. Any failure inside the transaction rolls everything back, publishes the error
' and rethrows it.
Imports DRAVANIX.Common
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.SystemFrameWork
Imports DRAVANIX.Medinfras.Common

Namespace BussinessRules
Partial Public Class History : Inherits BRInteractionBase

    ''' <summary>
    ''' Every command built here is keyed by the class's _noTransaksi, passed as a 15-character Char
    ''' parameter.
    ''' </summary>
    Private Sub postingProduksi()
        Dim myConn As SqlConnection = New SqlConnection(HisConfiguration.ConnectionString)
        Dim cmdUpdateProduksi As SqlCommand = New SqlCommand
        Dim cmdUpdateHeader As New SqlCommand
        Dim insertProduksiDetail As New SqlCommand
        Dim insertProduksiHeader As New SqlCommand
        Dim hdProduksi As New SqlCommand
        Dim tx As SqlTransaction
        Dim dtAdapter, dtAdapterHD As SqlDataAdapter
        ' _icounter carries the output key of each inserted history header row into the follow-up
        ' select that reads that row back.
        Dim _icounter As Integer

        ' These price variables are shared across loop iterations, but each is reassigned for
        ' every history row before it is read, so no value carries from one item to the next.
        Dim hpr, _hargaSatKcl, hprppn As SqlMoney
        Dim _hargaAkh As SqlMoney
        Dim _hargaDsr As SqlMoney
        Dim _HargaDsrB As SqlMoney
        Dim _HargaStock As Decimal
        Dim _HprppnStock As Decimal
        Dim _HargaStock1, _HprppnStock1 As SqlMoney
        Dim _stock As Double
        Dim cmdInsertHistory As SqlCommand

        Dim sbSpSelectHeader As New System.Text.StringBuilder
        Dim sbSpUpdateInventory As New System.Text.StringBuilder
        Dim sbSpInsertHistory As New System.Text.StringBuilder
        Dim sbSpUpdateHeader As New System.Text.StringBuilder

        Dim sbSpInsertHD As New System.Text.StringBuilder
        Dim SbSpInsertDT As New System.Text.StringBuilder
        Dim sbSelectHDByCounter As New System.Text.StringBuilder
        Dim sbSelectSaldoInv As New System.Text.StringBuilder


        sbSpSelectHeader.Append("spfm_History_SelectHDProduksi")
        sbSpUpdateInventory.Append("spfm_History_UpdateInventory")
        sbSpInsertHistory.Append("spfm_History_UpdateHistory")
        sbSpUpdateHeader.Append("spfm_History_UpdateProduksiPosting")
        SbSpInsertDT.Append("spfm_History_ProduksiDetail_InsertHistory")
        sbSpInsertHD.Append("spfm_History_ProduksiHeader_InsertHistory")
        sbSelectHDByCounter.Append("spfm_History_SelectHDProduksiByCounter")
        sbSelectSaldoInv.Append("spfm_SaldoInventoryByGdLokasi")

        ' Despite its name, cmdUpdateHeader runs the header select procedure. It is filled into
        ' dtTrxHeader only after the posting update and detail insert have run in the transaction.
        With cmdUpdateHeader
            .CommandText = sbSpSelectHeader.ToString
            .CommandType = CommandType.StoredProcedure
            .Connection = myConn
            .Parameters.Add(New SqlParameter("@snoproduksi", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
        End With

        With cmdUpdateProduksi
            .CommandText = sbSpUpdateHeader.ToString
            .CommandType = CommandType.StoredProcedure
            .Connection = myConn
            .Parameters.Add(New SqlParameter("@snoproduksi", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
        End With

        With insertProduksiDetail
            .CommandText = SbSpInsertDT.ToString
            .CommandType = CommandType.StoredProcedure
            .Connection = myConn
            .Parameters.Add(New SqlParameter("@snoproduksi", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
        End With

        ' hdProduksi reads the production's detail lines, which are used only for the stock
        ' sufficiency check before the transaction starts.
        With hdProduksi
            .CommandText = "spfm_History_SelectDtProduksi"
            .CommandType = CommandType.StoredProcedure
            .Connection = myConn
            .Parameters.Add(New SqlParameter("@snoproduksi", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
        End With

        myConn.Open()

        Dim dtProduksi As DataTable = New DataTable("fm_dtproduksi")

        dtAdapter = New SqlDataAdapter(hdProduksi)
        dtAdapter.Fill(dtProduksi)
        ' Rows are walked with a 1-based counter, so ditemdetail(i - 1) addresses each row once.
        ' With no rows the check is skipped and posting goes ahead.
        Dim ditemdetail As DataRow() = dtProduksi.Select()
        Dim i As Integer = 1
        If ditemdetail.Length > 0 Then
            Do While i <= ditemdetail.Length
                Dim cmdCheckValue As SqlCommand = New SqlCommand
                Dim dr As DataRow = ditemdetail(i - 1)
                With cmdCheckValue
                    .CommandText = sbSelectSaldoInv.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = myConn
                    .Parameters.Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(ProcessNull.GetString(dr.Item("kdBarang")))))
                    .Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(ProcessNull.GetString(dr.Item("kdgudang")))))
                    .Parameters.Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(ProcessNull.GetString(dr.Item("kdlokasi")))))
                    ' tx is still Nothing at this point, so the balance check runs outside any
                    ' transaction and is not part of the later rollback.
                    .Transaction = tx
                End With

                Dim daCheckValue As New SqlDataAdapter(cmdCheckValue)
                Dim dtCheck As New DataTable
                daCheckValue.Fill(dtCheck)

                Dim saldoinv As Double = 0
                Dim qtykirim As Double = 0
                Dim nmbrg As String

                ' A missing balance row counts as a balance of zero, so any positive quantity then
                ' fails the check. For example, no row and qty 5 gives 0 < 5, which throws.
                If dtCheck.Rows.Count > 0 Then
                    saldoinv = ProcessNull.GetDouble(dtCheck.Rows(0).Item("saldo"))
                End If

                qtykirim = ProcessNull.GetDouble(dr.Item("qty"))
                nmbrg = ProcessNull.GetString(dr.Item("nmdesc1"))

                ' An equal balance passes. Saldo 10 with qty 10 continues, while saldo 9.5 with
                ' qty 10 throws, naming the item's nmdesc1 and the available 9.5.
                If saldoinv < qtykirim Then
                    ' This throw happens before the Try block, so the Finally that closes the
                    ' connection does not run; the connection has to be closed here instead.
                    myConn.Close()
                    Throw New Exception(nmbrg & " pada gudang dan lokasi ini hanya ada " & saldoinv & ", tidak mencukupi untuk transaksi ini")
                End If

                i = i + 1
            Loop
        End If

        Dim dtTrxHeader As DataTable = New DataTable("fm_hdproduksi")
        dtAdapterHD = New SqlDataAdapter(cmdUpdateHeader)
        ' From here on, every command on myConn must carry tx, because ADO.NET rejects a command
        ' that lacks the pending transaction on a connection that has one open.
        tx = myConn.BeginTransaction
        cmdUpdateProduksi.Transaction = tx
        insertProduksiDetail.Transaction = tx
        cmdUpdateHeader.Transaction = tx

        ' Inside the transaction the order is: mark posted, insert detail history, then read the
        ' headers. The header select therefore runs after the two writes, within the same
        ' transaction.
        Try
            cmdUpdateProduksi.ExecuteNonQuery()
            insertProduksiDetail.ExecuteNonQuery()
            dtAdapterHD.Fill(dtTrxHeader)
            Dim ditem As DataRow() = dtTrxHeader.Select()
            Dim j As Integer = 1
            If ditem.Length > 0 Then
                ' Each header row leads to one history header insert followed by its own set of
                ' inventory updates, processed in the order the select returned the rows.
                Do While j <= ditem.Length
                    Dim dritem As DataRow = ditem(j - 1)
                    ' The header transaction date is kept as tgh and later passed as the receive
                    ' date to the inventory update for every history row under this header.
                    Dim tgh As Date = dritem("tglTransaksi")

                    insertProduksiHeader = New SqlCommand
                    With insertProduksiHeader
                        .CommandText = sbSpInsertHD.ToString
                        .CommandType = CommandType.StoredProcedure
                        .Transaction = tx
                        .Connection = myConn
                        ' CStr and CDbl throw on DBNull, so the columns converted this way must
                        ' hold values. Only hpr, hprppn, harga, hargaSatKcl, Keterangan and
                        ' noTransaksi are read through ProcessNull.
                        .Parameters.Add(New SqlParameter("@kdTransaksi_i", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(CStr(dritem("kdTransaksi")))))
                        .Parameters.Add(New SqlParameter("@noTransaksi_i", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(ProcessNull.GetString(dritem("noTransaksi")))))
                        .Parameters.Add(New SqlParameter("@tglTransaksi_i", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, New SqlDateTime(CDate(dritem("tglTransaksi")))))
                        .Parameters.Add(New SqlParameter("@kdGudang_i", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(CStr(dritem("kdgudang")))))
                        .Parameters.Add(New SqlParameter("@kdLokasi_i", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(CStr(dritem("kdlokasi")))))
                        .Parameters.Add(New SqlParameter("@satuan_i", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(CStr(dritem("satuan")))))
                        .Parameters.Add(New SqlParameter("@satuanAlt_i", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(CStr(dritem("satuankc")))))
                        .Parameters.Add(New SqlParameter("@kdBarang_i", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(CStr(dritem("kdBarang")))))
                        .Parameters.Add(New SqlParameter("@qtyMasuk_i", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, New SqlDouble(CDbl(dritem("qtyMasuk")))))
                        .Parameters.Add(New SqlParameter("@qtyKeluar_i", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, New SqlDouble(CDbl(dritem("qtyKeluar")))))
                        .Parameters.Add(New SqlParameter("@faktor_i", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, New SqlDouble(CDbl(dritem("faktor")))))
                        .Parameters.Add(New SqlParameter("@hpr_i", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(ProcessNull.GetDecimal(dritem("hpr")))))
                        .Parameters.Add(New SqlParameter("@hprppn_i", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(ProcessNull.GetDecimal(dritem("hprppn")))))
                        .Parameters.Add(New SqlParameter("@harga_i", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(ProcessNull.GetDecimal(dritem("harga")))))
                        .Parameters.Add(New SqlParameter("@hargaSatKcl_i", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(ProcessNull.GetDecimal(dritem("hargaSatKcl")))))
                        .Parameters.Add(New SqlParameter("@Keterangan_i", SqlDbType.NVarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, New SqlString(ProcessNull.GetString(dritem("Keterangan")))))
                        .Parameters.Add(New SqlParameter("@updater_i", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(CStr(dritem("updater")))))
                        ' @icounter is an output BigInt, so its initial value is not sent. After
                        ' execution it holds the key returned by the insert procedure.
                        .Parameters.Add(New SqlParameter("@icounter", SqlDbType.BigInt, 8, ParameterDirection.Output, True, 19, 0, "", DataRowVersion.Proposed, _icounter))
                        .ExecuteNonQuery()
                        ' CInt throws on a key above the Integer range; the exception reaches the
                        ' Catch and rolls the whole posting back.
                        _icounter = CInt(.Parameters("@icounter").Value)
                    End With

                    cmdInsertHistory = New SqlCommand

                    Dim dtTrxHd As DataTable = New DataTable("history")

                    With cmdInsertHistory
                        .CommandText = sbSelectHDByCounter.ToString
                        .CommandType = CommandType.StoredProcedure
                        .Transaction = tx
                        .Connection = myConn
                        .Parameters.Add(New SqlParameter("@icounter", SqlDbType.BigInt, 8, ParameterDirection.Input, True, 19, 0, "", DataRowVersion.Proposed, _icounter))
                    End With

                    Dim daHistoryHD As New SqlDataAdapter(cmdInsertHistory)
                    ' Reads the history rows tied to the new counter; each is then priced and
                    ' applied to inventory. If no rows come back, this header changes no
                    ' inventory.
                    daHistoryHD.Fill(dtTrxHd)
                    Dim ditemHD As DataRow() = dtTrxHd.Select()
                    Dim kk As Integer = 1

                    If ditemHD.Length > 0 Then
                        Do While kk <= ditemHD.Length
                            Dim drHD As DataRow = ditemHD(kk - 1)

                            ' The balance here is keyed only by item code, unlike the earlier
                            ' sufficiency check, which also used warehouse and location.
                            Dim cmdSaldoInventory As SqlCommand = New SqlCommand
                            With cmdSaldoInventory
                                .CommandText = "spfm_SaldoInventory"
                                .CommandType = CommandType.StoredProcedure
                                .Connection = myConn
                                .Transaction = tx
                                .Parameters.Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(ProcessNull.GetString(drHD.Item("kdBarang")))))
                            End With
                            Dim daSaldoInventory As New SqlDataAdapter(cmdSaldoInventory)
                            Dim dtSaldoInventory As New DataTable
                            daSaldoInventory.Fill(dtSaldoInventory)

                            ' A fresh faktor object is made per history row, so each lookup starts
                            ' from this row's item and unit.
                            Dim objfaktor As New faktor
                            Dim satuanbesar As SqlString, faktoritem As SqlDouble
                            If dtSaldoInventory.Rows.Count > 0 Then
                                _hargaAkh = ProcessNull.GetDecimal(dtSaldoInventory.Rows(0).Item("hargaakh"))
                                _stock = ProcessNull.GetDouble(dtSaldoInventory.Rows(0).Item("saldo"))
                                _HargaStock = ProcessNull.GetDouble(dtSaldoInventory.Rows(0).Item("hargastock"))
                                _HprppnStock = ProcessNull.GetDouble(dtSaldoInventory.Rows(0).Item("hprppn"))
                                _hargaDsr = ProcessNull.GetDecimal(dtSaldoInventory.Rows(0).Item("hargadsr"))
                                satuanbesar = ProcessNull.GetString(dtSaldoInventory.Rows(0).Item("satuanbs"))
                            Else
                                _hargaAkh = 0
                                _stock = 0
                                _HargaStock = 0
                                _HprppnStock = 0
                                _hargaDsr = 0
                                satuanbesar = SqlString.Null
                            End If

                            'Update Inventory balik
                            Dim qtytrk As Double
                            Dim _Faktor As Double
                            Dim skdBarang As SqlString
                            Dim idhistory As SqlInt32
                            ' A faktor of 0 is treated as 1 in every division and multiplication
                            ' below, to avoid dividing by zero.
                            _Faktor = ProcessNull.GetDecimal(drHD.Item("Faktor"))

                            ' Prices are brought down to the small unit by dividing by the faktor:
                            ' harga 12000 with faktor 12 gives hpr 1000. Note that hpr is taken
                            ' from the harga column, not from the row's hpr column.
                            hpr = ProcessNull.GetDecimal(drHD.Item("harga")) / CDbl(IIf(_Faktor = 0, 1, _Faktor))
                            hprppn = ProcessNull.GetDecimal(drHD.Item("hprppn")) / CDbl(IIf(_Faktor = 0, 1, _Faktor))
                            _hargaSatKcl = ProcessNull.GetDecimal(drHD.Item("hargaSatKcl")) / CDbl(IIf(_Faktor = 0, 1, _Faktor))

                            ' Quantity converts the other way: qtyMasuk 2 with faktor 12 gives
                            ' qtytrk 24 small units. Only qtyMasuk counts, so a row with qtyMasuk
                            ' 0 leaves the averaged prices at the stored stock values whenever the
                            ' balance is non-zero.
                            qtytrk = (ProcessNull.GetDecimal(drHD.Item("qtyMasuk"))) * CDbl(IIf(_Faktor = 0, 1, _Faktor))
                            skdBarang = ProcessNull.GetString(drHD.Item("kdBarang"))
                            ' counter is read as text and then converted with CInt, so a
                            ' non-numeric value throws and rolls the posting back.
                            idhistory = CInt(ProcessNull.GetString(drHD.Item("counter")))

                            'HargaDsrB
                            With objfaktor
                                ' faktoritem is the conversion factor for the item's big unit.
                                ' When no match is found it defaults to 1.
                                .KdBarang = skdBarang
                                .Satuanalt = satuanbesar
                                If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                                    faktoritem = .Faktor
                                Else
                                    faktoritem = 1
                                End If
                            End With

                            ' The base price can only rise here. A small-unit price above the
                            ' stored base replaces it, and a lower one leaves it unchanged; for
                            ' example, hargadsr 900 with hargaSatKcl 1000 becomes 1000.
                            If _hargaSatKcl.Value > _hargaDsr.Value Then
                                _hargaDsr = _hargaSatKcl
                            End If
                            ' The big-unit base price is the small-unit base times faktoritem,
                            ' with 0 treated as 1. For example, 1000 times 10 gives 10000.
                            _HargaDsrB = _hargaDsr.Value * CDbl(IIf(faktoritem.Value = 0, 1, faktoritem.Value))

                            'HargaAkhir/HargaStock
                            Dim A As Double
                            Dim b As Double
                            Dim C As Double
                            Dim D As Double

                            ' The weights (stock - qtytrk) and qtytrk sum to the balance read, so
                            ' the result is a weighted average of the stored stock price and the
                            ' new price. For example, balance 100, qtytrk 20, hargastock 5000 and
                            ' hpr 6000 give (80×5000 + 20×6000)/100 = 5200. A zero balance divides
                            ' by 1 instead of 0.
                            A = (_stock - qtytrk) * _HargaStock
                            b = qtytrk * hpr.Value
                            _HargaStock1 = (A + b) / CDec(IIf(_stock = 0, 1, _stock))

                            'HprppnStock
                            C = (_stock - qtytrk) * _HprppnStock
                            D = qtytrk * hprppn.Value
                            ' The same weighting is applied to the tax-inclusive price, using the
                            ' small-unit hprppn and the stored hprppn.
                            _HprppnStock1 = (C + D) / CDec(IIf(_stock = 0, 1, _stock))

                            ' The variable is reused for the inventory update; the select command
                            ' it held earlier has already been filled and is no longer needed.
                            cmdInsertHistory = New SqlCommand
                            With cmdInsertHistory
                                .CommandText = sbSpUpdateInventory.ToString
                                .CommandType = CommandType.StoredProcedure
                                .Connection = myConn
                                .Parameters.Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, skdBarang))
                                ' The stored last price goes in as @curhargalama and the
                                ' small-unit price as the new last price, alongside the base
                                ' prices and the averaged stock prices.
                                .Parameters.Add(New SqlParameter("@curhargalama", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargaAkh))
                                .Parameters.Add(New SqlParameter("@curhargaakh", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargaSatKcl))
                                .Parameters.Add(New SqlParameter("@curhargadsr", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargaDsr))
                                .Parameters.Add(New SqlParameter("@curhargadsrb", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _HargaDsrB))
                                .Parameters.Add(New SqlParameter("@curhargastock", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _HargaStock1))
                                .Parameters.Add(New SqlParameter("@curhprppn", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _HprppnStock1))
                                ' The receive date is the header's tglTransaksi captured at the
                                ' start of this header's iteration.
                                .Parameters.Add(New SqlParameter("@tgterima", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, New SqlDateTime(tgh)))
                                .Transaction = tx
                                .ExecuteNonQuery()
                            End With

                            Dim cmdUpdateStockHistory As New SqlCommand
                            With cmdUpdateStockHistory
                                .CommandText = sbSpInsertHistory.ToString
                                .CommandType = CommandType.StoredProcedure
                                .Connection = myConn
                                ' The history row, identified by its counter, gets the same
                                ' averaged prices and small-unit price that were just written to
                                ' inventory.
                                .Parameters.Add(New SqlParameter("@counter", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, idhistory))
                                .Parameters.Add(New SqlParameter("@curhpr", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _HargaStock1))
                                .Parameters.Add(New SqlParameter("@curhprppn", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _HprppnStock1))
                                .Parameters.Add(New SqlParameter("@curhargasatkcl", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(_hargaSatKcl.Value)))
                                .Transaction = tx
                                .ExecuteNonQuery()
                            End With

                            kk = kk + 1
                        Loop
                    End If

                    j = j + 1
                Loop
            End If

            ' Commit happens only after every header and history row has been processed; an
            ' exception anywhere earlier leaves none of these writes in place.
            tx.Commit()

        Catch ex As Exception
            ' Any failure after the transaction began is rolled back and published. It is then
            ' rethrown to the caller.
            tx.Rollback()
            ExceptionManager.Publish(ex)
            Throw
        Finally
            ' Runs on both success and failure, releasing the transaction and closing the
            ' connection opened above.
            tx.Dispose()
            tx = Nothing
            myConn.Close()
        End Try
    End Sub

End Class
End Namespace
