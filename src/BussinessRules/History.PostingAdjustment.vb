' Posts one stock adjustment document inside a single SQL transaction. The adjustment lines come
' from the result set of the insert-history procedure. Each line is checked against the current
' balance for its kdgudang and kdlokasi. It then either updates or inserts the matching
' expiry-batch record, or checks the stock that has no expiry, and finally writes one history row.
' When all lines succeed, the posting-update procedure runs once and the transaction commits. Any
' exception rolls back every write made so far and is rethrown.
Imports System.Text
Imports System.Data.SqlClient
Imports DRAVANIX.Common

Namespace BussinessRules
Partial Public Class History : Inherits BRInteractionBase

    ''' <summary>
    ''' Reads the lines for _noTransaksi, then checks and writes each line in turn on one shared
    ''' connection and transaction. It returns nothing, and failure is signalled only by the
    ''' rethrown exception. Each line's checks read balances inside the same transaction, so they
    ''' see writes made earlier in this call.
    ''' </summary>
    Private Sub postingAdjustment()
        ' A new connection is made on every call, and the Finally block disposes it, so nothing is
        ' kept open between postings.
        Dim _AdjustConnect As New System.Data.SqlClient.SqlConnection(DRAVANIX.Common.HisConfiguration.ConnectionString)
        Dim _AdjUpdtComm As New System.Data.SqlClient.SqlCommand
        Dim _AdjInsComm As New System.Data.SqlClient.SqlCommand
        Dim queryB As New StringBuilder
        Dim queryC As New StringBuilder
        Dim _sdaAdjTmp As System.Data.SqlClient.SqlDataAdapter
        Dim _AdjTmp As DataTable
        Dim _sTransAdj As SqlTransaction
        Dim _index As Integer
        Dim _rows As DataRow()
        Dim _row As DataRow

        Dim kdbarang As String
        Dim expired As String
        Dim faktorC As Double
        Dim kdgudang As String
        Dim kdlokasi As String
        Dim tglAwal As DateTime
        Dim updaterAwal As String
        Dim nmbarangC As String
        Dim qtyKeluarC, qtyMasukC, saldoAwal As Double

        ' Only stored procedure names go into these builders. No SQL text is put together from
        ' values.
        queryB.Append("spfm_History_UpdateAdjustPosting")
        queryC.Append("spfm_History_Adjustment_InsertHistory")

        With _AdjUpdtComm
            .CommandText = queryB.ToString
            .CommandType = CommandType.StoredProcedure
            .Connection = _AdjustConnect

            ' The SqlParameter constructor takes _noTransaksi as the parameter value at this
            ' point, so the value must already be set before this method is called.
            .Parameters.Add(New SqlParameter("@snoadjust", SqlDbType.Char, 15, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, _noTransaksi))
        End With

        With _AdjInsComm
            .CommandText = queryC.ToString
            .CommandType = CommandType.StoredProcedure
            .Connection = _AdjustConnect
            ' This command is never executed directly. The adapter below uses it as its select
            ' command, and the rows it returns are the adjustment lines walked by the loop.
            .Parameters.Add(New SqlParameter("@snoadjust", SqlDbType.Char, 15, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, _noTransaksi))
        End With

        ' The connection must be open before BeginTransaction. Because the adapter finds it
        ' already open, Fill leaves it open instead of closing it after the read.
        _AdjustConnect.Open()
        _AdjTmp = New DataTable("AdjTmp")
        _sdaAdjTmp = New SqlDataAdapter(_AdjInsComm)
        ' Once a local transaction is pending, SqlClient rejects any command on this connection
        ' that lacks a matching Transaction. For this reason every command in this method,
        ' including the ones made per line, gets _sTransAdj.
        _sTransAdj = _AdjustConnect.BeginTransaction
        _AdjUpdtComm.Transaction = _sTransAdj
        _AdjInsComm.Transaction = _sTransAdj

        Try
            ' The lines are read inside the transaction, so the read is undone together with the
            ' writes on rollback.
            _sdaAdjTmp.Fill(_AdjTmp)
            ' Select with no filter returns every row of the table in table order.
            _rows = _AdjTmp.Select
            If _rows.Length > 0 Then
                ' The loop counter is 1-based and the array is 0-based, which is why the row is
                ' fetched at _index - 1.
                For _index = 1 To _rows.Length
                    _row = _rows(_index - 1)
                    ' These assignments convert from Object. A DBNull in any of these columns
                    ' fails the conversion, which sends control to the Catch block and rolls back
                    ' the whole document.
                    kdgudang = _row("kdgudang")
                    kdlokasi = _row("kdlokasi")
                    kdbarang = _row("kdbarang")
                    expired = _row("expired")
                    qtyKeluarC = _row("qtyKeluar")
                    qtyMasukC = _row("qtyMasuk")
                    faktorC = _row("faktor")
                    ' Each line gets its own timestamp, and this value goes only into the expiry
                    ' update or insert, not into the history row.
                    tglAwal = DateTime.Now
                    updaterAwal = Trim(_updater.Value)
                    nmbarangC = _row("nmdesc1")
                    ' Reset per line, so a line with no balance row is checked as if its balance
                    ' were zero.
                    saldoAwal = 0

                    ' Declared as Object, so the With block binds late. A wrong member name here
                    ' would only fail at run time.
                    Dim _comm As Object = New SqlCommand
                    With _comm
                        .CommandText = "spfm_SaldoInventoryByGdLokasi"
                        .CommandType = CommandType.StoredProcedure
                        .Connection = _AdjustConnect
                        .Parameters.Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, DRAVANIX.Common.ProcessNull.GetString(kdbarang)))
                        .Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, DRAVANIX.Common.ProcessNull.GetString(kdgudang)))
                        .Parameters.Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, DRAVANIX.Common.ProcessNull.GetString(kdlokasi)))
                        .Transaction = _sTransAdj
                    End With

                    ' The adapter runs on the open connection within the transaction, and so it
                    ' sees the expiry and history writes made for earlier lines of this document.
                    Dim _adaKInvAll As New SqlDataAdapter(_comm)
                    Dim _KInvAll As New DataTable
                    _adaKInvAll.Fill(_KInvAll)
                    ' Only the first row's saldo is used. With no rows, saldoAwal stays 0.
                    If _KInvAll.Rows.Count > 0 Then
                        saldoAwal = DRAVANIX.Common.ProcessNull.GetDouble(_KInvAll.Rows(0).Item("saldo"))
                    End If
                    ' Quantities are scaled by faktor before they are compared. For example, with
                    ' saldoAwal 10, qtyKeluar 3, faktor 4 and qtyMasuk 0, the result is 10 - 12 +
                    ' 0 = -2, so the line is rejected and nothing is posted.
                    If (saldoAwal - qtyKeluarC * faktorC + qtyMasukC * faktorC) < 0 Then
                        Throw New Exception(nmbarangC & " adjustment tidak boleh menghasilkan saldo minus " & (saldoAwal - qtyKeluarC * faktorC + qtyMasukC * faktorC) & ".")
                    End If

                    ' A non-blank expired sends the line down the batch path, which updates or
                    ' creates the record for this kdgudang, kdlokasi, kdbarang and expired. A
                    ' blank value instead checks the stock that has no expiry.
                    Dim _commExp As SqlCommand

                    ' Posting Adjustment Expired
                    If Len(Trim(expired)) > 0 Then
                        _commExp = New SqlCommand
                        With _commExp
                            .CommandText = "spfm_HistoryExpired_SelectOne"
                            .CommandType = CommandType.StoredProcedure
                            .Transaction = _sTransAdj
                            .Connection = _AdjustConnect
                            ' Unlike the update and insert below, these values are passed without
                            ' Trim.
                            .Parameters.Add(New SqlParameter("@kdGudang", SqlDbType.Char, 5, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, kdgudang))
                            .Parameters.Add(New SqlParameter("@kdLokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, kdlokasi))
                            .Parameters.Add(New SqlParameter("@kdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, kdbarang))
                            .Parameters.Add(New SqlParameter("@expired", SqlDbType.Char, 8, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, expired))
                        End With
                        Dim _adaExp As New SqlDataAdapter(_commExp)
                        Dim _Exp As New DataTable
                        _adaExp.Fill(_Exp)

                        ' When a batch record exists, the new totals are the stored totals plus
                        ' this line's scaled quantities. The update therefore writes cumulative
                        ' values, not deltas.
                        If _Exp.Rows.Count > 0 Then  ' Update History Expired
                            Dim histQtyMasuk As Double = _Exp.Rows(0).Item("qtymasuk")
                            Dim histQtyKeluar As Double = _Exp.Rows(0).Item("qtykeluar")
                            Dim qtyMskExp As Double = histQtyMasuk + (qtyMasukC * faktorC)
                            Dim qtyKlrExp As Double = histQtyKeluar + (qtyKeluarC * faktorC)
                            ' The batch balance is taken before this line's incoming quantity is
                            ' added, so a line that both adds and removes stock cannot cover its
                            ' own outflow. For example, with stored masuk 20 and keluar 15 the
                            ' balance is 5, and a line with qtyKeluar 2 and faktor 3 needs 6, so
                            ' it is rejected.
                            Dim saldo As Double = histQtyMasuk - histQtyKeluar
                            If saldo < (qtyKeluarC * faktorC) Then
                                ' The message rebuilds a date from expired by reading characters
                                ' 0-3, 4-5 and 6-7 as year, month and day. A value shorter than 8
                                ' characters makes Substring throw, which also ends in rollback.
                                Throw New Exception(nmbarangC & " dengan expired " & _
                                                        DateSerial(Convert.ToInt32(expired.Substring(0, 4)), Convert.ToInt32(expired.Substring(4, 2)), Convert.ToInt32(expired.Substring(6, 2))) & _
                                                        " pada gudang dan lokasi ini hanya ada " & saldo & _
                                                        ", tidak mencukupi untuk transaksi ini")
                            End If

                            '============ Update History Expired
                            Dim _commExpUp As New SqlCommand
                            ' Because qtyMskExp and qtyKlrExp already include the stored totals,
                            ' running this update twice for the same line would count the line
                            ' twice.
                            With _commExpUp
                                .CommandText = "spfm_HistoryExpired_Update"
                                .CommandType = CommandType.StoredProcedure
                                .Transaction = _sTransAdj
                                .Connection = _AdjustConnect
                                .Parameters.Add(New SqlParameter("@KdGudang", SqlDbType.Char, 5, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, Trim(kdgudang)))
                                .Parameters.Add(New SqlParameter("@KdLokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, Trim(kdlokasi)))
                                .Parameters.Add(New SqlParameter("@KdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, Trim(kdbarang)))
                                .Parameters.Add(New SqlParameter("@Expired", SqlDbType.Char, 8, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, Trim(expired)))
                                .Parameters.Add(New SqlParameter("@QtyMasuk", SqlDbType.Float, 8, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, qtyMskExp))
                                .Parameters.Add(New SqlParameter("@QtyKeluar", SqlDbType.Float, 8, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, qtyKlrExp))
                                .Parameters.Add(New SqlParameter("@Lupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, tglAwal))
                                .Parameters.Add(New SqlParameter("@Updater", SqlDbType.Char, 10, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, Trim(updaterAwal)))
                                .ExecuteNonQuery()
                            End With
                        Else '   AND THEN: INSERT History Expired
                            ' When no batch record exists, the new record starts from this line's
                            ' scaled quantities alone.
                            Dim qtyMskExp As Double = (qtyMasukC * faktorC)
                            Dim qtyKlrExp As Double = (qtyKeluarC * faktorC)

                            ' A batch with no record has a balance of 0, so any scaled outgoing
                            ' quantity above zero is refused and only incoming quantity can create
                            ' the record.
                            If qtyKlrExp > 0 Then
                                Throw New Exception(nmbarangC & " dengan expired " & _
                                                        DateSerial(Convert.ToInt32(expired.Substring(0, 4)), Convert.ToInt32(expired.Substring(4, 2)), Convert.ToInt32(expired.Substring(6, 2))) & _
                                                        " pada gudang dan lokasi ini hanya ada " & 0 & _
                                                        ", tidak mencukupi untuk transaksi ini")
                            End If

                            '===================== INSERT

                            Dim _commExpIns As New SqlCommand
                            With _commExpIns
                                .CommandText = "spfm_HistoryExpired_Insert"
                                .CommandType = CommandType.StoredProcedure
                                .Transaction = _sTransAdj
                                .Connection = _AdjustConnect
                                .Parameters.Add(New SqlParameter("@KdGudang", SqlDbType.Char, 5, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, Trim(kdgudang)))
                                .Parameters.Add(New SqlParameter("@KdLokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, Trim(kdlokasi)))
                                .Parameters.Add(New SqlParameter("@KdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, Trim(kdbarang)))
                                .Parameters.Add(New SqlParameter("@Expired", SqlDbType.Char, 8, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, Trim(expired)))
                                .Parameters.Add(New SqlParameter("@QtyMasuk", SqlDbType.Float, 8, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, qtyMskExp))
                                .Parameters.Add(New SqlParameter("@QtyKeluar", SqlDbType.Float, 8, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, qtyKlrExp))
                                .Parameters.Add(New SqlParameter("@Lupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, tglAwal))
                                .Parameters.Add(New SqlParameter("@Updater", SqlDbType.Char, 10, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, Trim(updaterAwal)))
                                .ExecuteNonQuery()
                            End With
                        End If
                    Else
                        ' The line has no expiry, so the code checks that enough of the item's
                        ' stock lies outside any expiry batch.
                        Dim saldoExp As Double = 0
                        Dim _commSaldoExp As Object = New SqlCommand

                        With _commSaldoExp
                            .CommandText = "spfm_SaldoInventoryByGdLokasiExpired"
                            .CommandType = CommandType.StoredProcedure
                            .Connection = _AdjustConnect
                            .Parameters.Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, DRAVANIX.Common.ProcessNull.GetString(kdbarang)))
                            .Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, DRAVANIX.Common.ProcessNull.GetString(kdgudang)))
                            .Parameters.Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, DRAVANIX.Common.ProcessNull.GetString(kdlokasi)))
                            ' This command also needs the pending transaction, or SqlClient
                            ' refuses to run it on this connection.
                            .Transaction = _sTransAdj
                        End With

                        Dim _adaExp As New SqlDataAdapter(_commSaldoExp)
                        Dim _Exp As New DataTable
                        _adaExp.Fill(_Exp)

                        ' Only the first row's saldo is used. With no rows, saldoExp stays 0, so
                        ' the whole of saldoAwal counts as stock with no expiry.
                        If _Exp.Rows.Count > 0 Then
                            saldoExp = DRAVANIX.Common.ProcessNull.GetDouble(_Exp.Rows(0).Item("saldo"))
                        End If

                        ' The check runs only when saldoAwal is above zero. For example, with
                        ' saldoAwal 10 and saldoExp 7, 3 units have no expiry, so qtyKeluar 2 with
                        ' faktor 2 (4 units) is rejected. When saldoAwal is zero or less, only the
                        ' earlier non-negative balance check applies.
                        If saldoAwal > 0 Then
                            If qtyKeluarC * faktorC > (saldoAwal - saldoExp) Then
                                Throw New Exception(nmbarangC & " pada gudang dan lokasi ini hanya ada " & _
                                                        (saldoAwal - saldoExp) & _
                                                        " yang tanpa expired, tidak mencukupi untuk transaksi ini")
                            End If
                        End If
                    End If

                    '============ INSERT History Posting Adjustment
                    Dim _commIns As New SqlCommand
                    ' One history row is written for every line that passed its checks. Its values
                    ' come straight from the line row, not from the variables above. Quantities
                    ' and faktor are passed unscaled, the date is the line's tglTransaksi rather
                    ' than the current time, and the updater is the row's own column rather than
                    ' _updater.
                    With _commIns
                        .CommandText = "spfm_History_Insert"
                        .CommandType = CommandType.StoredProcedure
                        .Transaction = _sTransAdj
                        .Connection = _AdjustConnect
                        ' CStr, CDate and CDbl on a DBNull column throw. This includes Keterangan,
                        ' even though its parameter is marked nullable, and any such failure rolls
                        ' back the document.
                        .Parameters.Add(New SqlParameter("@kdTransaksi_i", SqlDbType.Char, 5, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, CStr(_row("kdTransaksi"))))
                        .Parameters.Add(New SqlParameter("@noTransaksi_i", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, DRAVANIX.Common.ProcessNull.GetString(_row("noTransaksi"))))
                        .Parameters.Add(New SqlParameter("@tglTransaksi_i", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, CDate(_row("tglTransaksi"))))
                        .Parameters.Add(New SqlParameter("@kdGudang_i", SqlDbType.Char, 5, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, CStr(_row("kdgudang"))))
                        .Parameters.Add(New SqlParameter("@kdLokasi_i", SqlDbType.Char, 5, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, CStr(_row("kdlokasi"))))
                        .Parameters.Add(New SqlParameter("@satuan_i", SqlDbType.Char, 10, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, CStr(_row("satuan"))))
                        .Parameters.Add(New SqlParameter("@satuanAlt_i", SqlDbType.Char, 10, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, CStr(_row("satuankc"))))
                        .Parameters.Add(New SqlParameter("@kdBarang_i", SqlDbType.Char, 10, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, CStr(_row("kdBarang"))))
                        .Parameters.Add(New SqlParameter("@qtyMasuk_i", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, Nothing, "", DataRowVersion.Proposed, CDbl(_row("qtyMasuk"))))
                        .Parameters.Add(New SqlParameter("@qtyKeluar_i", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, Nothing, "", DataRowVersion.Proposed, CDbl(_row("qtyKeluar"))))
                        .Parameters.Add(New SqlParameter("@faktor_i", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, Nothing, "", DataRowVersion.Proposed, CDbl(_row("faktor"))))
                        ' The price columns pass through ProcessNull.GetDecimal rather than a
                        ' direct cast, unlike the text and quantity columns above.
                        .Parameters.Add(New SqlParameter("@hpr_i", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, DRAVANIX.Common.ProcessNull.GetDecimal(_row("hpr"))))
                        .Parameters.Add(New SqlParameter("@hprppn_i", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, DRAVANIX.Common.ProcessNull.GetDecimal(_row("hprppn"))))
                        .Parameters.Add(New SqlParameter("@harga_i", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, DRAVANIX.Common.ProcessNull.GetDecimal(_row("harga"))))
                        .Parameters.Add(New SqlParameter("@hargaSatKcl_i", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, DRAVANIX.Common.ProcessNull.GetDecimal(_row("hargaSatKcl"))))
                        .Parameters.Add(New SqlParameter("@Keterangan_i", SqlDbType.NVarChar, 255, ParameterDirection.Input, True, Nothing, Nothing, "", DataRowVersion.Proposed, CStr(_row("Keterangan"))))
                        .Parameters.Add(New SqlParameter("@updater_i", SqlDbType.Char, 10, ParameterDirection.Input, False, Nothing, Nothing, "", DataRowVersion.Proposed, CStr(_row("updater"))))
                        .ExecuteNonQuery()
                    End With
                Next _index
            End If


            ' This runs once after the loop, and also when the document returned no lines, so the
            ' posting update can commit even with nothing written to history.
            _AdjUpdtComm.ExecuteNonQuery()
            ' The commit is reached only if every line and the posting update succeeded. Until
            ' then, no partial posting is visible outside the transaction.
            _sTransAdj.Commit()
        Catch ex As Exception
            ' Rollback undoes the expiry and history writes of all earlier lines. The exception is
            ' published and then passed on to the caller.
            _sTransAdj.Rollback()
            ' Throw without an argument keeps the original stack trace after the exception has
            ' been published.
            ExceptionManager.Publish(ex)
            Throw
        Finally
            ' This cleanup runs on both success and failure. Disposing the connection closes it,
            ' and the commands and adapters above are left without their own Dispose calls.
            _sTransAdj.Dispose()
            _sTransAdj = Nothing
            _AdjustConnect.Dispose()
        End Try

    End Sub

End Class
End Namespace
