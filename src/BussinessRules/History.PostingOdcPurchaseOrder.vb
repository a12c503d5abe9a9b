' Posts records held in the shared _noTransaksi field to the database, each routine on its own
' connection and transaction. The ODC routine sets the header's posting flag, checks stock for
' each detail line, updates each item's cost, writes the history record and calls writeToRJ. All
' of this runs in one transaction, so any failure rolls back everything, including the header
' flag. The purchase order routine sets or clears an order's posting flag with a single stored
' procedure call.
#Region "Imports"

Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.Common
Imports System.Text
Imports System.Net.Mail

#End Region

Namespace BussinessRules

Partial Public Class History
    Inherits BRInteractionBase

#Region "ODC"
    Private Sub postingPenjualanOdc()
        ' The registration check runs before any connection is opened, so a closed registration is
        ' reported before any database work starts.
        If Not IsRegOpen(Trim(_noReg.Value)) Then
            ExceptionManager.Publish(New Exception("Nomor Registrasi: " + Trim(_noReg.Value) + " sudah void atau sudah ada pembayaran; data tidak bisa di posting"))
        End If

        Dim _connGet As New SqlConnection(HisConfiguration.ConnectionString)
        Dim _commandHd As New SqlCommand
        Dim _commandDt As New SqlCommand
        Dim _sqlStr As New StringBuilder
        Dim _sqlStrSel As New StringBuilder
        Dim _sqlStrDt As New StringBuilder
        Dim _sqlStrUpd As New StringBuilder
        Dim sqltext As New StringBuilder

        ' These builders hold only stored procedure names. Each procedure is keyed by _noTransaksi
        ' or by a detail row's item, warehouse and location codes.
        sqltext.Append("spfm_History_InsertPenjualanResepOdc")
        _sqlStrSel.Append("spfm_SaldoInventoryByGdLokasi")
        _sqlStrUpd.Append("spfm_History_PenjualanOdc_UpdateHPP")
        _sqlStr.Append("spfm_History_Penjualan_UpdateHDResepOdc")
        _sqlStrDt.Append("spfm_History_SelectDtResepOdc")

        With _commandHd
            .CommandText = _sqlStr.ToString
            .CommandType = CommandType.StoredProcedure
            .Connection = _connGet

            .Parameters.Add(New SqlParameter("@snotran", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
            ' The header is always posted with the flag set to True. Unposting an ODC sale is not
            ' handled here.
            .Parameters.Add(New SqlParameter("@bPosting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, New SqlBoolean(True)))


        End With

        With _commandDt
            .CommandText = _sqlStrDt.ToString
            .CommandType = CommandType.StoredProcedure
            .Connection = _connGet

            .Parameters.Add(New SqlParameter("@sNotranDt", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
        End With

        'Buat datasource 
        Dim _tableDt As New DataTable("fm_resepdtodc")
        Dim _adapterDt As New SqlDataAdapter(_commandDt)
        ' Detail rows are read before the transaction starts. The adapter opens and closes the
        ' still-closed connection itself, so these rows are a snapshot taken outside the posting
        ' transaction.
        _adapterDt.Fill(_tableDt)
        Dim _rowsDt() As DataRow = _tableDt.Select

        Dim transaction As SqlTransaction
        _connGet.Open()
        transaction = _connGet.BeginTransaction()
        ' Every command run after BeginTransaction must have its Transaction set, because
        ' SqlClient rejects commands on a connection that has a pending local transaction.
        _commandHd.Transaction = transaction

        Try
            ' The header flag is updated first. A later stock shortage therefore has to undo it,
            ' which the rollback in the Catch block does.
            _commandHd.ExecuteNonQuery()
            Dim i As Integer = 1
            If _rowsDt.Length > 0 Then
                ' The counter starts at 1 and the row is read at i - 1, so every row from index 0
                ' to Length - 1 is visited once.
                Do While i <= _rowsDt.Length
                    Dim _cmd As New SqlCommand
                    Dim _cmdUpd As New SqlCommand
                    Dim dr As DataRow = _rowsDt(i - 1)

                    With _cmd

                        .CommandText = _sqlStrSel.ToString
                        .CommandType = CommandType.StoredProcedure
                        .Connection = _connGet
                        .Parameters.Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(ProcessNull.GetString(dr("kdBarang")))))
                        .Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(ProcessNull.GetString(dr("kdgudang")))))
                        .Parameters.Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(ProcessNull.GetString(dr("kdlokasi")))))
                        .Transaction = transaction

                    End With


                    ' The balance query runs inside the transaction, so it sees this transaction's
                    ' own earlier changes.
                    Dim _adapterSaldo As New SqlDataAdapter(_cmd)
                    Dim _tableSaldoIN As New DataTable
                    _adapterSaldo.Fill(_tableSaldoIN)

                    Dim _saldo As Double = 0.0
                    Dim _pemakaian As Double = 0.0
                    Dim _item As String

                    ' If no balance row comes back, the balance stays 0. Any positive usage then
                    ' fails the check below, while zero usage still passes.
                    If _tableSaldoIN.Rows.Count > 0 Then
                        _saldo = ProcessNull.GetDouble(_tableSaldoIN.Rows(0).Item("saldo"))
                    End If

                    _pemakaian = ProcessNull.GetDouble(dr("hasil"))
                    _item = ProcessNull.GetString(dr("nmdesc1"))

                    'pemeriksaan jika jumlah saldo kurang, maka tampilkan error
                    If _saldo < _pemakaian Then
                        ' For example, a balance of 3 against a usage ("hasil") of 5 throws here.
                        ' The error names the item and the 3 available, and the Catch block undoes
                        ' every change already made.
                        Throw New Exception(_item + " pada gudang dan lokasi ini hanya ada " + CStr(_saldo) + ", tidak mencukupi untuk transaksi ini")
                    End If

                    '' update HPP
                    With _cmdUpd
                        .CommandText = _sqlStrUpd.ToString
                        .CommandType = CommandType.StoredProcedure
                        .Connection = _connGet
                        .Parameters.Add(New SqlParameter("@snoresep", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
                        .Parameters.Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(ProcessNull.GetString(dr("kdBarang")))))
                        ' The cost price comes from the detail row's "hargastock" column and is
                        ' sent as money with precision 19 and scale 4.
                        .Parameters.Add(New SqlParameter("@curhpr", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(ProcessNull.GetDecimal(dr("hargastock")))))
                        .Transaction = transaction
                        .ExecuteNonQuery()
                    End With

                    i = i + 1
                Loop
            End If

            Dim _cmdParamedis As New SqlCommand
            ''========================================================================================================
            '' masukkan ke histori
            With _cmdParamedis
                .CommandText = sqltext.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = _connGet

                ' The history insert runs only after every line has passed its stock check and had
                ' its cost updated.
                .Parameters.Add(New SqlParameter("@sNotransaksiHis", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))

                .Transaction = transaction
                .ExecuteNonQuery()
            End With
            _cmdParamedis = Nothing

            ' writeToRJ receives the same connection and transaction, so its work is committed or
            ' rolled back together with the rest.
            writeToRJ(_connGet, transaction, "ODC")
            transaction.Commit()

        Catch ex As Exception
            ' Rollback, then publish and rethrow with Throw, so the caller still gets the original
            ' exception and stack trace.
            transaction.Rollback()
            ExceptionManager.Publish(ex)
            Throw
        Finally
            ' The Finally block disposes the transaction and connection whether the posting
            ' succeeded or failed.
            transaction.Dispose()
            transaction = Nothing
            _connGet.Dispose()
        End Try

    End Sub
#End Region

#Region "Perubahan PO"
    Private Sub postingPurchaseOrder(p As Boolean)
        Dim _connGet As New SqlConnection(HisConfiguration.ConnectionString)
        Dim _command As New SqlCommand
        Dim _sqlStr As New StringBuilder
        _sqlStr.Append("spfm_History_UpdatePesananPosting")

        With _command
            .CommandText = _sqlStr.ToString
            .CommandType = CommandType.StoredProcedure
            .Connection = _connGet
            ' The order number parameter is 10 characters long, unlike the 15 used for the ODC
            ' transaction numbers.
            .Parameters.Add(New SqlParameter("@snopesan", SqlDbType.NVarChar, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
            .Parameters.Add(New SqlParameter("@bPosting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, New SqlBoolean(p)))
        End With

        _connGet.Open()

        Dim transaction As SqlTransaction
        transaction = _connGet.BeginTransaction()
        _command.Transaction = transaction

        ' The transaction wraps a single call. A failure is rolled back, published and rethrown,
        ' and the connection is always disposed.
        Try
            _command.ExecuteNonQuery()
            transaction.Commit()
        Catch ex As Exception
            transaction.Rollback()
            ExceptionManager.Publish(ex)
            Throw
        Finally
            transaction.Dispose()
            transaction = Nothing
            _connGet.Dispose()
        End Try

    End Sub

#End Region

#Region "Billing"

#End Region

End Class

End Namespace
