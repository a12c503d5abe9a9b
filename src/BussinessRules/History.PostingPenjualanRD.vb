' Posts a prescription sale for the current registration and transaction number as a single SQL
' transaction. It first checks the registration with IsRegOpenRd and stops without touching the
' database if that check fails. Otherwise it reads the transaction's detail rows, then opens a
' transaction in which it marks the head as posted, checks stock and updates cost for each detail
' row, inserts the history records, updates the history head and runs writeTopmedisrd. Any failure
' rolls everything back, publishes the error and rethrows it to the caller.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Text
Imports DRAVANIX.Common
Imports DRAVANIX.Medinfras.Common
Imports CrystalDecisions.Web
Imports DRAVANIX.Common.BusinessRuleLayer
Imports MEDINFRASLic.Common
Imports System.Drawing.Printing
Imports System.Text.ASCIIEncoding
Imports DravanixTop
Imports System.Web
Imports System.Web.Util
Imports System.Web.HttpContext

Namespace BussinessRules
Partial Public Class History : Inherits BRInteractionBase

    ''' <summary>
    ''' Every command shares one connection and, after it opens, one transaction, so every step
    ''' commits or rolls back together.
    ''' </summary>
    Private Sub postingPenjualanRD()
        ' The rejection is only published, not thrown, so callers cannot tell a skipped posting
        ' from a completed one.
        If (Not IsRegOpenRd(Trim(_noReg.Value))) Then
            ExceptionManager.Publish(New Exception("Nomor Registrasi: " & Trim(_noReg.Value) & " sudah void atau sudah ada pembayaran; data tidak bisa di posting"))
            Exit Sub
        End If
        ' The connection stays closed until the transaction begins below; the adapter fill at the
        ' detail read opens and closes it on its own, so the detail rows are read outside the
        ' transaction.
        Dim cn As SqlConnection = New SqlConnection(HisConfiguration.ConnectionString)
        Dim cmdHead As SqlCommand = New SqlCommand()
        Dim cmdDS As SqlCommand = New SqlCommand()
        Dim sbSP_Saldo As StringBuilder = New StringBuilder()
        Dim sbSP_UpdateHDResepRD As StringBuilder = New StringBuilder()
        Dim sbSP_DsResepRD As StringBuilder = New StringBuilder()
        Dim sbSP_UpdateHPP As StringBuilder = New StringBuilder()

        Dim sbInsertHistory As StringBuilder = New StringBuilder()
        ' The procedure name held here is the one the last command (cmdUpdateBMS) runs, with the
        ' payment flag, timestamp and updater.
        Dim sbUpdateHead As StringBuilder = New StringBuilder()
        'Insert Histori resep hanya dari resep rujukan dokter
        sbUpdateHead.Append("spfm_HistoryResep_InsertPenjualanRD")
        sbInsertHistory.Append("spfm_History_InsertPenjualanResepRD")
        sbSP_Saldo.Append("spfm_SaldoInventoryByGdLokasi")
        sbSP_UpdateHPP.Append("spfm_History_Penjualan_UpdateHPP")

        sbSP_UpdateHDResepRD.Append("spfm_History_Penjualan_UpdateHDResepRD")
        sbSP_DsResepRD.Append("spfm_History_SelectDtResepRD")
        'Update status resep di history
        With cmdHead
            .CommandText = sbSP_UpdateHDResepRD.ToString
            .CommandType = CommandType.StoredProcedure
            .Connection = cn
            ' In this constructor the last argument is the parameter value; the same transaction
            ' number keys every procedure called below.
            .Parameters.Add(New SqlParameter("@snotran", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
            .Parameters.Add(New SqlParameter("@bPosting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, New SqlBoolean(True)))
        End With
        With cmdDS
            .CommandText = sbSP_DsResepRD.ToString
            .CommandType = CommandType.StoredProcedure
            .Connection = cn
            .Parameters.Add(New SqlParameter("@sNotranDt", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
        End With

        Dim ds As DataTable = New DataTable("fm_dtreseprd")
        Dim da As SqlDataAdapter = New SqlDataAdapter(cmdDS)
        da.Fill(ds)
        ' Select with no filter returns every fetched row in table order, which fixes the order of
        ' the stock checks and cost updates.
        Dim dtRows As DataRow() = ds.Select()

        Dim sqlTrans As SqlTransaction
        cn.Open()
        sqlTrans = cn.BeginTransaction
        ' SqlClient rejects commands on a connection with a pending local transaction unless they
        ' are enlisted, so each command below is given sqlTrans.
        cmdHead.Transaction = sqlTrans
        Try
            ' The head is marked posted before any stock check, relying on the rollback to undo it
            ' if a row later fails.
            cmdHead.ExecuteNonQuery()

            Dim nLoop As Integer = 1

            If dtRows.Length > 0 Then
                ' The counter is one-based and the row index is nLoop - 1; with three rows it runs
                ' 1 to 3 and reads rows 0 to 2.
                While nLoop <= dtRows.Length
                    Dim cmdCekSaldo As SqlCommand = New SqlCommand()
                    Dim cmdUpdateHPP As SqlCommand = New SqlCommand()
                    Dim dr As DataRow = dtRows(nLoop - 1)
                    With cmdCekSaldo
                        .CommandText = sbSP_Saldo.ToString
                        .CommandType = CommandType.StoredProcedure
                        .Connection = cn
                        .Parameters.Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(ProcessNull.GetString(dr("kdBarang")))))
                        .Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(ProcessNull.GetString(dr("kdgudang")))))
                        .Parameters.Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(ProcessNull.GetString(dr("kdlokasi")))))
                        .Transaction = sqlTrans
                        Dim da2 As SqlDataAdapter = New SqlDataAdapter(cmdCekSaldo)
                        Dim dt As DataTable = New DataTable()
                        da2.Fill(dt)

                        Dim saldo As Double = 0
                        Dim hasil As Double = 0

                        ' If the stock query returns no row, saldo stays 0, so any positive
                        ' quantity fails the check below.
                        If dt.Rows.Count > 0 Then
                            saldo = ProcessNull.GetDouble(dt.Rows(0)("saldo"))
                        End If

                        hasil = ProcessNull.GetDouble(dr("hasil"))

                        Dim nmbrg As String = ProcessNull.GetString(dr("nmdesc1"))

                        ' Equal stock is enough: with saldo 5, a hasil of 5 passes, while 8
                        ' throws.
                        If (saldo < hasil) Then
                            ' This throw goes to the Catch below, which rolls back the head update
                            ' and the cost updates already made for earlier rows.
                            Throw New Exception(nmbrg & " pada gudang dan lokasi ini hanya ada " & saldo & ", tidak mencukupi untuk transaksi ini")
                        End If

                    End With

                    With cmdUpdateHPP
                        .CommandText = sbSP_UpdateHPP.ToString
                        .CommandType = CommandType.StoredProcedure
                        .Connection = cn
                        .Parameters.Add(New SqlParameter("@snoresep", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
                        .Parameters.Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(ProcessNull.GetString(dr("kdBarang")))))
                        ' The row's hargastock is sent as money with precision 19 and scale 4.
                        .Parameters.Add(New SqlParameter("@curhpr", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(ProcessNull.GetDecimal(dr("hargastock")))))

                        .Transaction = sqlTrans
                        .ExecuteNonQuery()
                    End With

                    nLoop += 1
                End While

            End If

            ' History rows are inserted only after every detail row has passed its stock check.
            Dim cmdHistory As SqlCommand = New SqlCommand()
            With cmdHistory
                .CommandText = sbInsertHistory.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = cn
                .Parameters.Add(New SqlParameter("@sNotransaksiHis", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
                .Transaction = sqlTrans
                .ExecuteNonQuery()
            End With

            Dim cmdUpdateBMS As SqlCommand = New SqlCommand
            With cmdUpdateBMS
                .CommandText = sbUpdateHead.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = cn
                .Parameters.Add(New SqlParameter("@sNotransaksiHis", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
                .Parameters.Add(New SqlParameter("@bmasukpembayaran", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _masukpembayaran))
                ' The update timestamp comes from the web server's local clock, not from the
                ' database.
                .Parameters.Add(New SqlParameter("@dalupdate", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, New SqlDateTime(Date.Now)))
                .Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _updater))
                .Transaction = sqlTrans
                .ExecuteNonQuery()
            End With

            'Copy data top_medis_rd_temp masa pembayaran

            writeTopmedisrd(cn, sqlTrans)

            ' Nothing is committed until writeTopmedisrd has also succeeded on the same
            ' transaction.
            sqlTrans.Commit()
        Catch ex As Exception
            ' Rollback undoes every step since BeginTransaction, including the head, cost and
            ' history writes.
            sqlTrans.Rollback()
            ExceptionManager.Publish(ex)
            ' Bare Throw keeps the original stack trace for the caller after publishing.
            Throw
        Finally
            ' The Finally block runs on success and failure alike, releasing the transaction and
            ' closing the shared connection.
            sqlTrans.Dispose()
            sqlTrans = Nothing
            cn.Close()
        End Try
    End Sub
End Class
End Namespace
