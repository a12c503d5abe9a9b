' Posts one goods receipt, identified by the _noTransaksi field, as a single SQL Server
' transaction. Staged receipt lines are read first. For each line, the code checks its unit
' factor, accumulates expiry quantities, inserts a history row, and then recomputes inventory
' prices for every history row linked to that insert's counter. Non-stock lines then refresh
' inventory prices without averaging, and the receipt is marked posted. Supplier discounts are
' then raised or created, and the receipt header is updated. Every command is enlisted in the one
' transaction, so the receipt is either fully posted or left untouched.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Text
Imports DRAVANIX.MEDINFRASLic

Imports DRAVANIX.Common
Imports DRAVANIX.Common.BusinessRules
Namespace BussinessRules
Partial Public Class History

    Inherits BRInteractionBase

#Region "Penerimaan"
    ''' <summary>
    ''' Takes no arguments and returns nothing; it reads the class fields _noTransaksi and _updater
    ''' and reports failure only by throwing. The phases run in a fixed order: staged lines, then
    ''' non-stock lines, then the posting update, then supplier discounts, then the header update. A
    ''' later phase can depend on rows written by an earlier one inside the same transaction, so
    ''' moving a phase can change what it reads. Any exception undoes every phase, because the
    ''' commit is the last statement in the Try block.
    ''' </summary>
    Private Sub postingPenerimaan()

        ' The connection is created and owned here. It is opened once before the transaction
        ' begins and closed in the Finally block. Every command below runs on this one connection,
        ' which is what lets them share a single transaction.
        Dim myConnection As New SqlClient.SqlConnection(HisConfiguration.ConnectionString)
        Dim SQLHistory As New StringBuilder
        Dim SQLDetail As New StringBuilder
        Dim SQLNoneStock As New StringBuilder
        Dim SQLUpdateSaldo As New StringBuilder
        Dim SQLUpdateHistory As New StringBuilder
        Dim SQLNoneStock1 As New StringBuilder
        Dim SQLUpdatePosting As New StringBuilder
        Dim SQLUpdateDiskonInventory As New StringBuilder
        Dim SQLPenerimaanBarangDetailSelect As New StringBuilder
        Dim SQLDiskonSupplierInsert As New StringBuilder
        Dim SQLDiskonSupplierUpdate As New StringBuilder
        Dim SQLPenerimaanBarangNonItem As New StringBuilder
        ' These three select commands are built once and then filled once each. Every other
        ' command is created fresh inside its loop iteration, so parameters never carry over from
        ' one row to the next.
        Dim SelectCmd As New SqlClient.SqlCommand
        Dim SelectTerimaNonStockCmd As New SqlClient.SqlCommand
        Dim SelectDiskonCmd As New SqlClient.SqlCommand

        ' Each StringBuilder holds only a stored procedure name and is read back through ToString
        ' as CommandText. This procedure inserts one history row per staged line and returns the
        ' new row's counter in its @icounter output parameter, which drives the per-counter
        ' recalculation.
        With SQLUpdateHistory

            .Append("spfm_History_Penerimaan_InsertHistory")

        End With

        ' This select fills the table for the main loop, which has one iteration per staged
        ' receipt line of _noTransaksi.
        With SQLHistory

            .Append("spfm_History_SelectPenerimaanTmp")

        End With

        ' This select is called with the counter returned by the history insert. It returns the
        ' history rows whose prices are recalculated in the inner loop.
        With SQLDetail

            .Append("spfm_History_SelectPenerimaanByCounter")

        End With
        ' This select fills the table for the second loop, which runs after the main loop whether
        ' or not the main loop found any rows.
        With SQLNoneStock

            .Append("spfm_History_SelectPenerimaanNonStock")

        End With
        ' This is the default inventory price update. It is used in both loops when the
        ' "updatepbf" setting is not "1", and in the main loop only when "priceinc" is also not
        ' "0".
        With SQLUpdateSaldo

            .Append("spfm_History_UpdateInventory")

        End With

        ' Used in the inner loop to write the recalculated stock price, the price with tax and the
        ' small-unit price back onto the history row, matched by its counter.
        With SQLNoneStock1

            .Append("spfm_History_UpdateHistory")

        End With

        ' Run twice with the same @noterima value: once after the non-stock loop, and again after
        ' the supplier discount loop.
        With SQLUpdatePosting

            .Append("spfm_History_UpdatePenerimaanPosting")

        End With

        ' Called once for each staged line with that line's item code and discount value.
        With SQLUpdateDiskonInventory
            .Append("spfm_History_UpdateDiskonInventory")
        End With

        ' The insert and update procedures below are mutually exclusive for each item and supplier
        ' pair. The choice depends on whether spfm_DiskonSupplier_SelectOne returns a row.
        With SQLDiskonSupplierInsert
            .Append("spfm_DiskonSupplier_Insert")
        End With

        With SQLDiskonSupplierUpdate
            .Append("spfm_DiskonSupplier_Update")
        End With

        ' Supplies the item, supplier and discount rows for the supplier discount loop near the
        ' end of the method.
        With SQLPenerimaanBarangDetailSelect
            .Append("spfm_History_SelectForDiskonSupplier")
        End With

        ' The last write before the commit. It takes only the receipt number as @snoterima.
        With SQLPenerimaanBarangNonItem
            .Append("spfm_PenerimaaanBarangUpdatePosting")
        End With


        ' The three select commands take the same receipt number as NVarChar(15). SourceColumn is
        ' empty and the commands are only used for Fill, so DataRowVersion.Proposed has no effect
        ' on the value sent.
        With SelectTerimaNonStockCmd
            .CommandText = SQLNoneStock.ToString
            .CommandType = CommandType.StoredProcedure
            .Connection = myConnection
            .Parameters.Add(New SqlClient.SqlParameter("@snoTransaksi", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, _
                  0, 0, "", DataRowVersion.Proposed, _noTransaksi))
        End With

        With SelectCmd
            .CommandText = SQLHistory.ToString
            .CommandType = CommandType.StoredProcedure
            .Connection = myConnection
            .Parameters.Add(New SqlClient.SqlParameter("@snoTransaksi", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, _
                   0, 0, "", DataRowVersion.Proposed, _noTransaksi))
        End With


        With SelectDiskonCmd
            .CommandText = SQLPenerimaanBarangDetailSelect.ToString
            .CommandType = CommandType.StoredProcedure
            .Connection = myConnection
            .Parameters.Add(New SqlClient.SqlParameter("@snoTransaksi", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, _
                   0, 0, "", DataRowVersion.Proposed, _noTransaksi))
        End With

        ' Plain in-memory tables. Each one is filled once and then read only through Select(),
        ' which returns its rows as an array.
        Dim TerimaTable As New DataTable("terimaTmp")
        Dim TerimaNonStockTable As New DataTable("terimaNonStock")
        Dim DiskonTable As New DataTable("DiskonSupplier")

        ' Fill leaves a connection open if it was already open. So these adapters reuse the open,
        ' transacted connection and do not open or close their own.
        Dim terimaDA As New SqlClient.SqlDataAdapter(SelectCmd)
        Dim terimaNonStockDA As New SqlClient.SqlDataAdapter(SelectTerimaNonStockCmd)
        Dim DiskonDA As New SqlClient.SqlDataAdapter(SelectDiskonCmd)

        ' The connection must be open before BeginTransaction. The transaction holds every write
        ' until the single Commit at the end of the Try block.
        myConnection.Open()
        Dim Transaction As SqlClient.SqlTransaction = myConnection.BeginTransaction
        ' SqlClient refuses to run a command on a connection with a pending local transaction
        ' unless the command's Transaction property is set. This is why every command in the
        ' method is given Transaction before it executes.
        SelectCmd.Transaction = Transaction
        SelectTerimaNonStockCmd.Transaction = Transaction
        SelectDiskonCmd.Transaction = Transaction
        Try

            Dim detailrow As DataRow

            ' This first read happens inside the transaction, so it sees any rows locked or
            ' changed by this same transaction.
            terimaDA.Fill(TerimaTable)

            Dim rowTerima() As DataRow = TerimaTable.Select()
            ' With no staged lines, control skips straight to the non-stock phase. The posting and
            ' discount steps still run.
            If rowTerima.Length > 0 Then

                ' These locals are declared once, outside the loop, and reassigned on each row. c
                ' carries the counter returned by the history insert into the select that follows
                ' it in the same iteration.
                Dim noTransaksi, kdBarang, kdGudang, kdLokasi, expired, kdSupplier As String
                Dim tglTransaksi As DateTime
                Dim jenis As Double
                Dim faktor, QtyMasuk, QtyKeluar As Double
                Dim dalupdate1 As DateTime
                Dim updater As String
                Dim i As Integer
                Dim c As Integer
                Dim diskonpc As Double
                Dim hargaBsr As Decimal
                Dim bonus As Boolean

                ' The index runs from 1 to Length and reads element i - 1. An empty array gives
                ' zero iterations.
                For i = 1 To rowTerima.Length
                    detailrow = rowTerima(i - 1)

                    ' These columns are assigned by direct conversion rather than through
                    ' ProcessNull. A DBNull in any of them raises an InvalidCastException, which
                    ' rolls back the whole receipt.
                    tglTransaksi = detailrow("tglTransaksi")
                    kdSupplier = detailrow("kdsupplier")
                    kdGudang = detailrow("kdgudang")
                    kdLokasi = detailrow("kdlokasi")
                    kdBarang = detailrow("kdbarang")
                    jenis = detailrow("jenis")
                    expired = detailrow("expired")
                    QtyKeluar = detailrow("qtyKeluar")
                    QtyMasuk = detailrow("qtyMasuk")
                    ' faktor converts a line's quantities into small units for the expiry totals.
                    ' For example, 3 received at factor 10 adds 30.
                    faktor = ProcessNull.GetDouble(detailrow("faktor"))
                    ' One timestamp is taken per row and sent as @Lupdate1 to the expiry insert or
                    ' update. updater, trimmed from _updater.Value, goes with it as @Updater.
                    dalupdate1 = Date.Now
                    updater = Trim(_updater.Value)
                    noTransaksi = ProcessNull.GetString(detailrow("noTransaksi"))

                    ' bonus does more than mark the row: when it is True, the inner loop keeps the
                    ' existing average prices instead of blending in this line's price.
                    diskonpc = ProcessNull.GetDouble(detailrow("diskonpc"))
                    bonus = ProcessNull.GetBoolean(detailrow("bonus"))

                    'FM 451-Begin
                    If (IsFaktorSame_TR_F(noTransaksi.Trim, kdBarang.Trim) = False) Then
                        ' The unit check runs for each row before that row writes anything. On
                        ' failure, the exception goes to the Catch block, which rolls back the
                        ' transaction. History and expiry rows already written for earlier lines
                        ' of this receipt are therefore rolled back and nothing is posted. The
                        ' Catch block publishes the message and passes the exception to the caller.
                        Throw New Exception("Faktor untuk Kode Item: " & kdBarang.Trim & " tidak sesuai dengan Konversi Satuan; data tidak bisa di posting")
                    End If
                    'FM 451-End

                    If Len(Trim(expired)) > 0 Then
                        ' The expiry branch runs only when the trimmed expiry text is non-empty.
                        ' It looks up the existing row for this warehouse, location, item and
                        ' expiry value, and either adds to it or creates it. Either way, the
                        ' result is running totals in small units.
                        Dim HistoryExpiredCmd As New SqlClient.SqlCommand

                        With HistoryExpiredCmd
                            .CommandText = "spfm_HistoryExpired_SelectOne"
                            .CommandType = CommandType.StoredProcedure
                            .Transaction = Transaction
                            .Connection = myConnection
                            .Parameters.Add(New SqlClient.SqlParameter("@kdGudang", SqlDbType.Char, 5, ParameterDirection.Input, False, _
                             0, 0, "", DataRowVersion.Proposed, kdGudang))
                            .Parameters.Add(New SqlClient.SqlParameter("@kdLokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, _
                             0, 0, "", DataRowVersion.Proposed, kdLokasi))
                            .Parameters.Add(New SqlClient.SqlParameter("@kdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, _
                             0, 0, "", DataRowVersion.Proposed, kdBarang))
                            .Parameters.Add(New SqlClient.SqlParameter("@expired", SqlDbType.Char, 8, ParameterDirection.Input, False, _
                             0, 0, "", DataRowVersion.Proposed, expired))

                        End With

                        Dim HistoryExpiredDA As New SqlClient.SqlDataAdapter(HistoryExpiredCmd)
                        Dim HistoryExpiredTable As New DataTable

                        HistoryExpiredDA.Fill(HistoryExpiredTable)

                        ' An existing row is accumulated. For example, stored qtymasuk 50 and
                        ' qtykeluar 5, with this line's QtyMasuk 2, QtyKeluar 0 and faktor 10,
                        ' give totals of 70 and 5.
                        If HistoryExpiredTable.Rows.Count > 0 Then
                            Dim QtyMasukExp As Double = HistoryExpiredTable.Rows(0).Item("qtymasuk")
                            Dim QtyKeluarExp As Double = HistoryExpiredTable.Rows(0).Item("qtykeluar")

                            Dim ttQtyMasuk As Double = QtyMasukExp + QtyMasuk * faktor
                            Dim ttQtyKeluar As Double = QtyKeluarExp + QtyKeluar * faktor

                            Dim UpdateExpired As New SqlClient.SqlCommand

                            With UpdateExpired
                                .CommandText = "spfm_HistoryExpired_Update"
                                .CommandType = CommandType.StoredProcedure
                                .Transaction = Transaction
                                .Connection = myConnection
                                .Parameters.Add(New SqlClient.SqlParameter("@KdGudang", SqlDbType.Char, 5, ParameterDirection.Input, False, _
                                 0, 0, "", DataRowVersion.Proposed, Trim(kdGudang)))
                                .Parameters.Add(New SqlClient.SqlParameter("@KdLokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, _
                                 0, 0, "", DataRowVersion.Proposed, Trim(kdLokasi)))
                                .Parameters.Add(New SqlClient.SqlParameter("@KdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, _
                                 0, 0, "", DataRowVersion.Proposed, Trim(kdBarang)))
                                .Parameters.Add(New SqlClient.SqlParameter("@Expired", SqlDbType.Char, 8, ParameterDirection.Input, False, _
                                 0, 0, "", DataRowVersion.Proposed, Trim(expired)))
                                .Parameters.Add(New SqlClient.SqlParameter("@QtyMasuk", SqlDbType.Float, 8, ParameterDirection.Input, False, _
                                 0, 0, "", DataRowVersion.Proposed, ttQtyMasuk))
                                .Parameters.Add(New SqlClient.SqlParameter("@QtyKeluar", SqlDbType.Float, 8, ParameterDirection.Input, False, _
                                 0, 0, "", DataRowVersion.Proposed, ttQtyKeluar))
                                .Parameters.Add(New SqlClient.SqlParameter("@Lupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, _
                                 0, 0, "", DataRowVersion.Proposed, dalupdate1))
                                .Parameters.Add(New SqlClient.SqlParameter("@Updater", SqlDbType.Char, 10, ParameterDirection.Input, False, _
                                 0, 0, "", DataRowVersion.Proposed, Trim(updater)))
                                .ExecuteNonQuery()

                            End With

                        Else

                            ' With no existing row, the first totals are simply this line's
                            ' quantities times faktor. A faktor of 0 therefore records 0 here;
                            ' this step does not replace 0 with 1 as the later price steps do.
                            Dim ttQtyMasuk As Double = QtyMasuk * faktor
                            Dim ttQtyKeluar As Double = QtyKeluar * faktor

                            Dim InsertExpired As New SqlClient.SqlCommand

                            With InsertExpired
                                .CommandText = "spfm_HistoryExpired_Insert"
                                .CommandType = CommandType.StoredProcedure
                                .Transaction = Transaction
                                .Connection = myConnection
                                .Parameters.Add(New SqlClient.SqlParameter("@KdGudang", SqlDbType.Char, 5, ParameterDirection.Input, False, _
                                 0, 0, "", DataRowVersion.Proposed, Trim(kdGudang)))
                                .Parameters.Add(New SqlClient.SqlParameter("@KdLokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, _
                                 0, 0, "", DataRowVersion.Proposed, Trim(kdLokasi)))
                                .Parameters.Add(New SqlClient.SqlParameter("@KdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, _
                                 0, 0, "", DataRowVersion.Proposed, Trim(kdBarang)))
                                .Parameters.Add(New SqlClient.SqlParameter("@Expired", SqlDbType.Char, 8, ParameterDirection.Input, False, _
                                 0, 0, "", DataRowVersion.Proposed, Trim(expired)))
                                .Parameters.Add(New SqlClient.SqlParameter("@QtyMasuk", SqlDbType.Float, 8, ParameterDirection.Input, False, _
                                 0, 0, "", DataRowVersion.Proposed, ttQtyMasuk))
                                .Parameters.Add(New SqlClient.SqlParameter("@QtyKeluar", SqlDbType.Float, 8, ParameterDirection.Input, False, _
                                 0, 0, "", DataRowVersion.Proposed, ttQtyKeluar))
                                .Parameters.Add(New SqlClient.SqlParameter("@Lupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, _
                                 0, 0, "", DataRowVersion.Proposed, dalupdate1))
                                .Parameters.Add(New SqlClient.SqlParameter("@Updater", SqlDbType.Char, 10, ParameterDirection.Input, False, _
                                 0, 0, "", DataRowVersion.Proposed, Trim(updater)))
                                .ExecuteNonQuery()

                            End With

                        End If


                    End If

                    ' Inserts one history row per staged line. Every value comes straight from
                    ' detailrow: updater is the row's own updater column, not _updater. The insert
                    ' has to run before the per-counter select below, because that select looks up
                    ' rows by the counter this insert returns.
                    Dim HistoryCmd As New SqlClient.SqlCommand
                    With HistoryCmd
                        .CommandText = SQLUpdateHistory.ToString
                        .CommandType = CommandType.StoredProcedure
                        .Transaction = Transaction
                        .Connection = myConnection
                        .Parameters.Add(New SqlClient.SqlParameter("@kdTransaksi_i", SqlDbType.Char, 5, ParameterDirection.Input, False, _
                                  0, 0, "", DataRowVersion.Proposed, detailrow("kdTransaksi")))
                        .Parameters.Add(New SqlClient.SqlParameter("@noTransaksi_i", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, _
                                0, 0, "", DataRowVersion.Proposed, ProcessNull.GetString(detailrow("noTransaksi"))))
                        .Parameters.Add(New SqlClient.SqlParameter("@tglTransaksi_i", SqlDbType.DateTime, 8, ParameterDirection.Input, False, _
                               23, 3, "", DataRowVersion.Proposed, detailrow("tglTransaksi")))
                        .Parameters.Add(New SqlClient.SqlParameter("@kdGudang_i", SqlDbType.Char, 5, ParameterDirection.Input, False, _
                                  0, 0, "", DataRowVersion.Proposed, detailrow("kdgudang")))
                        .Parameters.Add(New SqlClient.SqlParameter("@kdLokasi_i", SqlDbType.Char, 5, ParameterDirection.Input, False, _
                               0, 0, "", DataRowVersion.Proposed, detailrow("kdlokasi")))
                        .Parameters.Add(New SqlClient.SqlParameter("@satuan_i", SqlDbType.Char, 10, ParameterDirection.Input, False, _
                               0, 0, "", DataRowVersion.Proposed, detailrow("satuan")))
                        .Parameters.Add(New SqlClient.SqlParameter("@satuanAlt_i", SqlDbType.Char, 10, ParameterDirection.Input, False, _
                               0, 0, "", DataRowVersion.Proposed, detailrow("satuankc")))
                        .Parameters.Add(New SqlClient.SqlParameter("@kdBarang_i", SqlDbType.Char, 10, ParameterDirection.Input, False, _
                              0, 0, "", DataRowVersion.Proposed, detailrow("kdBarang")))
                        .Parameters.Add(New SqlClient.SqlParameter("@qtyMasuk_i", SqlDbType.Float, 8, ParameterDirection.Input, False, _
                               38, 0, "", DataRowVersion.Proposed, detailrow("qtyMasuk")))
                        .Parameters.Add(New SqlClient.SqlParameter("@qtyKeluar_i", SqlDbType.Float, 8, ParameterDirection.Input, False, _
                               38, 0, "", DataRowVersion.Proposed, detailrow("qtyKeluar")))
                        .Parameters.Add(New SqlClient.SqlParameter("@faktor_i", SqlDbType.Float, 8, ParameterDirection.Input, False, _
                               38, 0, "", DataRowVersion.Proposed, ProcessNull.GetDouble(detailrow("faktor"))))
                        .Parameters.Add(New SqlClient.SqlParameter("@hpr_i", SqlDbType.Money, 8, ParameterDirection.Input, False, _
                               19, 4, "", DataRowVersion.Proposed, ProcessNull.GetDecimal(detailrow("hpr"))))
                        .Parameters.Add(New SqlClient.SqlParameter("@hprppn_i", SqlDbType.Money, 8, ParameterDirection.Input, False, _
                               19, 4, "", DataRowVersion.Proposed, ProcessNull.GetDecimal(detailrow("hprppn"))))
                        .Parameters.Add(New SqlClient.SqlParameter("@harga_i", SqlDbType.Money, 8, ParameterDirection.Input, False, _
                               19, 4, "", DataRowVersion.Proposed, ProcessNull.GetDecimal(detailrow("harga"))))
                        .Parameters.Add(New SqlClient.SqlParameter("@hargaSatKcl_i", SqlDbType.Money, 8, ParameterDirection.Input, False, _
                               19, 4, "", DataRowVersion.Proposed, ProcessNull.GetDecimal(detailrow("hargaSatKcl"))))
                        .Parameters.Add(New SqlClient.SqlParameter("@Keterangan_i", SqlDbType.NVarChar, 255, ParameterDirection.Input, True, _
                               0, 0, "", DataRowVersion.Proposed, ProcessNull.GetString(detailrow("Keterangan"))))
                        .Parameters.Add(New SqlClient.SqlParameter("@NoBatch_i", SqlDbType.NVarChar, 255, ParameterDirection.Input, True, _
                               0, 0, "", DataRowVersion.Proposed, ProcessNull.GetString(detailrow("NoBatch"))))
                        .Parameters.Add(New SqlClient.SqlParameter("@updater_i", SqlDbType.Char, 10, ParameterDirection.Input, False, _
                              0, 0, "", DataRowVersion.Proposed, ProcessNull.GetString(detailrow("updater"))))
                        ' An Output parameter ignores the value it is given. Passing c here only
                        ' sets the parameter's type and size; the new counter is read back after
                        ' the call.
                        .Parameters.Add(New SqlClient.SqlParameter("@icounter", SqlDbType.BigInt, 8, ParameterDirection.Output, True, _
                                 19, 0, "", DataRowVersion.Proposed, c))
                        .ExecuteNonQuery()

                        ' The value arrives only after ExecuteNonQuery. It is stored in c so the
                        ' history select in this same iteration finds the rows tied to this
                        ' insert.
                        c = .Parameters("@icounter").Value

                    End With

                    ' Runs for every staged line, even when diskonpc is zero. It uses the
                    ' name-and-value overload of Parameters.Add, so SqlClient infers the parameter
                    ' types from the String and Double values.
                    Dim InsertDiskonCmd As New SqlClient.SqlCommand
                    With InsertDiskonCmd
                        .CommandText = SQLUpdateDiskonInventory.ToString
                        .CommandType = CommandType.StoredProcedure
                        .Transaction = Transaction
                        .Connection = myConnection
                        .Parameters.Add("@kdbarang", kdBarang)
                        .Parameters.Add("@diskon", diskonpc)
                        .ExecuteNonQuery()
                    End With

                    ' Loads the history rows for counter c. The inner loop recalculates prices
                    ' once for each row returned and does nothing if none come back.
                    Dim SelectHistoryCmd As New SqlClient.SqlCommand
                    Dim historyTable As New DataTable("history")
                    With SelectHistoryCmd
                        .CommandText = SQLDetail.ToString
                        .CommandType = CommandType.StoredProcedure
                        .Transaction = Transaction
                        .Connection = myConnection
                        .Parameters.Add(New SqlClient.SqlParameter("@icounter", SqlDbType.BigInt, 8, ParameterDirection.Input, True, _
                               19, 0, "", DataRowVersion.Proposed, c))

                    End With
                    Dim historyDA As New SqlClient.SqlDataAdapter(SelectHistoryCmd)
                    historyDA.Fill(historyTable)
                    Dim rowTerima1() As DataRow = historyTable.Select
                    Dim ii As Integer
                    ' Everything inside this inner loop works in small units: prices are divided
                    ' by the row's factor and quantities are multiplied by it.
                    For ii = 1 To rowTerima1.Length

                        Dim detail1 As DataRow = rowTerima1(ii - 1)
                        Dim counter As Integer

                        ' Current stock figures for the item are read inside the transaction,
                        ' after this line's history row was inserted. They supply the last price,
                        ' balance, average stock price, average price with tax, base price and
                        ' large-unit code.
                        Dim FaktorBesarCmd As New SqlClient.SqlCommand

                        With FaktorBesarCmd
                            .CommandText = "spfm_SaldoInventory"
                            .CommandType = CommandType.StoredProcedure
                            .Connection = myConnection
                            .Transaction = Transaction
                            .Parameters.Add(New SqlClient.SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, _
                                    False, 0, 0, "", DataRowVersion.Proposed, ProcessNull.GetString(detail1("kdBarang"))))
                        End With

                        Dim FaktorBesarDA As New SqlClient.SqlDataAdapter(FaktorBesarCmd)
                        Dim FaktorBesarTable As New DataTable


                        FaktorBesarDA.Fill(FaktorBesarTable)
                        Dim saldoHargaRata, saldoHprPpnRata As Decimal
                        Dim saldo As Double
                        Dim faktorSaldo As Double
                        Dim hargaBsrDR As Decimal
                        Dim satuanBS As String

                        Dim objFaktor As New faktor

                        ' Only the first returned row is read. The values feed the average-price
                        ' formulas and the unit factor lookup below.
                        If FaktorBesarTable.Rows.Count > 0 Then
                            hargaBsr = ProcessNull.GetDecimal(FaktorBesarTable.Rows(0).Item("hargaakh"))
                            saldo = ProcessNull.GetDouble(FaktorBesarTable.Rows(0).Item("saldo"))
                            saldoHargaRata = ProcessNull.GetDecimal(FaktorBesarTable.Rows(0).Item("hargastock"))
                            saldoHprPpnRata = ProcessNull.GetDecimal(FaktorBesarTable.Rows(0).Item("hprppn"))
                            hargaBsrDR = ProcessNull.GetDecimal(FaktorBesarTable.Rows(0).Item("hargadsr"))
                            satuanBS = ProcessNull.GetString(FaktorBesarTable.Rows(0).Item("satuanbs"))

                        End If

                        ' A factor of 0 is treated as 1 in every division and multiplication. For
                        ' example, a factor of 10, a harga of 50000 and a qtyMasuk of 3 give
                        ' harga_ = 5000 and qty_ = 30.
                        Dim Faktor_ As Double = ProcessNull.GetDecimal(detail1("Faktor"))
                        Dim harga_ As Decimal = ProcessNull.GetDecimal(detail1("harga")) / IIf(Faktor_ = 0, 1, Faktor_)
                        Dim hprppn_ As Decimal = ProcessNull.GetDecimal(detail1("hprppn")) / IIf(Faktor_ = 0, 1, Faktor_)
                        Dim hargakc_ As Decimal = ProcessNull.GetDecimal(detail1("hargaSatKcl")) / IIf(Faktor_ = 0, 1, Faktor_)
                        Dim qty_ As Double = ProcessNull.GetDecimal(detail1("qtyMasuk")) * IIf(Faktor_ = 0, 1, Faktor_)
                        ' kdBarang is overwritten with the history row's item code. That value is
                        ' what the inventory update procedures receive from here on.
                        kdBarang = ProcessNull.GetString(detail1("kdBarang"))
                        ' counter identifies the history row that is updated at the end of this
                        ' iteration.
                        counter = ProcessNull.GetString(detail1("counter"))

                        ' Looks up the factor between the item and its large unit from the stock
                        ' query. When SelectOne returns no rows, the factor defaults to 1, so the
                        ' large-unit price below equals the small-unit base price.
                        With objFaktor
                            .KdBarang = kdBarang
                            .Satuanalt = satuanBS
                            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                                faktorSaldo = objFaktor.Faktor
                            Else
                                faktorSaldo = 1
                            End If
                        End With

                        ' The base price only rises on receipt. For example, a stored 4800 and an
                        ' incoming 5000 give 5000, while an incoming 4500 leaves 4800.
                        If hargakc_ > hargaBsrDR Then
                            hargaBsrDR = hargakc_
                        End If
                        ' Converts the small-unit base price to the large unit. For example, 5000
                        ' times a factor of 12 gives 60000; a factor of 0 is treated as 1.
                        Dim harga_Akhsd As Decimal = CDbl(hargaBsrDR) * IIf(faktorSaldo = 0, 1, faktorSaldo)
                        ' The formula treats saldo as the balance that already includes qty_, so
                        ' saldo - qty_ is the stock held before this receipt. For example, saldo
                        ' 100, qty_ 40, old average 1000 and new price 1300 give 60000 plus 52000,
                        ' divided by 100, which is 1120.
                        Dim invStock1 As Decimal = (saldo - qty_) * saldoHargaRata
                        Dim inStock2 As Decimal = qty_ * CDbl(harga_)
                        Dim inStock3 As Decimal

                        ' A bonus line keeps the previous average unchanged. A balance of 0
                        ' divides by 1 instead, which avoids a divide-by-zero.
                        If bonus Then
                            inStock3 = saldoHargaRata
                        Else
                            inStock3 = (invStock1 + inStock2) / CDbl(IIf(saldo = 0, 1, saldo))
                        End If

                        ' Same weighted average as above, applied to the price including tax, with
                        ' the same bonus and zero-balance rules.
                        Dim invStock4 As Decimal = (saldo - qty_) * saldoHprPpnRata
                        Dim inStock5 As Decimal = qty_ * CDbl(hprppn_)
                        Dim inStock6 As Decimal

                        If bonus Then
                            inStock6 = saldoHprPpnRata
                        Else
                            inStock6 = (invStock4 + inStock5) / CDbl(IIf(saldo = 0, 1, saldo))
                        End If


                        ' Settings are re-read on every history row. When "priceinc" is "0", the
                        ' procedures called receive no base-price arguments (@curhargadsr or
                        ' @curhargadsrb), only the last, new, stock and tax-inclusive prices.
                        If Methods.GetSettingParameter("priceinc", HisConfiguration.AppId) = "0" Then

                            ' When "updatepbf" is "1", the supplier code is also passed as
                            ' @kdsupplier2. This is the only difference from the branch below it.
                            If Methods.GetSettingParameter("updatepbf", HisConfiguration.AppId) = "1" Then

                                Dim updPBF As New SqlClient.SqlCommand

                                With updPBF
                                    .CommandText = "spfm_History_UpdateInventoryNotHargaDsrWithPBF"
                                    .CommandType = CommandType.StoredProcedure
                                    .Connection = myConnection
                                    .Parameters.Add(New SqlClient.SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, _
                                             0, 0, "", DataRowVersion.Proposed, kdBarang))
                                    .Parameters.Add(New SqlClient.SqlParameter("@curhargalama", SqlDbType.Money, 8, ParameterDirection.Input, False, _
                                              19, 4, "", DataRowVersion.Proposed, hargaBsr))
                                    .Parameters.Add(New SqlClient.SqlParameter("@curhargaakh", SqlDbType.Money, 8, ParameterDirection.Input, False, _
                                              19, 4, "", DataRowVersion.Proposed, hargakc_))
                                    .Parameters.Add(New SqlClient.SqlParameter("@curhargastock", SqlDbType.Money, 8, ParameterDirection.Input, False, _
                                              19, 4, "", DataRowVersion.Proposed, inStock3))
                                    .Parameters.Add(New SqlClient.SqlParameter("@curhprppn", SqlDbType.Money, 8, ParameterDirection.Input, False, _
                                              19, 4, "", DataRowVersion.Proposed, inStock6))
                                    .Parameters.Add(New SqlClient.SqlParameter("@kdsupplier2", SqlDbType.Char, 10, ParameterDirection.Input, False, _
                                             0, 0, "", DataRowVersion.Proposed, kdSupplier))
                                    .Parameters.Add(New SqlClient.SqlParameter("@tgterima", SqlDbType.DateTime, 8, ParameterDirection.Input, False, _
                                            23, 3, "", DataRowVersion.Proposed, tglTransaksi))
                                    .Transaction = Transaction
                                    .ExecuteNonQuery()

                                End With

                            Else

                                ' Same call as the branch above without @kdsupplier2. Used when
                                ' "priceinc" is "0" and "updatepbf" is not "1".
                                Dim Inventory As New SqlClient.SqlCommand

                                With Inventory
                                    .CommandText = "spfm_History_UpdateInventoryNotHargaDsr"
                                    .CommandType = CommandType.StoredProcedure
                                    .Connection = myConnection
                                    .Parameters.Add(New SqlClient.SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, _
                                             0, 0, "", DataRowVersion.Proposed, kdBarang))
                                    .Parameters.Add(New SqlClient.SqlParameter("@curhargalama", SqlDbType.Money, 8, ParameterDirection.Input, False, _
                                              19, 4, "", DataRowVersion.Proposed, hargaBsr))
                                    .Parameters.Add(New SqlClient.SqlParameter("@curhargaakh", SqlDbType.Money, 8, ParameterDirection.Input, False, _
                                              19, 4, "", DataRowVersion.Proposed, hargakc_))
                                    .Parameters.Add(New SqlClient.SqlParameter("@curhargastock", SqlDbType.Money, 8, ParameterDirection.Input, False, _
                                              19, 4, "", DataRowVersion.Proposed, inStock3))
                                    .Parameters.Add(New SqlClient.SqlParameter("@curhprppn", SqlDbType.Money, 8, ParameterDirection.Input, False, _
                                              19, 4, "", DataRowVersion.Proposed, inStock6))
                                    .Parameters.Add(New SqlClient.SqlParameter("@tgterima", SqlDbType.DateTime, 8, ParameterDirection.Input, False, _
                                            23, 3, "", DataRowVersion.Proposed, tglTransaksi))
                                    .Transaction = Transaction
                                    .ExecuteNonQuery()

                                End With

                            End If

                        Else

                            ' When "priceinc" is not "0", the new base price and its large-unit
                            ' equivalent (@curhargadsr, @curhargadsrb) are sent as well.
                            ' "updatepbf" again decides whether the supplier code is included.
                            If Methods.GetSettingParameter("updatepbf", HisConfiguration.AppId) = "1" Then

                                Dim updateInventory As New SqlClient.SqlCommand
                                With updateInventory
                                    .CommandText = "spfm_History_UpdateInventoryWithPBF"
                                    .CommandType = CommandType.StoredProcedure
                                    .Connection = myConnection
                                    .Parameters.Add(New SqlClient.SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, _
                                 0, 0, "", DataRowVersion.Proposed, kdBarang))
                                    .Parameters.Add(New SqlClient.SqlParameter("@curhargalama", SqlDbType.Money, 8, ParameterDirection.Input, False, _
                                 19, 4, "", DataRowVersion.Proposed, hargaBsr))
                                    .Parameters.Add(New SqlClient.SqlParameter("@curhargaakh", SqlDbType.Money, 8, ParameterDirection.Input, False, _
                                 19, 4, "", DataRowVersion.Proposed, hargakc_))
                                    .Parameters.Add(New SqlClient.SqlParameter("@curhargadsr", SqlDbType.Money, 8, ParameterDirection.Input, False, _
                                 19, 4, "", DataRowVersion.Proposed, hargaBsrDR))
                                    .Parameters.Add(New SqlClient.SqlParameter("@curhargadsrb", SqlDbType.Money, 8, ParameterDirection.Input, False, _
                                 19, 4, "", DataRowVersion.Proposed, harga_Akhsd))
                                    .Parameters.Add(New SqlClient.SqlParameter("@curhargastock", SqlDbType.Money, 8, ParameterDirection.Input, False, _
                                 19, 4, "", DataRowVersion.Proposed, inStock3))
                                    .Parameters.Add(New SqlClient.SqlParameter("@curhprppn", SqlDbType.Money, 8, ParameterDirection.Input, False, _
                                 19, 4, "", DataRowVersion.Proposed, inStock6))
                                    .Parameters.Add(New SqlClient.SqlParameter("@kdsupplier2", SqlDbType.Char, 10, ParameterDirection.Input, False, _
                                 0, 0, "", DataRowVersion.Proposed, kdSupplier))
                                    .Parameters.Add(New SqlClient.SqlParameter("@tgterima", SqlDbType.DateTime, 8, ParameterDirection.Input, False, _
                               23, 3, "", DataRowVersion.Proposed, tglTransaksi))
                                    .Transaction = Transaction
                                    .ExecuteNonQuery()

                                End With
                            Else

                                ' The default inventory update. It sends the same prices as the
                                ' supplier branch above, but without @kdsupplier2.
                                Dim updateInventory As New SqlClient.SqlCommand
                                With updateInventory
                                    .CommandText = SQLUpdateSaldo.ToString
                                    .CommandType = CommandType.StoredProcedure
                                    .Connection = myConnection
                                    .Parameters.Add(New SqlClient.SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, _
                             0, 0, "", DataRowVersion.Proposed, kdBarang))
                                    .Parameters.Add(New SqlClient.SqlParameter("@curhargalama", SqlDbType.Money, 8, ParameterDirection.Input, False, _
                                 19, 4, "", DataRowVersion.Proposed, hargaBsr))
                                    .Parameters.Add(New SqlClient.SqlParameter("@curhargaakh", SqlDbType.Money, 8, ParameterDirection.Input, False, _
                                 19, 4, "", DataRowVersion.Proposed, hargakc_))
                                    .Parameters.Add(New SqlClient.SqlParameter("@curhargadsr", SqlDbType.Money, 8, ParameterDirection.Input, False, _
                                 19, 4, "", DataRowVersion.Proposed, hargaBsrDR))
                                    .Parameters.Add(New SqlClient.SqlParameter("@curhargadsrb", SqlDbType.Money, 8, ParameterDirection.Input, False, _
                                 19, 4, "", DataRowVersion.Proposed, harga_Akhsd))
                                    .Parameters.Add(New SqlClient.SqlParameter("@curhargastock", SqlDbType.Money, 8, ParameterDirection.Input, False, _
                                 19, 4, "", DataRowVersion.Proposed, inStock3))
                                    .Parameters.Add(New SqlClient.SqlParameter("@curhprppn", SqlDbType.Money, 8, ParameterDirection.Input, False, _
                                 19, 4, "", DataRowVersion.Proposed, inStock6))

                                    .Parameters.Add(New SqlClient.SqlParameter("@tgterima", SqlDbType.DateTime, 8, ParameterDirection.Input, False, _
                               23, 3, "", DataRowVersion.Proposed, tglTransaksi))

                                    .Transaction = Transaction
                                    .ExecuteNonQuery()
                                End With
                            End If
                        End If


                        ' Writes the recalculated stock price, price with tax and small-unit price
                        ' back onto the history row matched by counter. The history row therefore
                        ' records the averages in effect after this receipt.
                        Dim UpdateHistory As New SqlClient.SqlCommand
                        With UpdateHistory
                            .CommandText = SQLNoneStock1.ToString
                            .CommandType = CommandType.StoredProcedure
                            .Connection = myConnection
                            .Parameters.Add(New SqlClient.SqlParameter("@counter", SqlDbType.Int, 4, ParameterDirection.Input, False, _
                             10, 0, "", DataRowVersion.Proposed, counter))
                            .Parameters.Add(New SqlClient.SqlParameter("@curhpr", SqlDbType.Money, 8, ParameterDirection.Input, False, _
                             19, 4, "", DataRowVersion.Proposed, inStock3))
                            .Parameters.Add(New SqlClient.SqlParameter("@curhprppn", SqlDbType.Money, 8, ParameterDirection.Input, False, _
                                         19, 4, "", DataRowVersion.Proposed, inStock6))
                            Dim hargaasatkcl As Decimal = hargakc_
                            .Parameters.Add(New SqlClient.SqlParameter("@curhargasatkcl", SqlDbType.Money, 8, ParameterDirection.Input, False, _
                     19, 4, "", DataRowVersion.Proposed, hargaasatkcl))
                            .Transaction = Transaction
                            .ExecuteNonQuery()
                        End With

                    Next

                Next

            End If

            ' The non-stock phase runs even when the main loop found no rows. It updates inventory
            ' prices only; it writes no history or expiry rows and calculates no weighted average.
            terimaNonStockDA.Fill(TerimaNonStockTable)
            Dim rowTerima2() As DataRow = TerimaNonStockTable.Select
            For ii As Integer = 1 To rowTerima2.Length
                Dim detail1 As DataRow = rowTerima2(ii - 1)
                Dim kdbarang As String = ProcessNull.GetString(detail1("kdbarang"))
                Dim Faktor_ As Double = ProcessNull.GetDecimal(detail1("Faktor"))
                ' Converts the line's base price to small units. For example, a hargadsr of 24000
                ' with a factor of 12 gives 2000; a factor of 0 is treated as 1.
                Dim hdsr As Decimal = ProcessNull.GetDecimal(detail1("hargadsr")) / IIf(Faktor_ = 0, 1, Faktor_)
                Dim tglterima As DateTime = ProcessNull.GetDateTime(detail1("tgltransaksi"))
                Dim skdsupplier As String = ProcessNull.GetString(detail1("kdsupplier"))

                Dim FaktorCmd As New SqlClient.SqlCommand

                With FaktorCmd
                    .CommandText = "spfm_SaldoInventory"
                    .CommandType = CommandType.StoredProcedure
                    .Connection = myConnection
                    .Transaction = Transaction
                    .Parameters.Add(New SqlClient.SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, _
                            False, 0, 0, "", DataRowVersion.Proposed, kdbarang))
                End With

                Dim FaktorDA As New SqlClient.SqlDataAdapter(FaktorCmd)
                Dim FaktorTable As New DataTable

                ' Reads the item's current last price, base price and large-unit code, in the same
                ' way as the stock phase.
                FaktorDA.Fill(FaktorTable)

                Dim objFaktor As New faktor
                Dim hargaSd, hargaDsrSd As Decimal
                Dim satuanBS As String
                If FaktorTable.Rows.Count > 0 Then
                    hargaSd = ProcessNull.GetDecimal(FaktorTable.Rows(0).Item("hargaakh"))
                    hargaDsrSd = ProcessNull.GetDecimal(FaktorTable.Rows(0).Item("hargadsr"))
                    satuanBS = ProcessNull.GetString(FaktorTable.Rows(0).Item("satuanbs"))
                End If


                ' The unit factor lookup follows the same rule as the main loop: no matching row
                ' means a factor of 1.
                Dim faktorSaldo As Double
                With objFaktor
                    .KdBarang = Trim(kdbarang)
                    .Satuanalt = satuanBS
                    If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                        faktorSaldo = objFaktor.Faktor
                    Else
                        faktorSaldo = 1
                    End If
                End With

                ' As in the main loop, the base price only rises. The larger of the stored and
                ' incoming values is kept.
                If hdsr > hargaDsrSd Then
                    hargaDsrSd = hdsr
                End If
                Dim harga_Akhsd As Decimal = CDbl(hargaDsrSd) * IIf(faktorSaldo = 0, 1, faktorSaldo)

                ' The "priceinc" setting is not checked here; only "updatepbf" picks the
                ' procedure. The base price is also sent as the stock price and as the price with
                ' tax, so no average is involved.
                If Methods.GetSettingParameter("updatepbf", HisConfiguration.AppId) = "1" Then

                    Dim updateInventory As New SqlClient.SqlCommand
                    With updateInventory
                        .CommandText = "spfm_History_UpdateInventoryWithPBF"
                        .CommandType = CommandType.StoredProcedure
                        .Connection = myConnection
                        .Parameters.Add(New SqlClient.SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, _
                     0, 0, "", DataRowVersion.Proposed, kdbarang))
                        .Parameters.Add(New SqlClient.SqlParameter("@curhargalama", SqlDbType.Money, 8, ParameterDirection.Input, False, _
                     19, 4, "", DataRowVersion.Proposed, hargaSd))
                        .Parameters.Add(New SqlClient.SqlParameter("@curhargaakh", SqlDbType.Money, 8, ParameterDirection.Input, False, _
                     19, 4, "", DataRowVersion.Proposed, hdsr))
                        .Parameters.Add(New SqlClient.SqlParameter("@curhargadsr", SqlDbType.Money, 8, ParameterDirection.Input, False, _
                     19, 4, "", DataRowVersion.Proposed, hargaDsrSd))
                        .Parameters.Add(New SqlClient.SqlParameter("@curhargadsrb", SqlDbType.Money, 8, ParameterDirection.Input, False, _
                     19, 4, "", DataRowVersion.Proposed, harga_Akhsd))
                        .Parameters.Add(New SqlClient.SqlParameter("@curhargastock", SqlDbType.Money, 8, ParameterDirection.Input, False, _
                     19, 4, "", DataRowVersion.Proposed, hargaDsrSd))
                        .Parameters.Add(New SqlClient.SqlParameter("@curhprppn", SqlDbType.Money, 8, ParameterDirection.Input, False, _
                     19, 4, "", DataRowVersion.Proposed, hargaDsrSd))
                        .Parameters.Add(New SqlClient.SqlParameter("@kdsupplier2", SqlDbType.Char, 10, ParameterDirection.Input, False, _
                     0, 0, "", DataRowVersion.Proposed, skdsupplier))
                        .Parameters.Add(New SqlClient.SqlParameter("@tgterima", SqlDbType.DateTime, 8, ParameterDirection.Input, False, _
                   23, 3, "", DataRowVersion.Proposed, tglterima))
                        .Transaction = Transaction
                        .ExecuteNonQuery()

                    End With

                Else

                    ' The default update for non-stock lines, identical to the branch above
                    ' without @kdsupplier2.
                    Dim updateInventory As New SqlClient.SqlCommand
                    With updateInventory
                        .CommandText = SQLUpdateSaldo.ToString
                        .CommandType = CommandType.StoredProcedure
                        .Connection = myConnection
                        .Parameters.Add(New SqlClient.SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, _
                     0, 0, "", DataRowVersion.Proposed, kdbarang))
                        .Parameters.Add(New SqlClient.SqlParameter("@curhargalama", SqlDbType.Money, 8, ParameterDirection.Input, False, _
                     19, 4, "", DataRowVersion.Proposed, hargaSd))
                        .Parameters.Add(New SqlClient.SqlParameter("@curhargaakh", SqlDbType.Money, 8, ParameterDirection.Input, False, _
                     19, 4, "", DataRowVersion.Proposed, hdsr))
                        .Parameters.Add(New SqlClient.SqlParameter("@curhargadsr", SqlDbType.Money, 8, ParameterDirection.Input, False, _
                     19, 4, "", DataRowVersion.Proposed, hargaDsrSd))
                        .Parameters.Add(New SqlClient.SqlParameter("@curhargadsrb", SqlDbType.Money, 8, ParameterDirection.Input, False, _
                     19, 4, "", DataRowVersion.Proposed, harga_Akhsd))
                        .Parameters.Add(New SqlClient.SqlParameter("@curhargastock", SqlDbType.Money, 8, ParameterDirection.Input, False, _
                     19, 4, "", DataRowVersion.Proposed, hargaDsrSd))
                        .Parameters.Add(New SqlClient.SqlParameter("@curhprppn", SqlDbType.Money, 8, ParameterDirection.Input, False, _
                     19, 4, "", DataRowVersion.Proposed, hargaDsrSd))

                        .Parameters.Add(New SqlClient.SqlParameter("@tgterima", SqlDbType.DateTime, 8, ParameterDirection.Input, False, _
                 23, 3, "", DataRowVersion.Proposed, tglterima))

                        .Transaction = Transaction
                        .ExecuteNonQuery()
                    End With
                End If

            Next

            ' Marks the receipt posted after both inventory phases. The supplier discount select
            ' that follows runs afterwards, within the same transaction.
            Dim UpdatePenerimaanPosting As New SqlClient.SqlCommand
            With UpdatePenerimaanPosting
                .CommandText = SQLUpdatePosting.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = myConnection
                .Parameters.Add(New SqlClient.SqlParameter("@noterima", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, _
             0, 0, "", DataRowVersion.Proposed, _noTransaksi))
                .Transaction = Transaction
                .ExecuteNonQuery()
            End With

            'Hitung Diskon ke Supplier
            DiskonDA.Fill(DiskonTable)
            ' The supplier discount phase keeps, for each supplier and item pair, the highest
            ' discount seen. An empty result skips straight to the second posting update.
            Dim rowTerima3() As DataRow = DiskonTable.Select

            If rowTerima3.Length > 0 Then

                Dim i As Integer
                Dim kodesupplier, kodebarang As String
                Dim dDate As DateTime
                ' A new command and table are made for each row, so one pair's lookup never
                ' affects another's.
                For i = 1 To rowTerima3.Length
                    detailrow = rowTerima3(i - 1)
                    Dim DiskonSp As Double = 0.0
                    Dim TermTerhitung As Boolean = False
                    kodebarang = ProcessNull.GetString(detailrow("kdbarang"))
                    kodesupplier = ProcessNull.GetString(detailrow("kdsupplier"))
                    DiskonSp = ProcessNull.GetDouble(detailrow("diskon"))
                    dDate = Date.Now

                    ' Looks up the stored discount for this supplier and item pair inside the
                    ' transaction, so rows inserted earlier in this loop are visible.
                    Dim SelectDiskonSupplierCmd As New SqlClient.SqlCommand
                    With SelectDiskonSupplierCmd
                        .CommandText = "spfm_DiskonSupplier_SelectOne"
                        .CommandType = CommandType.StoredProcedure
                        .Parameters.Add(New SqlClient.SqlParameter("@KdSupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, _
                     0, 0, "", DataRowVersion.Proposed, kodesupplier))
                        .Parameters.Add(New SqlClient.SqlParameter("@kdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, _
                     0, 0, "", DataRowVersion.Proposed, kodebarang))
                        .Connection = myConnection
                        .Transaction = Transaction
                    End With

                    Dim supplierTable As New DataTable("supplier")
                    Dim DiskonSupplierDA As New SqlClient.SqlDataAdapter(SelectDiskonSupplierCmd)
                    DiskonSupplierDA.Fill(supplierTable)

                    ' A stored discount is replaced only by a strictly larger one. For example, a
                    ' stored 5 with a new 7.5 is updated; a new 5 or 4 leaves it unchanged.
                    If supplierTable.Rows.Count > 0 Then
                        If DiskonSp > CDbl(CDec(supplierTable.Rows(0).Item("diskon"))) Then

                            Dim UpdateDiskonSupplier As New SqlClient.SqlCommand
                            With UpdateDiskonSupplier
                                .CommandText = SQLDiskonSupplierUpdate.ToString
                                .CommandType = CommandType.StoredProcedure
                                .Connection = myConnection
                                .Transaction = Transaction
                                .Parameters.Add(New SqlClient.SqlParameter("@skdsupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, _
                                    0, 0, "", DataRowVersion.Proposed, kodesupplier))
                                .Parameters.Add(New SqlClient.SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, _
                                    0, 0, "", DataRowVersion.Proposed, kodebarang))
                                .Parameters.Add(New SqlClient.SqlParameter("@fdiskon", SqlDbType.Float, 8, ParameterDirection.Input, False, _
                                    38, 0, "", DataRowVersion.Proposed, DiskonSp))
                                .Parameters.Add(New SqlClient.SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, _
                                    23, 3, "", DataRowVersion.Proposed, dDate))
                                .Parameters.Add(New SqlClient.SqlParameter("@updater", SqlDbType.VarChar, 15, ParameterDirection.Input, False, _
                                  0, 0, "", DataRowVersion.Proposed, _updater))
                                .ExecuteNonQuery()
                            End With
                        End If
                    Else
                        ' No stored discount for the pair, so one is created with this row's value
                        ' and timestamp.
                        Dim InsertDiskonSupplier As New SqlClient.SqlCommand
                        With InsertDiskonSupplier
                            .CommandText = SQLDiskonSupplierInsert.ToString
                            .CommandType = CommandType.StoredProcedure
                            .Connection = myConnection
                            .Transaction = Transaction
                            .Parameters.Add(New SqlClient.SqlParameter("@skdsupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, _
                                0, 0, "", DataRowVersion.Proposed, kodesupplier))
                            .Parameters.Add(New SqlClient.SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, _
                                0, 0, "", DataRowVersion.Proposed, kodebarang))
                            .Parameters.Add(New SqlClient.SqlParameter("@fdiskon", SqlDbType.Float, 8, ParameterDirection.Input, False, _
                                38, 0, "", DataRowVersion.Proposed, DiskonSp))
                            .Parameters.Add(New SqlClient.SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, _
                                23, 3, "", DataRowVersion.Proposed, dDate))
                            .Parameters.Add(New SqlClient.SqlParameter("@updater", SqlDbType.VarChar, 15, ParameterDirection.Input, False, _
                              0, 0, "", DataRowVersion.Proposed, _updater))
                            .ExecuteNonQuery()
                        End With
                    End If
                Next

            End If

            'Update disetujui diskon ke detil Penerimaan 
            Dim UpdatePosting As New SqlClient.SqlCommand
            ' Runs the same posting procedure again with the same receipt number, now after the
            ' supplier discounts have been written.
            With UpdatePosting
                .CommandText = SQLUpdatePosting.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = myConnection
                .Parameters.Add(New SqlClient.SqlParameter("@noterima", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, _
                    0, 0, "", DataRowVersion.Proposed, _noTransaksi))
                .Transaction = Transaction
                .ExecuteNonQuery()
            End With

            'Update disetujui posting to header
            Dim ApprovedPosting As New SqlClient.SqlCommand
            ' Updates the receipt header. It is the last write before the commit.
            With ApprovedPosting
                .CommandText = SQLPenerimaanBarangNonItem.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = myConnection
                .Parameters.Add(New SqlClient.SqlParameter("@snoterima", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, _
                    0, 0, "", DataRowVersion.Proposed, _noTransaksi))
                .Transaction = Transaction
                .ExecuteNonQuery()
            End With

            ' Reached only when every step above succeeded. Until this point, none of the stock,
            ' price, history, discount or posting changes are visible outside this transaction.
            Transaction.Commit()

        Catch ex As Exception
            ' Any failure rolls back all stock, price, discount and posting changes. The exception
            ' is published and rethrown, so the caller learns that nothing was posted.
            Transaction.Rollback()
            ' Throw on its own rethrows the original exception with its stack trace intact, after
            ' it has been published.
            ExceptionManager.Publish(ex)
            Throw
        Finally
            ' Runs on both success and failure. The transaction is disposed and the connection
            ' closed, so the next call to this method starts with a fresh connection.
            Transaction.Dispose()
            Transaction = Nothing
            myConnection.Close()

        End Try
    End Sub

#End Region

End Class
End Namespace
