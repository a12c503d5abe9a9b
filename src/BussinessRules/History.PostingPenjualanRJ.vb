' Posts pharmacy transactions for the History business object: a cash purchase return and a paid
' outpatient sale. Each posting checks every detail row's quantity against the stock balance for
' its item, warehouse and location. It then runs its stored procedures inside one SQL transaction
' that is committed only if every step succeeds; otherwise the work is rolled back, published and
' rethrown. Both postings take the transaction number from _noTransaksi and the updater from
' _updater. The sale posting also uses _noReg and _masukpembayaran, and first verifies the
' registration through IsRegOpen. Each posting opens its own connection from the configured
' connection string, while SelectOneNeedApproval uses the shared _mainConnection.
Imports System.Data.SqlTypes
Imports System.Text
Imports DRAVANIX.Common
Imports DRAVANIX.Medinfras.Common
Imports DRAVANIX.Medinfras.Common.Intf

Namespace BussinessRules
    Partial Public Class History
        Inherits BRInteractionBase

#Region "Members"
#End Region

#Region "aktivitas posting setelah return pembayaran cash ke Penjualan RJ / POA"
        ''' <summary>
        ''' Posts the cash purchase return identified by _noTransaksi. Every returned row is checked
        ''' for enough stock first, and only when all rows pass are the return update and the
        ''' history insert run together in one transaction.
        ''' </summary>
        Private Sub postingReturPembCash()
            ' Dedicated connection separate from _mainConnection, so the transaction opened below
            ' covers only this posting's two commands.
            Dim connPostingReturn As New SqlClient.SqlConnection(DRAVANIX.Common.HisConfiguration.ConnectionString)
            Dim trans As SqlClient.SqlTransaction
            Dim cmdPosting As New SqlClient.SqlCommand
            Dim sqlcmd As SqlClient.SqlCommand
            Dim oAdapter As SqlClient.SqlDataAdapter

            Dim strNoReturPostingSQL As New StringBuilder
            Dim strInsertHistorySQL As New StringBuilder
            Dim cmdInsertHistoryPosting As New SqlClient.SqlCommand

            Dim i As Integer = 1

            With strNoReturPostingSQL
                .Append("spfm_History_UpdateReturPembCashPosting")
            End With
            With strInsertHistorySQL
                .Append("spfm_History_ReturPembCash_InsertHistory")
            End With

            ' Marks the return as posted through the update procedure. The last argument of each
            ' long SqlParameter constructor is the value sent: here the return number and the
            ' updater.
            With cmdPosting
                .CommandText = strNoReturPostingSQL.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = connPostingReturn
                .Parameters.Add(New SqlClient.SqlParameter("@snoretur", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
                .Parameters.Add(New SqlClient.SqlParameter("@susrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))
            End With

            ' Writes the history record for the same return number. It runs after cmdPosting,
            ' inside the same transaction.
            With cmdInsertHistoryPosting
                .CommandText = strInsertHistorySQL.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = connPostingReturn
                .Parameters.Add(New SqlClient.SqlParameter("@snoretur", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
            End With

            ' ------- MULAI PATCH -------
            ' ------- tanggal 7 Maret 09 -------
            ' periksa stock pada lokasi gudang apakah mencukupi, atau sudah pernah transfer
            sqlcmd = New SqlClient.SqlCommand
            ' Loads the return's detail rows. The adapter's Fill opens and closes the still-closed
            ' connection itself, so these rows and the stock checks below are read before any
            ' transaction exists.
            With sqlcmd
                .CommandText = "spfm_History_SelectDtReturPembCash"
                .CommandType = CommandType.StoredProcedure
                .Connection = connPostingReturn
                .Parameters.Add(New SqlClient.SqlParameter("@snoTransaksi", SqlDbType.NVarChar, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
            End With

            Dim oData As New DataTable("fm_dtreturcash")
            oAdapter = New SqlClient.SqlDataAdapter(sqlcmd)
            oAdapter.Fill(oData)
            Dim rowData() As DataRow = oData.Select
            Dim dRow As DataRow
            i = 1
            If rowData.Length > 0 Then
                ' Walks the rows with a 1-based counter that indexes rowData(i - 1). An empty
                ' result skips the loop and goes straight to posting.
                Do While (i <= rowData.Length)

                    Dim cmd As New SqlClient.SqlCommand
                    Dim qty, saldo, sisa, jumlah As Double
                    Dim nama As String
                    dRow = rowData(i - 1)
                    With cmd
                        .CommandText = "spfm_SaldoInventoryByGdLokasi"
                        .CommandType = CommandType.StoredProcedure
                        .Connection = connPostingReturn
                        ' The balance lookup is keyed by item, warehouse and location taken from
                        ' the detail row; ProcessNull turns null columns into strings.
                        .Parameters.Add(New SqlClient.SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(ProcessNull.GetString(dRow("kdBarang")))))
                        .Parameters.Add(New SqlClient.SqlParameter("@skdgudang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(ProcessNull.GetString(dRow("kdgudang")))))
                        .Parameters.Add(New SqlClient.SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(ProcessNull.GetString(dRow("kdlokasi")))))
                        .Transaction = trans
                        Dim oAdapterSaldo As New SqlClient.SqlDataAdapter(cmd)
                        Dim oDataSaldo As New DataTable
                        oAdapterSaldo.Fill(oDataSaldo)
                        saldo = 0
                        qty = 0
                        sisa = 0
                        jumlah = 0
                        ' When no balance row comes back, saldo stays 0, so any positive quantity
                        ' fails the check below.
                        If oDataSaldo.Rows.Count > 0 Then
                            saldo = ProcessNull.GetDouble(oDataSaldo.Rows(0).Item("saldo"))
                        End If

                        qty = ProcessNull.GetDouble(dRow("qty"))
                        nama = ProcessNull.GetString(dRow("nmbarang1"))

                        ' The comparison is strict: saldo 4 with qty 4 passes, while saldo 3 with
                        ' qty 4 throws with the item name and the available amount. The throw
                        ' happens before the connection is opened, so nothing has been written for
                        ' any row.
                        If saldo < qty Then
                            Throw New Exception(nama & " pada gudang dan lokasi ini hanya ada " & saldo & ", tidak mencukupi untuk transaksi ini.")
                        End If
                    End With
                    i = i + 1
                Loop
            End If

            ' ------- SAMPAI DI SINI -------

            connPostingReturn.Open()
            ' The transaction begins only after all stock checks have passed. Both posting
            ' commands are enlisted so they commit or roll back together.
            trans = connPostingReturn.BeginTransaction
            cmdPosting.Transaction = trans
            cmdInsertHistoryPosting.Transaction = trans
            Try
                cmdPosting.ExecuteNonQuery()
                cmdInsertHistoryPosting.ExecuteNonQuery()

                trans.Commit()
            Catch ex As Exception
                ' Any failure undoes both commands, is published to ExceptionManager and is
                ' rethrown unchanged to the caller.
                trans.Rollback()
                ExceptionManager.Publish(ex)
                Throw
            Finally
                ' Runs on success and failure alike, releasing the transaction and closing the
                ' connection.
                trans.Dispose()
                trans = Nothing
                connPostingReturn.Close()
            End Try
        End Sub
#End Region

#Region "Private Functions : checking close periode other module"

        ''' <summary>
        ''' Returns the rows of spfm_SelectItemNeedApproval for a prescription number, the object's
        ''' _noReg and the app value, using the shared _mainConnection opened around the fill. If
        ''' anything fails, the exception is only published and the function returns Nothing to the
        ''' caller.
        ''' </summary>
        Public Function SelectOneNeedApproval(ByVal noResep As String, ByVal app As String) As DataTable
            Dim cmdResep As New SqlClient.SqlCommand
            With cmdResep
                .CommandText = "spfm_SelectItemNeedApproval"
                .CommandType = CommandType.StoredProcedure
            End With

            Dim oData As New DataTable("fm_hdresep")
            Dim oAdapter As New SqlClient.SqlDataAdapter(cmdResep)
            cmdResep.Connection = _mainConnection

            Try
                With cmdResep
                    .Parameters.Add(New SqlClient.SqlParameter("@noresep", noResep))
                    .Parameters.Add(New SqlClient.SqlParameter("@noreg", _noReg))
                    .Parameters.Add(New SqlClient.SqlParameter("@app", app))
                End With
                _mainConnection.Open()
                oAdapter.Fill(oData)

                Return oData
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                ' Closes the shared connection even after a failure, because opening an already
                ' open connection on a later call would throw.
                _mainConnection.Close()
                cmdResep.Dispose()
                oAdapter.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Treats the registration as postable when SelectForValidationBayar returns at least one
        ''' row for it; zero rows yields False.
        ''' </summary>
        Private Function IsRegOpen(ByVal regNo As String) As Boolean
            Dim oReg As New Registrasi(DRAVANIX.Common.HisConfiguration.ConnectionString)
            oReg.noreg = New SqlString(regNo)
            Dim dt As DataTable = oReg.SelectForValidationBayar
            Return dt.Rows.Count > 0
        End Function

        ''' <summary>
        ''' Same rule as IsRegOpen, but using the RawatDarurat.Registrasi class.
        ''' </summary>
        Private Function IsRegOpenRd(ByVal regNo As String) As Boolean
            Dim oReg As New RawatDarurat.Registrasi(DRAVANIX.Common.HisConfiguration.ConnectionString)
            oReg.NoReg = New SqlString(regNo)
            Dim dt As DataTable = oReg.SelectForValidationBayar
            Return dt.Rows.Count > 0
        End Function

        ''' <summary>
        ''' Returns the trimmed KdPoli of the current-record registration, or Nothing when
        ''' SelectForInfoReg finds no row.
        ''' </summary>
        Private Function strPoliReg(ByVal regNo As String) As String
            Dim oReg As New Registrasi(DRAVANIX.Common.HisConfiguration.ConnectionString)
            oReg.noreg = New SqlString(regNo)
            If (oReg.SelectForInfoReg(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0) Then
                Return oReg.KdPoli.Value.Trim
            Else
                Return Nothing
            End If
        End Function
#End Region

#Region "aktivitas posting setelah Penjualan RJ / POA di bayar"
        ''' <summary>
        ''' Posts a paid outpatient sale. After the registration check, it updates the header,
        ''' checks stock and updates the cost price row by row, then inserts the history header and
        ''' detail and calls writeTopmedisrj, all in one transaction.
        ''' </summary>
        Private Sub postingPenjualanRJ()
            ' When the registration fails the check, the error is only published and the sub
            ' returns. The caller therefore sees no exception, and nothing is posted.
            If Not IsRegOpen(Trim(_noReg.Value)) Then
                ExceptionManager.Publish(New Exception("Nomor Registrasi: " & Trim(_noReg.Value) & " sudah void atau sudah ada pembayaran; data tidak bisa di posting"))
                Exit Sub
            End If
            Dim connPosting As New SqlClient.SqlConnection(DRAVANIX.Common.HisConfiguration.ConnectionString)
            Dim sqlCommandInsertHistory As New SqlClient.SqlCommand
            Dim sqlCommandUpdateDtTrans As New SqlClient.SqlCommand

            Dim strSQLUpdateFarmasi As New StringBuilder
            Dim strSQLCheckAvailableItem As New StringBuilder
            Dim strSQLHDInsertHistory As New StringBuilder
            Dim strSQLSaldoInventory As New StringBuilder
            Dim strSQLDtInsertHistory As New StringBuilder
            Dim strSQLUpdateTrans As New StringBuilder

            ' This command runs the header update procedure with @bPosting set to True, and it is
            ' the first statement executed in the transaction.
            With sqlCommandInsertHistory
                strSQLDtInsertHistory.Append("spfm_HistoryResep_InsertPenjualanRJ")
                strSQLHDInsertHistory.Append("spfm_History_InsertPenjualanResep")
                strSQLSaldoInventory.Append("spfm_SaldoInventoryByGdLokasi")
                strSQLUpdateFarmasi.Append("spfm_History_Penjualan_UpdateHPP")
                strSQLUpdateTrans.Append("spfm_History_Penjualan_UpdateHDResep")
                strSQLCheckAvailableItem.Append("spfm_History_SelectDtResep")

                sqlCommandInsertHistory.CommandText = strSQLUpdateTrans.ToString
                sqlCommandInsertHistory.CommandType = CommandType.StoredProcedure
                sqlCommandInsertHistory.Connection = connPosting
                sqlCommandInsertHistory.Parameters.Add(New SqlClient.SqlParameter("@snotran", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
                sqlCommandInsertHistory.Parameters.Add(New SqlClient.SqlParameter("@bPosting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, New SqlBoolean(True)))
            End With

            ' Runs the detail-select procedure for the same transaction number; its rows drive the
            ' stock-check and cost-update loop.
            With sqlCommandUpdateDtTrans
                .CommandText = strSQLCheckAvailableItem.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = connPosting
                .Parameters.Add(New SqlClient.SqlParameter("@sNotranDt", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
            End With

            Dim oData As New DataTable("fm_resepdt")
            Dim oAdapter As SqlClient.SqlDataAdapter
            oAdapter = New SqlClient.SqlDataAdapter(sqlCommandUpdateDtTrans)
            ' Filled before connPosting is opened, so the detail rows are read outside the
            ' transaction; Fill opens and closes the connection itself.
            oAdapter.Fill(oData)
            Dim rowData() As DataRow = oData.Select
            Dim dRow As DataRow
            Dim trans As SqlClient.SqlTransaction
            connPosting.Open()
            trans = connPosting.BeginTransaction
            sqlCommandInsertHistory.Transaction = trans
            Try
                ' The header is flagged as posted before the stock checks, so a later stock
                ' failure relies on the rollback to undo this update.
                sqlCommandInsertHistory.ExecuteNonQuery()

                Dim i As Integer = 1
                ' periksa stock pada lokasi gudang apakah semuanya mencukupi
                If rowData.Length > 0 Then
                    Do While (i <= rowData.Length)
                        Dim cmd As New SqlClient.SqlCommand
                        Dim cmdCurrentHPP As New SqlClient.SqlCommand
                        dRow = rowData(i - 1)

                        With cmd
                            .CommandText = strSQLSaldoInventory.ToString
                            .CommandType = CommandType.StoredProcedure
                            .Connection = connPosting
                            .Parameters.Add(New SqlClient.SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(ProcessNull.GetString(dRow("kdBarang")))))
                            .Parameters.Add(New SqlClient.SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(ProcessNull.GetString(dRow("kdgudang")))))
                            .Parameters.Add(New SqlClient.SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(ProcessNull.GetString(dRow("kdlokasi")))))
                            .Transaction = trans
                            Dim oAdapterSaldo As New SqlClient.SqlDataAdapter(cmd)
                            Dim oDataSaldo As New DataTable

                            oAdapterSaldo.Fill(oDataSaldo)
                            Dim saldo, jumlah As Double
                            Dim nama As String
                            saldo = 0
                            jumlah = 0
                            If oDataSaldo.Rows.Count > 0 Then
                                saldo = ProcessNull.GetDouble(oDataSaldo.Rows(0).Item("saldo"))
                            End If

                            ' Here the required amount comes from the hasil column, and the name
                            ' used in the message comes from nmdesc1.
                            jumlah = ProcessNull.GetDouble(dRow("hasil"))
                            nama = ProcessNull.GetString(dRow("nmdesc1"))

                            ' For example, saldo 2 with hasil 3 throws. The catch then rolls back
                            ' the header update and any cost-price updates already made for
                            ' earlier rows.
                            If saldo < jumlah Then
                                Throw New Exception(nama & " pada gudang dan lokasi ini hanya ada " & saldo & ", tidak mencukupi untuk transaksi ini")
                            End If
                        End With

                        ' Runs for each row right after its stock check passes. It sends that
                        ' item's hargastock as money with scale 4 for this prescription.
                        With cmdCurrentHPP
                            .CommandText = strSQLUpdateFarmasi.ToString
                            .CommandType = CommandType.StoredProcedure
                            .Connection = connPosting
                            .Parameters.Add(New SqlClient.SqlParameter("@snoresep", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
                            .Parameters.Add(New SqlClient.SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(ProcessNull.GetString(dRow("kdBarang")))))
                            .Parameters.Add(New SqlClient.SqlParameter("@curhpr", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(ProcessNull.GetDecimal(dRow("hargastock")))))
                            .Transaction = trans
                            .ExecuteNonQuery()
                        End With
                        i += 1
                    Loop
                End If

                Dim cmdInsertPenjualanResep As New SqlClient.SqlCommand

                ' Inserts the history header only after every detail row has been checked and
                ' updated.
                With cmdInsertPenjualanResep
                    .CommandText = strSQLHDInsertHistory.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = connPosting
                    .Parameters.Add(New SqlClient.SqlParameter("@sNotransaksiHis", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
                    .Transaction = trans
                    .ExecuteNonQuery()
                End With

                Dim CmdUpdateTrans As New SqlClient.SqlCommand

                ' This command runs the detail-history insert. It stamps the current local time
                ' and the updater, along with the _masukpembayaran flag.
                With CmdUpdateTrans
                    .CommandText = strSQLDtInsertHistory.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = connPosting
                    .Parameters.Add(New SqlClient.SqlParameter("@sNotransaksiHis", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
                    .Parameters.Add(New SqlClient.SqlParameter("@bmasukpembayaran", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _masukpembayaran))
                    .Parameters.Add(New SqlClient.SqlParameter("@dalupdate", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, New SqlDateTime(DateTime.Now)))
                    .Parameters.Add(New SqlClient.SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _updater))
                    .Transaction = trans
                    .ExecuteNonQuery()
                End With

                ' Receives the same connection and transaction, so whatever writeTopmedisrj writes
                ' is committed or rolled back with the rest of the posting.
                writeTopmedisrj(connPosting, trans)

                trans.Commit()
            Catch ex As Exception
                ' Any failure after BeginTransaction, including a stock shortfall, is rolled back,
                ' published and rethrown.
                trans.Rollback()
                ExceptionManager.Publish(ex)
                Throw
            Finally
                ' Disposes the transaction and closes connPosting whether the posting committed or
                ' failed.
                trans.Dispose()
                trans = Nothing
                connPosting.Close()
            End Try
        End Sub

#End Region

    End Class
End Namespace
