' Posts a stock-opname adjustment, identified by _noTransaksi, inside one SQL Server transaction.
' A stored procedure returns the adjustment lines, and each line is checked against current stock
' and then written to the history. For lines with an expiry code, the per-batch expiry record is
' updated or created before the history row is written. Lines without an expiry code are checked
' against the stock that is not tied to any expiry. Only after every line succeeds does the
' adjustment-posting procedure run and the transaction commit; any exception rolls all of it back,
' and the connection is disposed in every case.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.Common
Imports DRAVANIX.SystemFrameWork

Namespace BussinessRules
Partial Public Class History
    Inherits BRInteractionBase

    ''' <summary>
    ''' Runs the whole posting as one unit of work on a single connection and transaction. Either
    ''' every history and expiry write plus the final posting update is committed, or none is.
    ''' </summary>
    Private Sub postingStockOpname()
        Dim dbConn As SqlConnection
        Dim DbCmd As SqlCommand
        Dim str As New Text.StringBuilder
        Dim strG As New Text.StringBuilder
        Dim dbCmdH As New SqlCommand

        ' The connection is created here but opened only just before the transaction begins. Every
        ' command built below shares this one connection.
        dbConn = New SqlConnection(HisConfiguration.ConnectionString)

        DbCmd = New SqlCommand
        With str
            .Append("spfm_History_UpdateAdjustPosting")
        End With

        With strG
            .Append("spfm_History_StOpnameInsertHistory")
        End With

        ' This command runs the posting update for the adjustment number, passed as a 15-character
        ' Char. It is executed last, after the loop, so the adjustment is marked only when every
        ' line has been written.
        With DbCmd
            .CommandText = str.ToString
            .CommandType = CommandType.StoredProcedure
            .Connection = dbConn
            .Parameters.Add(New SqlParameter("@snoadjust", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._noTransaksi))

        End With
        ' This command is the line source. Through the adapter below, its result set becomes the
        ' rows the loop walks, one per item, warehouse and location being adjusted.
        With dbCmdH
            .CommandText = strG.ToString
            .CommandType = CommandType.StoredProcedure
            .Connection = dbConn
            .Parameters.Add(New SqlParameter("@snoadjust", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._noTransaksi))

        End With

        Dim dt As New DataTable("AdjTmp")
        ' Fill on an already-open connection leaves it open afterwards. That matters because every
        ' later command in the loop reuses the same open connection.
        Dim A As New SqlDataAdapter(dbCmdH)

        dbConn.Open()
        ' Every command executed on this connection while the transaction is open must carry it.
        ' That is why each command below sets Transaction; a command without it would make ADO.NET
        ' throw.
        Dim dbTrans As SqlTransaction = dbConn.BeginTransaction
        DbCmd.Transaction = dbTrans
        dbCmdH.Transaction = dbTrans
        Try
            ' An empty result leaves dt with no rows. The loop is then skipped, and only the
            ' posting update runs before commit.
            A.Fill(dt)

            Dim dr() As DataRow = dt.Select()
            Dim i As Integer
            If dr.Length > 0 Then
                ' The loop counts from 1 to the row count and indexes with i - 1. For 3 rows it
                ' visits indexes 0, 1 and 2.
                For i = 1 To dr.Length
                    Dim row As DataRow = dr(i - 1)

                    ' CType to String or Double throws on a DBNull column value. A null in any of
                    ' these columns therefore aborts the loop and rolls back every line already
                    ' written.
                    Dim kdGudang As String = CType(row("kdgudang"), String)
                    Dim kdLokasi As String = CType(row("kdlokasi"), String)
                    Dim kdBarang As String = CType(row("kdbarang"), String)
                    Dim expired As String = CType(row("expired"), String)
                    ' Quantities from the row are in the line's own unit. They are multiplied by
                    ' faktor wherever they are compared with stock balances, so qtyKeluar 2 with
                    ' faktor 10 counts as 20 against the balance.
                    Dim qtyKeluar As Double = CType(row("qtyKeluar"), Double)
                    Dim qtyMasuk As Double = CType(row("qtyMasuk"), Double)
                    Dim faktor As Double = CType(row("faktor"), Double)
                    ' One timestamp is taken per row and used as the last-update time on the
                    ' expiry record. The updater name comes from _updater, not from the row.
                    Dim tgl As Date = Date.Now()
                    Dim updater As String = Trim(_updater.Value)

                    Dim nmBarang As String = CType(row("nmdesc1"), String)
                    ' qtyadjust is used only when no expiry record exists yet for this batch, as
                    ' the quantity of the new record.
                    Dim qty1 As Double = CType(row("qtyadjust"), Double)
                    Dim saldoEx As Double
                    saldoEx = 0
                    ' Reads the current total balance of the item at this warehouse and location,
                    ' across all expiry batches. The query runs inside the transaction, so it sees
                    ' writes already made for earlier rows.
                    Dim dbCmd1 As Object = New SqlCommand
                    With dbCmd1
                        .CommandText = "spfm_SaldoInventoryByGdLokasi"
                        .CommandType = CommandType.StoredProcedure
                        .Connection = dbConn
                        .Parameters.Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(ProcessNull.GetString(kdBarang))))
                        .Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(ProcessNull.GetString(kdGudang))))
                        .Parameters.Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(ProcessNull.GetString(kdLokasi))))

                        .Transaction = dbTrans
                    End With
                    Dim a1 As New SqlDataAdapter(CType(dbCmd1, SqlCommand))
                    Dim dt1 As New DataTable
                    a1.Fill(dt1)
                    ' If the procedure returns no row, saldoEx stays 0. Any line with a positive
                    ' outgoing quantity then fails the check below.
                    If dt1.Rows.Count > 0 Then
                        saldoEx = ProcessNull.GetDouble(dt1.Rows(0)("saldo"))
                    End If

                    ' The check runs against total stock for every line, before the expiry split.
                    ' With saldoEx 15, qtyKeluar 2 and faktor 10, 15 < 20, so the exception is
                    ' raised and everything rolls back. The message names the item and the balance
                    ' available at this warehouse and location.
                    If saldoEx < qtyKeluar * faktor Then
                        Throw New Exception(nmBarang & " pada gudang dan lokasi ini hanya ada " & saldoEx & ", tidak mencukupi untuk transaksi ini")
                    End If

                    dbCmd1 = Nothing

                    ' A non-blank expiry code sends the line through per-batch expiry bookkeeping.
                    ' A blank code goes to the non-expiring branch further down.
                    If Len(Trim(expired)) > 0 Then
                        Dim dbCmdE As New SqlCommand

                        With dbCmdE
                            .CommandText = "spfm_HistoryExpired_SelectOne"
                            .CommandType = CommandType.StoredProcedure
                            .Transaction = dbTrans
                            .Connection = dbConn
                            .Parameters.Add(New SqlParameter("@kdGudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(kdGudang)))
                            .Parameters.Add(New SqlParameter("@kdLokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(kdLokasi)))
                            .Parameters.Add(New SqlParameter("@kdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(kdBarang)))
                            .Parameters.Add(New SqlParameter("@expired", SqlDbType.Char, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(expired)))
                        End With
                        Dim adpt As New SqlDataAdapter(dbCmdE)
                        Dim dtExp As New DataTable
                        adpt.Fill(dtExp)

                        ' An existing record for this warehouse, location, item and expiry means
                        ' its in and out totals are adjusted. Otherwise a new expiry record is
                        ' inserted.
                        If dtExp.Rows.Count > 0 Then
                            Dim qtyM, qtyK As Double
                            qtyM = CType(dtExp.Rows(0)("qtymasuk"), Double)
                            qtyK = CType(dtExp.Rows(0)("qtykeluar"), Double)
                            Dim qtyM1, qtyK1, SaldoEX2, cOnhandEX2 As Double
                            qtyM1 = qtyM
                            qtyK1 = qtyK

                            SaldoEX2 = qtyMasuk * faktor
                            cOnhandEX2 = qtyKeluar * faktor

                            ' saldoEx1 is the batch's current balance. The branches below move it
                            ' towards the target balance and record only the difference as
                            ' history.
                            Dim saldoEx1 As Double = qtyM - qtyK
                            ' For an outgoing line the target is saldoEx - qtyKeluar * faktor.
                            ' With qtyM 50, qtyK 20 (batch 30), saldoEx 100 and 20 out, the target
                            ' is 80. Since 30 < 80, qtyM1 becomes 100 and the history records 50
                            ' in. With a batch of 90 instead, qtyK1 grows by 10 and the history
                            ' records 10 out.
                            If qtyKeluar * faktor > 0 Then
                                If saldoEx1 < saldoEx - qtyKeluar * faktor Then
                                    qtyM1 = qtyM + saldoEx - qtyKeluar * faktor - saldoEx1
                                    qtyK1 = qtyK
                                    SaldoEX2 = saldoEx - qtyKeluar * faktor - saldoEx1
                                    cOnhandEX2 = 0
                                Else
                                    qtyM1 = qtyM
                                    qtyK1 = qtyK + saldoEx1 - (saldoEx - qtyKeluar * faktor)
                                    cOnhandEX2 = saldoEx1 - (saldoEx - qtyKeluar * faktor)
                                    SaldoEX2 = 0
                                End If
                            End If

                            ' For an incoming line the target is saldoEx + qtyMasuk * faktor. With
                            ' saldoEx 100, 30 in and batch 30, qtyM1 grows by 100 and the history
                            ' records 100 in. This block runs after the outgoing one, so when both
                            ' quantities are positive its results replace the earlier ones.
                            If qtyMasuk * faktor > 0 Then
                                If saldoEx1 <= saldoEx + qtyMasuk * faktor Then
                                    qtyM1 = qtyM + saldoEx + qtyMasuk * faktor - saldoEx1
                                    qtyK1 = qtyK
                                    SaldoEX2 = saldoEx + qtyMasuk * faktor - saldoEx1
                                    cOnhandEX2 = 0
                                Else
                                    qtyM1 = qtyM
                                    qtyK1 = qtyK + saldoEx1 - (saldoEx + qtyMasuk * faktor)
                                    cOnhandEX2 = saldoEx1 - (saldoEx + qtyMasuk * faktor)
                                    SaldoEX2 = 0
                                End If

                            End If

                            Dim dbCmdExp1 As New SqlCommand
                            With dbCmdExp1
                                ' Writes the recalculated cumulative in and out totals back to the
                                ' batch record. When both row quantities are zero, qtyM1 and qtyK1
                                ' are the unchanged values that were read.
                                .CommandText = "spfm_HistoryExpired_Update"
                                .CommandType = CommandType.StoredProcedure
                                .Transaction = dbTrans
                                .Connection = dbConn
                                .Parameters.Add(New SqlParameter("@KdGudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(Trim(kdGudang))))
                                .Parameters.Add(New SqlParameter("@KdLokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(Trim(kdLokasi))))
                                .Parameters.Add(New SqlParameter("@KdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(Trim(kdBarang))))
                                .Parameters.Add(New SqlParameter("@Expired", SqlDbType.Char, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(Trim(expired))))
                                .Parameters.Add(New SqlParameter("@QtyMasuk", SqlDbType.Float, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlDouble(qtyM1)))
                                .Parameters.Add(New SqlParameter("@QtyKeluar", SqlDbType.Float, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlDouble(qtyK1)))
                                .Parameters.Add(New SqlParameter("@Lupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlDateTime(tgl)))
                                .Parameters.Add(New SqlParameter("@Updater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(Trim(updater))))
                            End With
                            dbCmdExp1.ExecuteNonQuery()
                            dbCmdExp1 = Nothing

                            'histori
                            Dim dbCmd2 As New SqlCommand
                            ' The history row carries only the delta computed above: SaldoEX2 as
                            ' incoming and cOnhandEX2 as outgoing, already in factored units. One
                            ' of them is always 0 after either branch runs.
                            With dbCmd2
                                .CommandText = "spfm_History_Insert"
                                .CommandType = CommandType.StoredProcedure
                                .Transaction = dbTrans
                                .Connection = dbConn
                                .Parameters.Add(New SqlParameter("@kdTransaksi_i", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(CType(row("kdTransaksi"), String))))
                                .Parameters.Add(New SqlParameter("@noTransaksi_i", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(ProcessNull.GetString(row("noTransaksi")))))
                                .Parameters.Add(New SqlParameter("@tglTransaksi_i", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, New SqlDateTime(CType(row("tglTransaksi"), DateTime))))
                                .Parameters.Add(New SqlParameter("@kdGudang_i", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(CType(row("kdgudang"), String))))
                                .Parameters.Add(New SqlParameter("@kdLokasi_i", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(CType(row("kdlokasi"), String))))
                                .Parameters.Add(New SqlParameter("@satuan_i", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(CType(row("satuan"), String))))
                                .Parameters.Add(New SqlParameter("@satuanAlt_i", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(CType(row("satuankc"), String))))
                                .Parameters.Add(New SqlParameter("@kdBarang_i", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(CType(row("kdBarang"), String))))
                                .Parameters.Add(New SqlParameter("@qtyMasuk_i", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, New SqlDouble(SaldoEX2)))
                                .Parameters.Add(New SqlParameter("@qtyKeluar_i", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, New SqlDouble(cOnhandEX2)))
                                .Parameters.Add(New SqlParameter("@faktor_i", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, New SqlDouble(faktor)))
                                .Parameters.Add(New SqlParameter("@hpr_i", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(ProcessNull.GetDecimal(row("hpr")))))
                                .Parameters.Add(New SqlParameter("@hprppn_i", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(ProcessNull.GetDecimal(row("hprppn")))))
                                .Parameters.Add(New SqlParameter("@harga_i", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(ProcessNull.GetDecimal(row("harga")))))
                                .Parameters.Add(New SqlParameter("@hargaSatKcl_i", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(ProcessNull.GetDecimal(row("hargaSatKcl")))))
                                .Parameters.Add(New SqlParameter("@Keterangan_i", SqlDbType.NVarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, New SqlString(CType(row("Keterangan"), String))))
                                ' The history updater is taken from the row's updater column,
                                ' while the expiry record above uses _updater.
                                .Parameters.Add(New SqlParameter("@updater_i", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(CType(row("updater"), String))))
                            End With
                            dbCmd2.ExecuteNonQuery()
                            dbCmd2 = Nothing
                        Else
                            ' No record exists yet for this batch, so the whole qtyadjust quantity
                            ' becomes both the new record's incoming total and the history's
                            ' incoming quantity, with nothing outgoing.
                            Dim saldo2, onhand2, SaldoEX2, cOnhandEX2 As Double
                            saldo2 = saldoEx
                            onhand2 = 0
                            SaldoEX2 = saldoEx
                            cOnhandEX2 = 0
                            saldo2 = qty1
                            onhand2 = 0
                            SaldoEX2 = qty1
                            cOnhandEX2 = 0
                            Dim dbCmdExp1 As New SqlCommand
                            With dbCmdExp1
                                ' Inserts the new expiry record. The key fields are trimmed here,
                                ' whereas the select above passed them untrimmed.
                                .CommandText = "spfm_HistoryExpired_Insert"
                                .CommandType = CommandType.StoredProcedure
                                .Transaction = dbTrans
                                .Connection = dbConn

                                .Parameters.Add(New SqlParameter("@KdGudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(Trim(kdGudang))))
                                .Parameters.Add(New SqlParameter("@KdLokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(Trim(kdLokasi))))
                                .Parameters.Add(New SqlParameter("@KdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(Trim(kdBarang))))
                                .Parameters.Add(New SqlParameter("@Expired", SqlDbType.Char, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(Trim(expired))))
                                .Parameters.Add(New SqlParameter("@QtyMasuk", SqlDbType.Float, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlDouble(saldo2)))
                                .Parameters.Add(New SqlParameter("@QtyKeluar", SqlDbType.Float, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlDouble(onhand2)))
                                .Parameters.Add(New SqlParameter("@Lupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlDateTime(tgl)))
                                .Parameters.Add(New SqlParameter("@Updater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(Trim(updater))))
                            End With
                            dbCmdExp1.ExecuteNonQuery()
                            dbCmdExp1 = Nothing

                            'histori
                            Dim dbCmd2 As New SqlCommand
                            ' The history row for a new batch records qty1 as incoming and 0 as
                            ' outgoing, with the line's own faktor and prices.
                            With dbCmd2
                                .CommandText = "spfm_History_Insert"
                                .CommandType = CommandType.StoredProcedure
                                .Transaction = dbTrans
                                .Connection = dbConn
                                .Parameters.Add(New SqlParameter("@kdTransaksi_i", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(CType(row("kdTransaksi"), String))))
                                .Parameters.Add(New SqlParameter("@noTransaksi_i", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(ProcessNull.GetString(row("noTransaksi")))))
                                .Parameters.Add(New SqlParameter("@tglTransaksi_i", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, New SqlDateTime(CType(row("tglTransaksi"), DateTime))))
                                .Parameters.Add(New SqlParameter("@kdGudang_i", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(CType(row("kdgudang"), String))))
                                .Parameters.Add(New SqlParameter("@kdLokasi_i", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(CType(row("kdlokasi"), String))))
                                .Parameters.Add(New SqlParameter("@satuan_i", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(CType(row("satuan"), String))))
                                .Parameters.Add(New SqlParameter("@satuanAlt_i", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(CType(row("satuankc"), String))))
                                .Parameters.Add(New SqlParameter("@kdBarang_i", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(CType(row("kdBarang"), String))))
                                .Parameters.Add(New SqlParameter("@qtyMasuk_i", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, New SqlDouble(SaldoEX2)))
                                .Parameters.Add(New SqlParameter("@qtyKeluar_i", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, New SqlDouble(cOnhandEX2)))
                                .Parameters.Add(New SqlParameter("@faktor_i", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, New SqlDouble(faktor)))
                                .Parameters.Add(New SqlParameter("@hpr_i", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(ProcessNull.GetDecimal(row("hpr")))))
                                .Parameters.Add(New SqlParameter("@hprppn_i", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(ProcessNull.GetDecimal(row("hprppn")))))
                                .Parameters.Add(New SqlParameter("@harga_i", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(ProcessNull.GetDecimal(row("harga")))))
                                .Parameters.Add(New SqlParameter("@hargaSatKcl_i", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(ProcessNull.GetDecimal(row("hargaSatKcl")))))
                                .Parameters.Add(New SqlParameter("@Keterangan_i", SqlDbType.NVarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, New SqlString(CType(row("Keterangan"), String))))

                                .Parameters.Add(New SqlParameter("@updater_i", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(CType(row("updater"), String))))
                            End With
                            dbCmd2.ExecuteNonQuery()
                            dbCmd2 = Nothing
                        End If

                    Else
                        ' Lines without an expiry code may draw only on stock that is not assigned
                        ' to any expiry batch. That amount is the total saldoEx minus the expiring
                        ' balance read here.
                        Dim saldo2 As Double = 0
                        Dim dbCmd2 As Object = New SqlCommand
                        With dbCmd2
                            ' The expiring balance is read inside the transaction, so expiry
                            ' records created or updated for earlier rows already count. If no row
                            ' is returned, saldo2 stays 0 and all stock counts as non-expiring.
                            .CommandText = "spfm_SaldoInventoryByGdLokasiExpired"
                            .CommandType = CommandType.StoredProcedure
                            .Connection = dbConn
                            .Parameters.Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(ProcessNull.GetString(kdBarang))))
                            .Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(ProcessNull.GetString(kdGudang))))
                            .Parameters.Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(ProcessNull.GetString(kdLokasi))))

                            .Transaction = dbTrans
                        End With
                        Dim a2 As New SqlDataAdapter(CType(dbCmd2, SqlCommand))
                        Dim dt2 As New DataTable
                        a2.Fill(dt2)
                        If dt2.Rows.Count > 0 Then
                            saldo2 = ProcessNull.GetDouble(dt2.Rows(0)("saldo"))
                        End If
                        dbCmd2 = Nothing

                        ' With saldoEx 100 and saldo2 70, only 30 is free of expiry. Twenty out
                        ' passes, while 40 out raises the exception and rolls back every line
                        ' written so far.
                        If qtyKeluar * faktor > saldoEx - saldo2 Then
                            Throw New Exception(nmBarang & " pada gudang dan lokasi ini hanya ada " & (saldoEx - saldo2) & " yang tanpa expired, tidak mencukupi untuk transaksi ini")
                        End If

                        'histori
                        Dim dbCmd3 As New SqlCommand
                        With dbCmd3
                            .CommandText = "spfm_History_Insert"
                            .CommandType = CommandType.StoredProcedure
                            .Transaction = dbTrans
                            .Connection = dbConn
                            .Parameters.Add(New SqlParameter("@kdTransaksi_i", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(CType(row("kdTransaksi"), String))))
                            .Parameters.Add(New SqlParameter("@noTransaksi_i", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(ProcessNull.GetString(row("noTransaksi")))))
                            .Parameters.Add(New SqlParameter("@tglTransaksi_i", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, New SqlDateTime(CType(row("tglTransaksi"), DateTime))))
                            .Parameters.Add(New SqlParameter("@kdGudang_i", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(CType(row("kdgudang"), String))))
                            .Parameters.Add(New SqlParameter("@kdLokasi_i", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(CType(row("kdlokasi"), String))))
                            .Parameters.Add(New SqlParameter("@satuan_i", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(CType(row("satuan"), String))))
                            .Parameters.Add(New SqlParameter("@satuanAlt_i", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(CType(row("satuankc"), String))))
                            .Parameters.Add(New SqlParameter("@kdBarang_i", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(CType(row("kdBarang"), String))))
                            ' This branch passes the row's raw qtyMasuk, qtyKeluar and faktor to
                            ' the history. The expiry branches instead pass quantities already
                            ' multiplied by faktor.
                            .Parameters.Add(New SqlParameter("@qtyMasuk_i", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, New SqlDouble(CType(row("qtyMasuk"), Double))))
                            .Parameters.Add(New SqlParameter("@qtyKeluar_i", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, New SqlDouble(CType(row("qtyKeluar"), Double))))
                            .Parameters.Add(New SqlParameter("@faktor_i", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, New SqlDouble(CType(row("faktor"), Double))))
                            .Parameters.Add(New SqlParameter("@hpr_i", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(ProcessNull.GetDecimal(row("hpr")))))
                            .Parameters.Add(New SqlParameter("@hprppn_i", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(ProcessNull.GetDecimal(row("hprppn")))))
                            .Parameters.Add(New SqlParameter("@harga_i", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(ProcessNull.GetDecimal(row("harga")))))
                            .Parameters.Add(New SqlParameter("@hargaSatKcl_i", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(ProcessNull.GetDecimal(row("hargaSatKcl")))))
                            .Parameters.Add(New SqlParameter("@Keterangan_i", SqlDbType.NVarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, New SqlString(CType(row("Keterangan"), String))))
                            .Parameters.Add(New SqlParameter("@updater_i", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(CType(row("updater"), String))))

                        End With
                        dbCmd3.ExecuteNonQuery()
                        dbCmd3 = Nothing

                    End If
                Next
            End If

            ' Runs only after every line has been checked and written. An exception from any row
            ' therefore leaves the adjustment unposted.
            DbCmd.ExecuteNonQuery()

            ' Commit makes all history rows, expiry records and the posting update visible
            ' together.
            dbTrans.Commit()
        Catch ex As Exception
            ' The exception is published and rethrown, so the caller learns that the posting was
            ' not committed.
            dbTrans.Rollback()
            ' The rollback runs before publishing, so the transaction is undone even if publishing
            ' throws.
            ExceptionManager.Publish(ex)
            Throw
        Finally
            ' The finally block runs on success and on failure alike. Disposing the connection
            ' releases it whichever path was taken.
            dbTrans.Dispose()
            dbTrans = Nothing
            dbConn.Dispose()
        End Try

    End Sub


End Class
End Namespace
