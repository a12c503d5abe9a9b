' Posts three kinds of stock transaction, each keyed by the _noTransaksi field: purchase returns,
' free (non-prescription) sales and prescription returns. Each routine runs its stored procedures
' on one connection inside one SqlTransaction, commits only if every call succeeds, and otherwise
' rolls back, publishes the exception and rethrows it. Purchase returns and free sales first
' compare each detail line with the stock balance of its item, warehouse and location. That check
' uses QtyOfSameItem, so the quantity compared covers every line of the same item. Prescription
' returns instead require fResepExists to find the posted prescription before anything is written.
Imports System
Imports DRAVANIX.Common
Imports DRAVANIX.Medinfras.Common
Imports System.Data.SqlClient
Imports System.Data
Imports System.Text

Namespace BussinessRules
Partial Public Class History
    Inherits BRInteractionBase

#Region "Member Variables"

#End Region

#Region "Retur Pembelian"

    ''' <summary>
    ''' Posts a purchase return. It reads the return's detail lines and checks each line against the
    ''' stock balance before any transaction exists. Only if every line passes does it run the two
    ''' posting procedures together in one transaction.
    ''' </summary>
    Private Sub postingReturPembelian()
        Dim sqlTransaction As SqlTransaction = Nothing
        Dim conn As New SqlConnection(HisConfiguration.ConnectionString)
        Dim sqlCommand As New SqlCommand
        Dim sqlCommand1 As New SqlCommand

        Dim spsbb As New StringBuilder
        Dim sqlcomm_dtReturBarang As New StringBuilder

        ' These two procedure names are the posting steps. They run in this order inside the
        ' transaction further down.
        spsbb.Append("spfm_History_UpdateReturPembPosting")
        sqlcomm_dtReturBarang.Append("spfm_History_ReturPemb_InsertHistory")

        With sqlCommand
            .CommandText = spsbb.ToString
            .CommandType = CommandType.StoredProcedure
            .Connection = conn
            .Parameters.Add(New SqlParameter("@snoretur", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
        End With

        With sqlCommand1
            .CommandText = sqlcomm_dtReturBarang.ToString
            .CommandType = CommandType.StoredProcedure
            .Connection = conn
            .Parameters.Add(New SqlParameter("@snoretur", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
        End With

        ' Loads the return's detail lines. Each row must carry kdBarang, kdgudang, kdlokasi, qty
        ' and nmdesc1, because the stock check below reads all of them.
        Dim sqlcommDtBrg As New SqlCommand
        With sqlcommDtBrg
            .CommandText = "spfm_History_SelectDtReturPemb"
            .CommandType = CommandType.StoredProcedure
            .Connection = conn
            .Parameters.Add(New SqlParameter("@snoTransaksi", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
        End With
        ' The connection is opened here and stays open through the stock checks and the posting
        ' transaction. The Finally block closes it.
        conn.Open()
        Dim dt1 As New DataTable("fm_distribusidt")
        Dim da1 As New SqlDataAdapter(sqlcommDtBrg)
        da1.Fill(dt1)

        ' A counter that starts at 1 walks the 0-based row array, so row ix - 1 is the current
        ' line.
        Dim drdt() = dt1.Select
        Dim ix As Integer = 1
        If drdt.Length > 0 Then
            Do While ix <= drdt.Length
                Dim sqlcommCekSaldo = New SqlCommand
                Dim dr2 = drdt(ix - 1)
                With sqlcommCekSaldo
                    .CommandText = "spfm_SaldoInventoryByGdLokasi"
                    .CommandType = CommandType.StoredProcedure
                    .Connection = conn
                    ' The parameter sizes (10, 5 and 5 characters) must match the procedure's char
                    ' parameters for item, warehouse and location codes.
                    .Parameters.Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlTypes.SqlString(ProcessNull.GetString(dr2.Item("kdBarang")))))
                    .Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlTypes.SqlString(ProcessNull.GetString(dr2.Item("kdgudang")))))
                    .Parameters.Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlTypes.SqlString(ProcessNull.GetString(dr2.Item("kdlokasi")))))
                    ' sqlTransaction is still Nothing at this point, so the balance query runs
                    ' outside any transaction, before posting starts.
                    .Transaction = sqlTransaction
                    Dim da5 As New SqlDataAdapter(sqlcommCekSaldo)

                    Dim dtCekSaldo5 As New DataTable
                    da5.Fill(dtCekSaldo5)
                    Dim SaldoBrg As Double = 0
                    Dim QtyBrg As Double = 0
                    Dim Saldo As Double = 0
                    Dim SaldoAkhir As Double = 0
                    Dim nmBrg As String
                    ' If the balance procedure returns no row, the balance stays 0. Any positive
                    ' quantity then fails the check.
                    If dtCekSaldo5.Rows.Count > 0 Then
                        SaldoBrg = ProcessNull.GetDouble(dtCekSaldo5.Rows(0).Item("saldo"))
                    End If
                    QtyBrg = QtyOfSameItem(drdt, dr2, "qty")
                    nmBrg = ProcessNull.GetString(dr2.Item("nmdesc1"))
                    ' Each line is compared against the location balance using the total quantity
                    ' of the same item over all lines. Example: balance 3 and qty 5
                    ' throws a message that names the item and 3.
                    If SaldoBrg < QtyBrg Then
                        ' This check sits outside the Try block, so the Finally block will not
                        ' close the connection. It is closed here before the exception leaves the
                        ' method, and nothing has been written yet.
                        conn.Close()
                        Throw New Exception(nmBrg & " pada gudang dan lokasi ini hanya ada " & SaldoBrg & ", tidak mencukupi untuk transaksi ini")
                    End If
                End With
                ix = ix + 1
            Loop
        End If

        ' The transaction starts only after every line has passed the check. Both posting commands
        ' are enlisted so they commit or roll back together.
        sqlTransaction = conn.BeginTransaction
        sqlCommand.Transaction = sqlTransaction
        sqlCommand1.Transaction = sqlTransaction

        Try
            sqlCommand.ExecuteNonQuery()
            sqlCommand1.ExecuteNonQuery()
            sqlTransaction.Commit()
        Catch ex As Exception
            ' Rolling back undoes the first procedure if the second one fails. Plain Throw keeps
            ' the original stack trace after the exception is published.
            sqlTransaction.Rollback()
            ExceptionManager.Publish(ex)
            Throw
        Finally
            ' This runs on success and on failure alike. It releases the transaction and closes
            ' the connection opened earlier.
            sqlTransaction.Dispose()
            sqlTransaction = Nothing
            conn.Close()
        End Try
    End Sub

#End Region

#Region "Penjualan Bebas"
    ''' <summary>
    ''' Posts a free sale inside one transaction. Steps in order: mark the sale header as posted,
    ''' then check stock and update cost for each line, then insert the cash helper record, then
    ''' write history. A shortage on any line rolls back the header update as well.
    ''' </summary>
    Private Sub postingPenjualanBebas()
        Dim conn As New SqlConnection(HisConfiguration.ConnectionString)
        Dim sqlcomm_updtHpp As New SqlCommand
        Dim sqlcommdt As New SqlCommand

        Dim spsbb As New StringBuilder
        Dim str_reqdt As New StringBuilder
        Dim str_seldt As New StringBuilder
        Dim str_reqhd As New StringBuilder
        Dim strInsertKBBS As New StringBuilder
        Dim sqlcomm_dtReturBarang As New StringBuilder
        Dim i As Integer

        sqlcomm_dtReturBarang.Append("spfm_HistoryResep_InsertPenjualanBebas")
        spsbb.Append("spfm_SaldoInventoryByGdLokasi")
        strInsertKBBS.Append("spfm_History_InsertPenjualanResepBBS")
        str_reqhd.Append("spfm_History_PenjualanBebas_UpdateHPP")
        str_reqdt.Append("spfm_History_Penjualan_UpdateHDResepBBS")
        str_seldt.Append("spfm_History_SelectDtResepBBS")

        ' Reads the sale's detail lines before the transaction begins. Rows need kdBarang,
        ' kdgudang, kdlokasi, hasil, hargastock and nmdesc1.
        With sqlcommdt
            .CommandText = str_seldt.ToString
            .CommandType = CommandType.StoredProcedure
            .Connection = conn
            .Parameters.Add(New SqlParameter("@sNotranDt", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
        End With
        conn.Open()
        Dim dt As New DataTable("fm_resepdt")
        Dim da As New SqlDataAdapter(sqlcommdt)
        da.Fill(dt)
        Dim drdt() = dt.Select
        Dim sqlTransaction As SqlTransaction
        ' Every command from here on is given this transaction. The stock reads in the loop
        ' therefore see the header update made just before them.
        sqlTransaction = conn.BeginTransaction
        sqlcomm_updtHpp.Transaction = sqlTransaction
        Try
            Dim sqlcommans As New SqlCommand
            With sqlcommans
                .CommandText = str_reqdt.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = conn

                .Parameters.Add(New SqlParameter("@snotran", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
                ' Sets the header's posting flag to true. It runs first, and the rollback undoes
                ' it if any later step throws.
                .Parameters.Add(New SqlParameter("@bPosting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, New SqlTypes.SqlBoolean(True)))
                .Transaction = sqlTransaction
                .ExecuteNonQuery()
            End With

            i = 1
            ' Each line is first checked against its location balance, then its cost is updated.
            ' Lines of the same item are each checked against that item's full total. Example: two
            ' lines of one item with 2 and 3 against a balance of 4 fail on the first line, since
            ' 4 < 5.
            If drdt.Length > 0 Then
                Do While i <= drdt.Length
                    Dim sqlcommCekSaldo = New SqlCommand
                    Dim sqlcommHpp = New SqlCommand
                    Dim dr2 = drdt(i - 1)
                    With sqlcommCekSaldo
                        .CommandText = spsbb.ToString
                        .CommandType = CommandType.StoredProcedure
                        .Connection = conn
                        .Parameters.Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlTypes.SqlString(ProcessNull.GetString(dr2.Item("kdBarang")))))
                        .Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlTypes.SqlString(ProcessNull.GetString(dr2.Item("kdgudang")))))
                        .Parameters.Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlTypes.SqlString(ProcessNull.GetString(dr2.Item("kdlokasi")))))
                        .Transaction = sqlTransaction
                        Dim da5 As New SqlDataAdapter(sqlcommCekSaldo)

                        Dim dtCekSaldo5 As New DataTable
                        da5.Fill(dtCekSaldo5)
                        Dim SaldoBrg As Double = 0
                        Dim QtyBrg As Double = 0
                        Dim nmBrg As String
                        If dtCekSaldo5.Rows.Count > 0 Then
                            SaldoBrg = ProcessNull.GetDouble(dtCekSaldo5.Rows(0).Item("saldo"))
                        End If
                        ' For a sale, the quantity checked is the "hasil" column, not "qty", added
                        ' up over all lines of the same item, warehouse and location.
                        QtyBrg = QtyOfSameItem(drdt, dr2, "hasil")
                        nmBrg = ProcessNull.GetString(dr2.Item("nmdesc1"))
                        ' This throw is inside the Try block. The Catch rolls back everything done
                        ' so far in this sale.
                        If SaldoBrg < QtyBrg Then
                            Throw New Exception(nmBrg & " pada gudang dan lokasi ini hanya ada " & SaldoBrg & ", tidak mencukupi untuk transaksi ini")
                        End If
                    End With

                    ' Sends the line's hargastock as the item cost for this sale number. It runs
                    ' once per line, so an item on several lines is updated once for each of them.
                    With sqlcommHpp
                        .CommandText = str_reqhd.ToString
                        .CommandType = CommandType.StoredProcedure
                        .Connection = conn
                        .Parameters.Add(New SqlParameter("@snoresep", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
                        .Parameters.Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlTypes.SqlString(ProcessNull.GetString(dr2.Item("kdBarang")))))
                        ' Money parameter with precision 19 and scale 4. The decimal from
                        ' hargastock is wrapped in SqlMoney.
                        .Parameters.Add(New SqlParameter("@curhpr", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlTypes.SqlMoney(ProcessNull.GetDecimal(dr2.Item("hargastock")))))
                        .Transaction = sqlTransaction
                        .ExecuteNonQuery()
                    End With
                    i = i + 1
                Loop
            End If

            'insert kas bantu bebas
            Dim sqlcomInsKBBS As New SqlCommand
            ' Runs after all lines pass. It is keyed only by the transaction number, so the
            ' procedure reads the lines itself.
            With sqlcomInsKBBS
                .CommandText = strInsertKBBS.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = conn
                .Parameters.Add(New SqlParameter("@sNotransaksiHis", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
                .Transaction = sqlTransaction
                .ExecuteNonQuery()
            End With
            Dim sqlcommPosting As New SqlCommand
            With sqlcommPosting
                .CommandText = sqlcomm_dtReturBarang.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = conn
                .Parameters.Add(New SqlParameter("@sNotransaksiHis", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
                ' The last step records the history. It passes whether payment is included, the
                ' current local time as the update time, and the updating user from the class
                ' fields.
                .Parameters.Add(New SqlParameter("@bmasukpembayaran", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _masukpembayaran))
                .Parameters.Add(New SqlParameter("@dalupdate", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, New SqlTypes.SqlDateTime(Date.Now)))
                .Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _updater))
                .Transaction = sqlTransaction
                .ExecuteNonQuery()
            End With
            sqlTransaction.Commit()
        Catch ex As Exception
            ' A failure anywhere after the transaction began, including a stock shortage, undoes
            ' the header flag, cost updates and inserts. The exception is then published and
            ' rethrown.
            sqlTransaction.Rollback()
            ExceptionManager.Publish(ex)
            Throw
        Finally
            sqlTransaction.Dispose()
            sqlTransaction = Nothing
            conn.Close()
        End Try
    End Sub

#End Region

#Region "Retur Resep"

    ''' <summary>
    ''' Posts a prescription return. It first confirms, on its own connection, that the return
    ''' refers to a posted prescription. It then runs the two posting procedures in one transaction.
    ''' </summary>
    Private Sub postingReturResep()
        Dim msg As String = "Retur Resep tidak bisa di-posting; resep tidak ditemukan atau belum di posting atau status pasien sudah ditutup"
        Dim conn As New SqlConnection(HisConfiguration.ConnectionString)
        Dim sqlCommand As New SqlCommand


        Dim spsbb As New StringBuilder
        Dim spkstok As New StringBuilder
        Dim sqlCommand1 As New SqlCommand
        ' The existence check runs before this method opens its connection. Failing it publishes
        ' and throws the message, and the database is not touched.
        If fResepExists() = False Then
            Dim exResep As New Exception(msg)
            ExceptionManager.Publish(exResep)
            Throw exResep
        End If


        ' The two steps are updating the return's posting state and inserting its history. Both
        ' are keyed by the same document number.
        spsbb.Append("spfm_History_UpdateReturRspPosting")
        spkstok.Append("spfm_History_ReturRsp_InsertHistory")

        With sqlCommand
            .CommandText = spsbb.ToString
            .CommandType = CommandType.StoredProcedure
            .Connection = conn
            .Parameters.Add(New SqlParameter("@snobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
        End With

        With sqlCommand1
            .CommandText = spkstok.ToString
            .CommandType = CommandType.StoredProcedure
            .Connection = conn
            .Parameters.Add(New SqlParameter("@snobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
        End With

        conn.Open()

        Dim sqlTransaction As SqlTransaction
        sqlTransaction = conn.BeginTransaction
        sqlCommand.Transaction = sqlTransaction
        sqlCommand1.Transaction = sqlTransaction

        Try
            ' No stock check happens here, unlike the other two routines. Only the two procedures
            ' run, and a failure in either rolls back both.
            sqlCommand.ExecuteNonQuery()
            sqlCommand1.ExecuteNonQuery()
            sqlTransaction.Commit()
        Catch ex As Exception
            sqlTransaction.Rollback()
            ExceptionManager.Publish(ex)
            Throw
        Finally
            sqlTransaction.Dispose()
            sqlTransaction = Nothing
            conn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The column's total over the lines of rows that hold row's item, warehouse and location.
    ''' </summary>
    Private Shared Function QtyOfSameItem(ByVal rows() As DataRow, ByVal row As DataRow, ByVal column As String) As Double
        ' Adds up the given column over every row whose item, warehouse and location codes all
        ' equal those of row. Because row is itself in rows, its own value is counted. Example:
        ' lines of the same item with 2 and 3 give 5 for each of them. An empty array gives 0.
        Dim total As Double = 0
        For Each drSama As DataRow In rows
            ' All three codes pass through ProcessNull.GetString before comparing, so null and
            ' non-null cells are compared in converted form. Comparison is ordinal string
            ' equality, so codes differing only in padding or case count as different items.
            If ProcessNull.GetString(drSama.Item("kdBarang")) = ProcessNull.GetString(row.Item("kdBarang")) AndAlso ProcessNull.GetString(drSama.Item("kdgudang")) = ProcessNull.GetString(row.Item("kdgudang")) AndAlso ProcessNull.GetString(drSama.Item("kdlokasi")) = ProcessNull.GetString(row.Item("kdlokasi")) Then
                total = total + ProcessNull.GetDouble(drSama.Item(column))
            End If
        Next
        Return total
    End Function

    ''' <summary>
    ''' Returns True when the return document named by _noTransaksi links to a prescription header
    ''' whose posting flag is 1. The link is fm_hdreturrsp.buktirsp matching fm_hdresep.noresep.
    ''' </summary>
    Private Function fResepExists() As Boolean
        ' An inner join, so a return with no matching prescription, or one matching only an
        ' unposted prescription, yields no row and the result is False.
        Dim sSQL As String = "Select a.noresep from fm_hdresep a Inner Join fm_hdreturrsp b On a.noresep = b.buktirsp where a.posting = 1 and b.nobukti = @nobukti"

        Dim conn As New SqlConnection(HisConfiguration.ConnectionString)
        Dim cmd As New SqlCommand(sSQL, conn)
        Dim fExists As Boolean = False
        conn.Open()
        cmd.Parameters.Add("@nobukti", _noTransaksi.Value)
        ' CloseConnection makes closing the reader also close this method's connection. The result
        ' is just whether a first row could be read.
        Dim sdr As SqlDataReader = cmd.ExecuteReader(CommandBehavior.CloseConnection)
        fExists = sdr.Read
        sdr.Close()

        Return fExists
    End Function

#End Region

End Class
End Namespace
