' Holds two private posting routines of History, each of which opens its own connection and does
' all of its reads and writes inside one SqlTransaction. postingTukarFakturKonsinyasi reads the
' exchanged item rows for _noTerima and spreads each row's qtytf over the supplier's KonsinyasiDT
' rows. It then sets the posting flag on voucher _noTransaksi. postingPengembalianKonsinyasi first
' checks the return rows of _noTransaksi against the stock balance per item, gudang and lokasi,
' then raises qtyback on each KonsinyasiDT row, inserts history and marks the return posted. Both
' read instance fields that must be set before the call, and on any error they roll back, publish
' and rethrow.
#Region "Imports"

Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Collections.Generic
Imports System.Text
Imports DRAVANIX.Common
Imports DRAVANIX.SystemFrameWork

#End Region

Namespace BussinessRules
    Partial Public Class History
        Inherits BRInteractionBase

        ''' <summary>
        ''' Distributes the received TF quantity of each item over the detail rows returned for
        ''' _kdSupplier, in the order the stored procedure returns them. It fills the room left on
        ''' each row before it moves to the next. Every write, and the final header update, either
        ''' commits together or is rolled back together.
        ''' </summary>
        Private Sub postingTukarFakturKonsinyasi()
            Dim cnPosting As New SqlConnection(HisConfiguration.ConnectionString)
            Dim sqlDA As SqlDataAdapter
            Dim sbSPName As New StringBuilder
            Dim sbSPNameTemp As New StringBuilder
            Dim sbSPNameUpdate As New StringBuilder
            Dim sbSPTFKonsinyasi As New StringBuilder
            Dim sqlCmdPosting As New SqlCommand
            Dim sqlCmd As New SqlCommand
            Dim sqlCmdTF As New SqlCommand
            Dim dt As DataTable
            Dim sqlTrans As SqlTransaction

            ' Stored procedure names used below, in order: header posting update, detail rows by
            ' supplier and item, detail qtytf update, and TF rows by receipt number.
            sbSPName.Append("spfm_TukarFakturHD_UpdatePosting")
            sbSPNameTemp.Append("spfm_KonsinyasiDT_SelectBySupp")
            sbSPNameUpdate.Append("spfm_KonsinyasiDT_UpdateQty")
            sbSPTFKonsinyasi.Append("spfm_TFKonsinyasiDT_SelectByNoTerima")

            With sqlCmdPosting
                .CommandText = sbSPName.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = cnPosting
                ' The header is keyed by _noTransaksi and the flag is always sent as True, so
                ' running this routine marks the voucher posted.
                .Parameters.Add(New SqlParameter("@snovoucher", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
                .Parameters.Add(New SqlParameter("@bposting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, True))
            End With

            With sqlCmdTF
                .CommandText = sbSPTFKonsinyasi.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = cnPosting
                ' TF rows are selected by _noTerima, not by the voucher number used for the
                ' header.
                .Parameters.Add(New SqlParameter("@snoterima", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTerima))
            End With

            dt = New DataTable("konsinyasiTFTmp")
            sqlDA = New SqlClient.SqlDataAdapter(sqlCmdTF)

            ' The transaction is started before the Fill, and every command gets it assigned.
            ' SqlClient refuses to run a command on a connection with a pending local transaction
            ' unless that command carries the transaction.
            cnPosting.Open()
            sqlTrans = cnPosting.BeginTransaction
            sqlCmdPosting.Transaction = sqlTrans
            sqlCmdTF.Transaction = sqlTrans

            Try
                Dim dr As DataRow()
                Dim dritem As DataRow()
                Dim ls_kdbrgTF As String = String.Empty
                Dim ls_kdbrg As String = String.Empty
                Dim ld_qtyRcv As Double = 0
                Dim ld_qtyTF As Double = 0
                Dim ld_qty As Double = 0
                Dim ld_qtyKons As Double = 0
                Dim ld_fakTF As Double = 0
                Dim ld_faktor As Double = 0
                Dim ld_qtyBack As Double = 0
                Dim ld_qtyUpdate As Double = 0
                Dim ls_noTerima As String = String.Empty
                Dim ln_counter As Guid
                Dim lb_status As Boolean = True

                ' With no TF rows the loops are skipped, but the header is still marked posted at
                ' the end.
                sqlDA.Fill(dt)
                dr = dt.Select

                If dr.Length > 0 Then
                    ' Each TF row resets lb_status to True. lb_status becomes False once that
                    ' row's whole quantity has been placed, so later detail rows for the same item
                    ' are left untouched.
                    For i As Integer = 1 To dr.Length
                        ls_kdbrgTF = Trim(dr(i - 1).Item("kdbarang"))
                        ld_qtyRcv = dr(i - 1).Item("qtytf")
                        ld_fakTF = dr(i - 1).Item("faktor")
                        ls_noTerima = String.Empty
                        lb_status = True

                        ' A fresh query per TF row runs inside the same transaction, so it sees
                        ' qtytf values already updated for earlier TF rows of the same item.
                        sqlCmd = New SqlCommand
                        With sqlCmd
                            .CommandText = sbSPNameTemp.ToString
                            .CommandType = CommandType.StoredProcedure
                            .Connection = cnPosting
                            .Transaction = sqlTrans
                            .Parameters.Add(New SqlParameter("@skdsupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdSupplier))
                            .Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, ls_kdbrgTF))
                        End With

                        Dim dtitem As New DataTable("konsinyasiTmp")
                        Dim sqlDA1 As New SqlDataAdapter(sqlCmd)
                        sqlDA1.Fill(dtitem)

                        dritem = dtitem.Select

                        If dritem.Length > 0 Then
                            For k As Integer = 1 To dritem.Length
                                ls_noTerima = Trim(dritem(k - 1).Item("noterima"))
                                ln_counter = dritem(k - 1).Item("counter")
                                ls_kdbrg = Trim(dritem(k - 1).Item("kdbarang"))
                                ld_qtyKons = dritem(k - 1).Item("qtytf")
                                ld_faktor = dritem(k - 1).Item("faktor")
                                ld_qty = dritem(k - 1).Item("qtyterima")
                                ld_qtyBack = dritem(k - 1).Item("qtyback")


                                If lb_status = True Then

                                    ' Only detail rows whose trimmed item code equals the TF row's
                                    ' code take part.
                                    If Trim(ls_kdbrg) = Trim(ls_kdbrgTF) Then

                                        ' Room left on the row is the received quantity scaled by
                                        ' faktor, minus what is already exchanged and returned.
                                        ' Example: qtyterima 10, faktor 12, qtytf 50, qtyback 10
                                        ' gives 120 - 50 - 10 = 60.
                                        ld_qtyUpdate = (ld_qty * ld_faktor) - ld_qtyKons - ld_qtyBack

                                        ' If more must be placed than the row can hold, the row is
                                        ' filled to capacity and the rest carries to the next row.
                                        ' Example: with ld_qtyRcv 80 and room 60, qtytf is written
                                        ' as 110 and 20 remains for the next row.
                                        If ld_qtyRcv > ld_qtyUpdate Then
                                            ld_qty = ld_qtyKons + ld_qtyUpdate
                                            Dim sqlcmd2 As New SqlCommand

                                            With sqlcmd2
                                                .CommandText = sbSPNameUpdate.ToString
                                                .CommandType = CommandType.StoredProcedure
                                                .Connection = cnPosting
                                                .Transaction = sqlTrans
                                                .Parameters.Add(New SqlParameter("@snoterima", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Trim(ls_noTerima)))
                                                .Parameters.Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, ln_counter))
                                                .Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Trim(ls_kdbrgTF)))
                                                ' @fqtytf receives the row's new total qtytf, not
                                                ' the amount added.
                                                .Parameters.Add(New SqlParameter("@fqtytf", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, ld_qty))
                                                .ExecuteNonQuery()
                                            End With

                                            ' Only the part placed on this row is subtracted, so
                                            ' the next detail row sees what is still outstanding.
                                            ld_qtyRcv = ld_qtyRcv - ld_qtyUpdate
                                        Else
                                            ' The remainder fits on this row. Example: 20 left
                                            ' with qtytf 40 writes 60, and lb_status then stops
                                            ' further writes for this TF row.
                                            ld_qty = ld_qtyKons + ld_qtyRcv
                                            Dim sqlcmd2 As New SqlCommand

                                            With sqlcmd2
                                                .CommandText = sbSPNameUpdate.ToString
                                                .CommandType = CommandType.StoredProcedure
                                                .Connection = cnPosting
                                                .Transaction = sqlTrans
                                                .Parameters.Add(New SqlParameter("@snoterima", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Trim(ls_noTerima)))
                                                .Parameters.Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, ln_counter))
                                                .Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Trim(ls_kdbrgTF)))
                                                .Parameters.Add(New SqlParameter("@fqtytf", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, ld_qty))
                                                .ExecuteNonQuery()
                                            End With

                                            lb_status = False
                                        End If
                                    End If
                                End If

                            Next
                        End If

                    Next

                End If

                ' The header is flagged only after every detail update has succeeded, inside the
                ' same transaction.
                sqlCmdPosting.ExecuteNonQuery()

                sqlTrans.Commit()

            Catch ex As Exception
                ' Rollback undoes every qtytf update and the header flag together. Throw without
                ' an argument keeps the original stack trace for the caller.
                sqlTrans.Rollback()
                ExceptionManager.Publish(ex)
                Throw
            Finally
                ' Runs on both success and failure. It releases the transaction and closes the
                ' connection this routine opened.
                sqlTrans.Dispose()
                sqlTrans = Nothing
                cnPosting.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Posts return _noTransaksi in two passes over the same return rows. The first pass only
        ''' validates stock at each gudang and lokasi. The second updates qtyback per KonsinyasiDT
        ''' row, and the first failed check in either pass aborts the whole transaction before
        ''' anything is committed.
        ''' </summary>
        Private Sub postingPengembalianKonsinyasi()
            Dim cnPosting As New SqlConnection(HisConfiguration.ConnectionString)
            Dim sqlDA As SqlDataAdapter
            Dim sbSPName As New StringBuilder
            Dim sbSPNameTemp As New StringBuilder
            Dim sbSPNameUpdate As New StringBuilder
            Dim sbSPPengembalian As New StringBuilder
            Dim sbSPInsert As New StringBuilder
            Dim sqlCmdPosting As New SqlCommand
            Dim sqlCmd As New SqlCommand
            Dim sqlCmdPengembalian As New SqlCommand
            Dim i_index As Integer = 1
            Dim dt As DataTable
            Dim sqlTrans As SqlTransaction

            ' Stored procedure names: posting flag update, single detail row lookup, qtyback
            ' update, return row selection and history insert.
            sbSPName.Append("spfm_History_UpdatePengembalianPosting")
            sbSPNameTemp.Append("spfm_KonsinyasiDT_SelectOne")
            sbSPNameUpdate.Append("spfm_KonsinyasiDT_UpdateQtyBack")
            sbSPPengembalian.Append("spfm_History_SelectPengembalian")
            sbSPInsert.Append("spfm_History_KembaliKonsinyasi_InsertHistory")

            ' Despite its variable name, this command runs the history insert procedure. It
            ' executes only after all qtyback updates are done.
            With sqlCmdPengembalian
                .CommandText = sbSPInsert.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = cnPosting
                .Parameters.Add(New SqlParameter("@snokembali", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
            End With

            With sqlCmdPosting
                .CommandText = sbSPName.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = cnPosting
                .Parameters.Add(New SqlParameter("@snokembali", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
            End With

            ' sqlCmd selects the return rows; its result drives both passes below.
            With sqlCmd
                .CommandText = sbSPPengembalian.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = cnPosting
                .Parameters.Add(New SqlParameter("@snokembali", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
            End With

            dt = New DataTable("PengembalianTmp")
            sqlDA = New SqlClient.SqlDataAdapter(sqlCmd)

            cnPosting.Open()
            sqlTrans = cnPosting.BeginTransaction
            sqlCmdPosting.Transaction = sqlTrans
            sqlCmd.Transaction = sqlTrans
            sqlCmdPengembalian.Transaction = sqlTrans

            Try
                Dim ls_noTerima As String = String.Empty
                Dim ln_counter As Guid
                Dim ls_kdbrg As String = String.Empty
                Dim ls_noTerimaTmp As String = String.Empty
                Dim ls_kdbrgTmp As String = String.Empty
                Dim ld_qtyTerimaTmp As Double = 0
                Dim ld_faktorTmp As Double = 0
                Dim ld_qtyTmp As Double = 0
                Dim ld_qtyBack As Double = 0
                Dim ld_qtyBackTmp As Double = 0
                Dim ld_qtyTF As Double = 0
                Dim ld_qtyUpdate As Double = 0
                Dim dr As DataRow()
                Dim dritem As DataRow()
                Dim dicQtyLokasi As New Dictionary(Of String, Double)


                sqlDA.Fill(dt)
                dr = dt.Select

                ' First pass: it validates every row before any write, so a shortage is reported
                ' before the database is changed.
                i_index = 1

                If dr.Length > 0 Then

                    While i_index <= dr.Length

                        Dim sqlCmdItem As New SqlCommand

                        With sqlCmdItem
                            ' This procedure is called by literal name rather than through a
                            ' StringBuilder, one call per return row.
                            .CommandText = "spfm_SaldoInventoryByGdLokasi"
                            .CommandType = CommandType.StoredProcedure
                            .Connection = cnPosting
                            .Parameters.Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlTypes.SqlString(ProcessNull.GetString(dr(i_index - 1).Item("kdBarang")))))
                            .Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlTypes.SqlString(ProcessNull.GetString(dr(i_index - 1).Item("kdgudang")))))
                            .Parameters.Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlTypes.SqlString(ProcessNull.GetString(dr(i_index - 1).Item("kdlokasi")))))
                            .Transaction = sqlTrans
                        End With

                        Dim sqlDaItem As New SqlDataAdapter(sqlCmdItem)
                        Dim dtItem As New DataTable
                        sqlDaItem.Fill(dtItem)
                        Dim db_saldoQty As Double = 0 'jumlah Qty yang ada di inventory sesuain gudang&lokasi
                        Dim db_qtyPengembalian As Double = 0
                        Dim db_qtyLokasi As Double = 0
                        Dim ls_namabarang As String = ""
                        ' When the balance query returns no row, the balance stays 0, so any
                        ' positive return quantity for that location fails the check.
                        If dtItem.Rows.Count > 0 Then
                            db_saldoQty = ProcessNull.GetDouble(dtItem.Rows(0).Item("saldo"))
                        End If
                        db_qtyPengembalian = ProcessNull.GetDouble(dr(i_index - 1).Item("qtyback"))
                        ls_namabarang = ProcessNull.GetString(dr(i_index - 1).Item("nmbarang1"))
                        ' Rows that share an item, warehouse and location are added together
                        ' before they are compared with the balance.
                        Dim ls_keyLokasi As String = Trim(ProcessNull.GetString(dr(i_index - 1).Item("kdBarang"))) & "|" & Trim(ProcessNull.GetString(dr(i_index - 1).Item("kdgudang"))) & "|" & Trim(ProcessNull.GetString(dr(i_index - 1).Item("kdlokasi")))
                        ' Example: two rows for the same item and location with qtyback 3 and 4
                        ' against a saldo of 5. The first check compares 3 and passes, the second
                        ' compares 7 and throws.
                        If dicQtyLokasi.ContainsKey(ls_keyLokasi) Then
                            db_qtyLokasi = dicQtyLokasi(ls_keyLokasi)
                        End If
                        db_qtyLokasi = db_qtyLokasi + db_qtyPengembalian
                        dicQtyLokasi(ls_keyLokasi) = db_qtyLokasi
                        If db_saldoQty < db_qtyLokasi Then  'Melakukan cek qty sisa history, inventory pada lokasi
                            ' The message shows the item name and the available balance. Being
                            ' inside the Try, it triggers rollback, publishing and rethrow.
                            Throw New Exception(ls_namabarang + " pada gudang dan lokasi ini hanya ada " + CStr(db_saldoQty) + ", tidak mencukupi untuk transaksi ini.")
                        End If
                        i_index = i_index + 1
                    End While

                End If

                ' Second pass over the same rows, reached only when every location check passed.
                dritem = dt.Select

                If dritem.Length > 0 Then

                    For j_index As Integer = 1 To dritem.Length
                        ls_noTerima = CStr(dritem(j_index - 1).Item("noterima"))

                        ln_counter = dritem(j_index - 1).Item("counter")
                        ls_kdbrg = CStr(dritem(j_index - 1).Item("kdbarang"))
                        ld_qtyBack = CDbl(dritem(j_index - 1).Item("qtyback"))
                        Dim sqlCmdItem As New SqlCommand

                        With sqlCmdItem
                            .CommandText = sbSPNameTemp.ToString
                            .CommandType = CommandType.StoredProcedure
                            .Connection = cnPosting
                            .Transaction = sqlTrans
                            ' The detail row is located by its receipt number and counter Guid.
                            .Parameters.Add(New SqlParameter("@snoterima", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, ls_noTerima))
                            .Parameters.Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, ln_counter))
                        End With

                        Dim sqlDaItem As New SqlDataAdapter(sqlCmdItem)
                        Dim dtItem As New DataTable("konsinyasiTmp")
                        sqlDaItem.Fill(dtItem)
                        ' The values are reset per row. If the lookup returns nothing, the check
                        ' below becomes 0 - qtyBack, which fails for any positive return.
                        ld_qtyTerimaTmp = 0
                        ld_faktorTmp = 0
                        ld_qtyTmp = 0
                        ld_qtyBackTmp = 0

                        If dtItem.Rows.Count > 0 Then
                            ls_noTerimaTmp = ProcessNull.GetString(dtItem.Rows(0).Item("noterima"))
                            ld_qtyTerimaTmp = ProcessNull.GetDouble(dtItem.Rows(0).Item("qtyterima"))
                            ld_faktorTmp = ProcessNull.GetDouble(dtItem.Rows(0).Item("faktor"))
                            ld_qtyTmp = ProcessNull.GetDouble(dtItem.Rows(0).Item("qtytf"))
                            ld_qtyBackTmp = ProcessNull.GetDouble(dtItem.Rows(0).Item("qtyback"))
                        End If

                        ' The return must fit in what is neither exchanged nor already returned.
                        ' Example: qtyterima 10, faktor 12, qtytf 100, existing qtyback 5 and this
                        ' return 10 gives 120 - 100 - 5 - 10 = 5, which passes.
                        If ld_qtyTerimaTmp * ld_faktorTmp - ld_qtyTmp - ld_qtyBackTmp - ld_qtyBack >= 0 Then

                            ' The new cumulative qtyback is written, not the increment. In the
                            ' example above it becomes 15.
                            ld_qtyTF = ld_qtyBack + ld_qtyBackTmp

                            Dim sqlcmd2 As New SqlCommand
                            With sqlcmd2
                                .CommandText = sbSPNameUpdate.ToString
                                .CommandType = CommandType.StoredProcedure
                                .Connection = cnPosting
                                .Transaction = sqlTrans
                                .Parameters.Add(New SqlParameter("@snoterima", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Trim(ls_noTerima)))
                                .Parameters.Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, ln_counter))
                                .Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Trim(ls_kdbrg)))
                                .Parameters.Add(New SqlParameter("@fqtyback", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, ld_qtyTF))
                                .ExecuteNonQuery()
                            End With

                        Else
                            ' Throwing here rolls back qtyback updates already made for earlier
                            ' rows in this loop.
                            Throw New Exception("Maaf, Kuantitas Konsinyasi sudah tidak mencukupi untuk transaksi pengembalian ini.")
                        End If

                    Next

                End If

                ' History is inserted before the posting flag is set, and both happen only after
                ' every row has been updated.
                sqlCmdPengembalian.ExecuteNonQuery()
                sqlCmdPosting.ExecuteNonQuery()

                sqlTrans.Commit()

            Catch ex As Exception
                ' Rollback discards every qtyback update, the history insert and the posting flag
                ' as one unit before the exception is published and rethrown.
                sqlTrans.Rollback()
                ExceptionManager.Publish(ex)
                Throw
            Finally
                ' Cleanup runs whether posting committed or failed, so the connection opened above
                ' is always closed.
                sqlTrans.Dispose()
                sqlTrans = Nothing
                cnPosting.Close()
            End Try
        End Sub

    End Class
End Namespace
