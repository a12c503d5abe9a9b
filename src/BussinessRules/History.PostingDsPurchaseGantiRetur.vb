' Posts three kinds of transaction, each identified by the class's _noTransaksi value, into
' history tables. Each posting method opens its own connection and begins one SqlTransaction. It
' runs its stored procedures or update in a fixed order and commits. On any exception it rolls
' back, publishes the error through ExceptionManager and rethrows, and a Finally block disposes
' the transaction and the connection. The DsPurchase posting first checks stock for every detail
' line before any transaction starts, while the replacement posting checks a remaining balance
' inside its transaction.
#Region " Imports "

Imports DRAVANIX.Common
Imports System.Text

#End Region

Namespace BussinessRules
    Partial Public Class History
        Inherits BRInteractionBase

#Region "Member Variables"
#End Region

        ''' <summary>
        ''' Marks the rj_pakaiObatHD row whose ID equals _noTransaksi as posted and inserts its
        ''' history rows. Both steps share one transaction, so either both apply or neither does.
        ''' </summary>
        Private Sub postingPemakaianBarangRJ()
            Dim cnPosting As New SqlClient.SqlConnection(HisConfiguration.ConnectionString)
            Dim cmdUpdate As New SqlClient.SqlCommand
            Dim cmdHistory As New SqlClient.SqlCommand
            Dim queryUpdate As String = "UPDATE rj_pakaiObatHD SET [posting] = 1 WHERE [ID] = @dcIDPakaiObat"
            Dim SpName As String = "spfm_History_PemakaianBarangRJ_InsertHistory"
            With cmdUpdate
                .CommandText = queryUpdate
                .CommandType = CommandType.Text
                .Connection = cnPosting
                ' _noTransaksi is sent as a SqlDecimal of precision 18 and scale 0. Each command
                ' builds its own parameter object because one SqlParameter cannot sit in two
                ' commands' parameter collections.
                .Parameters.Add(New SqlClient.SqlParameter("@dcIDPakaiObat", SqlDbType.Decimal, 9, ParameterDirection.Input, False, 18, 0, "", DataRowVersion.Proposed, _noTransaksi.ToSqlDecimal))
            End With
            With cmdHistory
                .CommandText = SpName
                .CommandType = CommandType.StoredProcedure
                .Connection = cnPosting
                .Parameters.Add(New SqlClient.SqlParameter("@dcIDPakaiObat", SqlDbType.Decimal, 9, ParameterDirection.Input, False, 18, 0, "", DataRowVersion.Proposed, _noTransaksi.ToSqlDecimal))
            End With
            cnPosting.Open()

            Dim trans As SqlClient.SqlTransaction
            ' A command that runs on a connection with a pending local transaction must have its
            ' Transaction property set, so both commands are given it before either executes.
            trans = cnPosting.BeginTransaction
            cmdUpdate.Transaction = trans
            cmdHistory.Transaction = trans
            Try
                ' The posted flag is set before the history insert, and a failure in either step
                ' rolls back both.
                cmdUpdate.ExecuteNonQuery()
                cmdHistory.ExecuteNonQuery()
                trans.Commit()
            Catch ex As Exception
                trans.Rollback()
                ExceptionManager.Publish(ex)
                ' Throw with no argument rethrows the same exception and keeps its original stack
                ' trace for the caller.
                Throw
            Finally
                ' This runs after both commit and rollback, and disposing the connection also
                ' closes it.
                trans.Dispose()
                trans = Nothing
                cnPosting.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' Works in two phases. It first reads the purchase detail lines and, for each line,
        ''' fetches the stock balance for that line's item, warehouse and location. Only when every
        ''' line has enough stock does it run the posting update and the K and M history inserts in
        ''' one transaction.
        ''' </summary>
        Private Sub postingDsPurchase()
            Dim trans As SqlClient.SqlTransaction = Nothing
            Dim cnPosting As New SqlClient.SqlConnection(HisConfiguration.ConnectionString)
            Dim da As SqlClient.SqlDataAdapter
            Dim cmdValid As New SqlClient.SqlCommand
            Dim cmdUpdate As New StringBuilder
            Dim cmdHistoryK As New StringBuilder
            Dim cmdDtPurchase As New SqlClient.SqlCommand
            Dim cmdHistK As New SqlClient.SqlCommand
            Dim cmdHistoryM As New SqlClient.SqlCommand
            Dim QueryHeader As String = "fm_dspurchasehd"
            Dim sbCMDHistoryM As New StringBuilder
            Dim cmdSaldoByGudangLokasi As SqlClient.SqlCommand
            Dim rowSaldoByGudangLokasi As DataRow
            Dim daSaldoByGudangLokasi As SqlClient.SqlDataAdapter
            Dim dtSaldoByGudangLokasi As DataTable
            Dim totalDistribusi As Double
            Dim namaBarang As String
            Dim dtDtPurchase As DataTable
            Dim saldoAfter, qty, saldoBefore As Double

            ' These StringBuilders hold only procedure names. cmdValid executes the procedure
            ' named in cmdUpdate, and cmdHistK and cmdHistoryM execute the names in cmdHistoryK
            ' and sbCMDHistoryM.
            With cmdUpdate
                .Append("spfm_History_UpdateDsPurchasePosting")
            End With
            With cmdHistoryK
                .Append("spfm_History_DsPurchase_InsertHistoryK")
            End With
            With sbCMDHistoryM
                .Append("spfm_History_DsPurchase_InsertHistoryM")
            End With
            With cmdValid
                .CommandText = cmdUpdate.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = cnPosting
                ' Here _noTransaksi is passed as NVarChar(15), whereas the usage posting sends it
                ' as a decimal.
                .Parameters.Add(New SqlClient.SqlParameter("@snodspurchase", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
            End With
            With cmdDtPurchase
                .CommandText = "spfm_History_SelectDtDsPurchase"
                .CommandType = CommandType.StoredProcedure
                .Connection = cnPosting
                .Parameters.Add(New SqlClient.SqlParameter("@snoTransaksi", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
            End With
            With cmdHistK
                .CommandText = cmdHistoryK.ToString()
                .CommandType = CommandType.StoredProcedure
                .Connection = cnPosting
                .Parameters.Add(New SqlClient.SqlParameter("@snoTransaksi", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
            End With
            With cmdHistoryM
                .CommandText = sbCMDHistoryM.ToString()
                .CommandType = CommandType.StoredProcedure
                .Connection = cnPosting
                .Parameters.Add(New SqlClient.SqlParameter("@snoTransaksi", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
            End With
            cnPosting.Open()

            dtDtPurchase = New DataTable("fm_dspurchasedt")
            da = New SqlClient.SqlDataAdapter(cmdDtPurchase)
            ' The connection is already open, so Fill leaves it open for the balance queries and
            ' the later transaction.
            da.Fill(dtDtPurchase)
            Dim ListDtPurchase As DataRow() = dtDtPurchase.Select()
            Dim i As Integer
            ' i runs from 1 to Length and indexes i - 1, so every detail row is checked once. An
            ' empty result skips the loop and goes straight to posting.
            i = 1
            If ListDtPurchase.Length > 0 Then
                Do While i <= ListDtPurchase.Length
                    cmdSaldoByGudangLokasi = New SqlClient.SqlCommand
                    rowSaldoByGudangLokasi = ListDtPurchase(i - 1)

                    With cmdSaldoByGudangLokasi
                        .CommandText = "spfm_SaldoInventoryByGdLokasi"
                        .CommandType = CommandType.StoredProcedure
                        .Connection = cnPosting
                        .Parameters.Add(New SqlClient.SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _
                                                                    New SqlTypes.SqlString(ProcessNull.GetString(rowSaldoByGudangLokasi("kdBarang")))))
                        .Parameters.Add(New SqlClient.SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _
                                                                    New SqlTypes.SqlString(ProcessNull.GetString(rowSaldoByGudangLokasi("kdgudang")))))
                        .Parameters.Add(New SqlClient.SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _
                                                                    New SqlTypes.SqlString(ProcessNull.GetString(rowSaldoByGudangLokasi("kdlokasi")))))
                        ' trans is still Nothing at this point, so the balance queries run outside
                        ' any transaction.
                        .Transaction = trans

                        daSaldoByGudangLokasi = New SqlClient.SqlDataAdapter(cmdSaldoByGudangLokasi)
                        dtSaldoByGudangLokasi = New DataTable
                        daSaldoByGudangLokasi.Fill(dtSaldoByGudangLokasi)

                        saldoAfter = 0
                        qty = 0
                        totalDistribusi = 0
                        saldoBefore = 0
                        ' When no balance row comes back, saldoAfter stays 0 and any positive
                        ' quantity fails the check.
                        If dtSaldoByGudangLokasi.Rows.Count > 0 Then
                            saldoAfter = ProcessNull.GetDouble(dtSaldoByGudangLokasi.Rows(0).Item("saldo"))
                        End If
                        ' Each line is compared on its own against the full balance for its keys.
                        ' For example, with a balance of 10, two lines of 6 for the same item and
                        ' location each pass.
                        qty = ProcessNull.GetDouble(rowSaldoByGudangLokasi("qty"))
                        namaBarang = ProcessNull.GetString(rowSaldoByGudangLokasi("nmdesc1"))
                        ' A shortfall is strict: a balance of 5 with qty 8 throws, while qty 5
                        ' passes.
                        If saldoAfter < qty Then
                            ' The throw happens before the Try block, so its Finally would not
                            ' dispose the connection. It is disposed here instead. The message
                            ' carries the item name and the available balance.
                            cnPosting.Dispose()
                            Throw New Exception(namaBarang & " pada gudang dan lokasi ini hanya ada " & saldoAfter & ", tidak mencukupi untuk transaksi ini")
                        End If
                    End With
                    i = i + 1
                Loop
            End If


            ' The transaction starts only after every line has passed the stock check.
            trans = cnPosting.BeginTransaction
            cmdValid.Transaction = trans
            cmdHistK.Transaction = trans
            cmdHistoryM.Transaction = trans
            Try
                ' The posting update runs first, then the K history insert, then the M history
                ' insert.
                cmdValid.ExecuteNonQuery()
                cmdHistK.ExecuteNonQuery()
                cmdHistoryM.ExecuteNonQuery()
                trans.Commit()
            Catch ex As Exception
                trans.Rollback()
                ExceptionManager.Publish(ex)
                Throw
            Finally
                trans.Dispose()
                trans = Nothing
                cnPosting.Dispose()
            End Try

        End Sub

        ''' <summary>
        ''' Posts a replacement record keyed by _noTransaksi. Inside one transaction it reads a
        ''' remaining balance, runs the replacement update when that balance is not negative, then
        ''' marks the record posted and inserts its history.
        ''' </summary>
        Private Sub PostingGantiRetur()
            Dim cnPosting As New SqlClient.SqlConnection(HisConfiguration.ConnectionString)

            Dim cmdValidasi As New StringBuilder
            Dim cmdUpdateHistory As New StringBuilder
            Dim cmdUpdateGantiretur As New StringBuilder
            Dim cmdHistory As New StringBuilder
            Dim cmdCheckValid As New SqlClient.SqlCommand
            Dim cmdUpdate As New SqlClient.SqlCommand
            Dim cmdUpdateGanti As New SqlClient.SqlCommand
            Dim cmdHst As New SqlClient.SqlCommand

            With cmdValidasi
                .Append("spfm_History_ValidasiPenggantian")
            End With
            With cmdUpdateHistory
                .Append("spfm_History_UpdatePenggantianPosting")
            End With
            With cmdUpdateGantiretur
                .Append("spfm_History_UpdateGantiReturPemb")
            End With
            With cmdHistory
                .Append("spfm_History_Penggantian_InsertHistory")
            End With

            With cmdUpdate
                .CommandText = cmdUpdateHistory.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = cnPosting
                .Parameters.Add(New SqlClient.SqlParameter("@snobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
            End With
            With cmdHst
                .CommandText = cmdHistory.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = cnPosting
                .Parameters.Add(New SqlClient.SqlParameter("@snobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
            End With

            cnPosting.Open()

            Dim trans As SqlClient.SqlTransaction
            Dim daCehck As SqlClient.SqlDataAdapter
            Dim dtCheck As DataTable
            Dim saldo As Double
            trans = cnPosting.BeginTransaction
            ' The check and replacement commands receive the transaction before their text and
            ' parameters are set. They are configured inside the Try, so an error while building
            ' them also rolls back.
            cmdCheckValid.Transaction = trans
            cmdUpdateGanti.Transaction = trans
            cmdUpdate.Transaction = trans
            cmdHst.Transaction = trans

            Try
                With cmdCheckValid
                    .CommandText = cmdValidasi.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = cnPosting
                    .Parameters.Add(New SqlClient.SqlParameter("@snobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))

                    daCehck = New SqlClient.SqlDataAdapter(cmdCheckValid)
                    dtCheck = New DataTable
                    daCehck.Fill(dtCheck)
                    ' saldo starts at -1, so an empty validation result counts as negative and
                    ' throws.
                    saldo = -1

                    If dtCheck.Rows.Count > 0 Then
                        saldo = ProcessNull.GetDouble(dtCheck.Rows(0).Item("SaldoAkhir"))
                    End If

                    ' A remaining balance of exactly zero passes. A negative balance throws, and the
                    ' whole posting is rolled back.
                    If saldo < 0 Then
                        Throw New Exception("Maaf, barang yang akan diganti melebihi sisa barang yang belum diganti")
                    Else
                        ' This update runs before cmdUpdate and cmdHst, within the same
                        ' transaction, so a later failure undoes it too.
                        With cmdUpdateGanti
                            .CommandText = cmdUpdateGantiretur.ToString
                            .CommandType = CommandType.StoredProcedure
                            .Connection = cnPosting
                            .Parameters.Add(New SqlClient.SqlParameter("@snobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
                            .ExecuteNonQuery()
                        End With
                    End If
                End With

                ' These two commands run only after the check has passed.
                cmdUpdate.ExecuteNonQuery()
                cmdHst.ExecuteNonQuery()
                ' The commit covers the replacement update, the posting flag and the history
                ' insert together.
                trans.Commit()
            Catch ex As Exception
                trans.Rollback()
                ExceptionManager.Publish(ex)
                Throw
            Finally
                trans.Dispose()
                trans = Nothing
                cnPosting.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' Sets NoReg on the object and also passes regNo directly to the lookup. It returns True
        ''' when that lookup yields at least one row.
        ''' </summary>
        Private Function IsRegRIOpen(ByVal regNo As String) As Boolean
            Dim objRegistrasiRI As New resepri
            With objRegistrasiRI
                .NoReg = New SqlTypes.SqlString(regNo)
            End With
            Return objRegistrasiRI.GetPatientRIDataByNoreg(regNo).Rows.Count > 0
        End Function

    End Class

End Namespace
