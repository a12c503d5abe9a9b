' Posts a distribution transaction to stock history inside one SQL transaction. postingDistribusi
' first runs the posting update for the number held in _noTransaksi. It then loads the detail
' lines, and for each line it checks the saldo at that warehouse and location, writes a history
' row, and deducts the converted quantity from expiry batches: one named batch, or all batches in
' the order they are returned. After every line succeeds it runs one last procedure and commits;
' any exception rolls everything back, is published and rethrown. Every command that runs shares
' one connection and transaction.
#Region " Imports "

Imports System.Text
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports DRAVANIX.Common
#End Region

Namespace BussinessRules

Partial Public Class History
    Inherits BRInteractionBase

    ''' <summary>
    ''' Reads the class fields _noTransaksi (the transaction number) and _updater (written to batch
    ''' updates). It either completes every step and commits, or rolls back and rethrows, so callers
    ''' see all of the changes or none of them.
    ''' </summary>
    Private Sub postingDistribusi()

        Dim cmd As New SqlCommand
        Dim cmdTemp As New SqlCommand

        Dim sqlStoredProcedureInsert As New StringBuilder()
        Dim sqlStoredProcedureInventory As New StringBuilder()
        Dim sqlStoredProcedureUpdateInventory As New StringBuilder()

        ' One connection is used for every command below, because the stock checks inside the loop
        ' must see the rows written earlier in the same transaction.
        Dim conn As SqlConnection
        conn = New SqlConnection(HisConfiguration.ConnectionString)

        ' The three builders only hold stored procedure names, which become CommandText below.
        sqlStoredProcedureInsert.Append("spfm_History_UpdateDistribusiPosting")
        sqlStoredProcedureInventory.Append("spfm_History_Distribusi_InsertHistoryK")
        sqlStoredProcedureUpdateInventory.Append("spfm_History_Distribusi_InsertHistoryM")

        With cmd
            .CommandText = sqlStoredProcedureInsert.ToString()
            .CommandType = CommandType.StoredProcedure
            .Connection = conn
            ' The posting update is keyed by the same transaction number that the detail query and
            ' the final procedure receive.
            .Parameters.Add(New SqlParameter("@snodistribusi", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noTransaksi))
        End With

        With cmdTemp
            .CommandText = "spfm_History_SelectDtDistribusi"
            .CommandType = CommandType.StoredProcedure
            .Connection = conn
            .Parameters.Add(New SqlParameter("@snoTransaksi", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noTransaksi))
        End With

        ' cmdKeluar is never executed directly; it serves as the select command of the adapter
        ' that loads the detail lines.
        Dim cmdKeluar As New SqlCommand
        With cmdKeluar
            .CommandText = sqlStoredProcedureInventory.ToString()
            .CommandType = CommandType.StoredProcedure
            .Connection = conn
            .Parameters.Add(New SqlParameter("@snoTransaksi", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noTransaksi))
        End With

        ' cmdMasuk runs only once, after the loop over all detail lines has finished without an
        ' exception.
        Dim cmdMasuk As New SqlCommand
        With cmdMasuk
            .CommandText = sqlStoredProcedureUpdateInventory.ToString()
            .CommandType = CommandType.StoredProcedure
            .Connection = conn
            .Parameters.Add(New SqlParameter("@snoTransaksi", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noTransaksi))
        End With

        Dim cmdOutstanding As SqlCommand
        Dim tableResepHd As String = "fm_distribusihd"
        Dim tableResepDt As String = "fm_distribusidt"

        ' The connection is opened before the Try block, so a failure here propagates before any
        ' transaction exists.
        conn.Open()

        ' The table name only labels the in-memory DataTable; the rows come from cmdKeluar.
        Dim dataTableDT As DataTable = New DataTable(tableResepDt)
        Dim dataResepDT As SqlDataAdapter = New SqlDataAdapter(cmdKeluar)

        ' While a local transaction is pending, SqlClient rejects any command on this connection
        ' whose Transaction property is not set to it. That is why each command below, including
        ' the ones created per row, is enlisted before it executes.
        Dim transaction As SqlClient.SqlTransaction = conn.BeginTransaction()
        cmd.Transaction = transaction
        cmdKeluar.Transaction = transaction
        cmdMasuk.Transaction = transaction
        Try
            'insert history 
            cmd.ExecuteNonQuery()

            'check stok 
            dataResepDT.Fill(dataTableDT)
            ' Select with no filter returns every loaded row in table order; an empty result skips
            ' the loop and goes straight to cmdMasuk and the commit.
            Dim dataRowResepDtArray As DataRow() = dataTableDT.Select()


            Dim iGrid As Int32
            iGrid = 1
            If dataRowResepDtArray.Length > 0 Then
                ' iGrid is a 1-based counter, so the array is indexed with iGrid - 1 and the loop
                ' stops after the last element.
                While iGrid <= dataRowResepDtArray.Length

                    ' A fresh command is built for each row, so parameters from one line never
                    ' build up on the next.
                    Dim cmdSaldo = New SqlCommand
                    Dim drDt As DataRow
                    drDt = dataRowResepDtArray(iGrid - 1)

                    Dim SkdGudang As String
                    Dim SkdLokasi As String
                    Dim SkdBarang As String
                    Dim expired As String


                    Dim faktor As Double
                    Dim qtyKeluar As Double
                    Dim qtyKeluarTemp As Double

                    Dim SaldoParam As Double
                    Dim qtyMasukTemp As Double
                    Dim namaBarang As String

                    ' Direct CType conversions require these columns to be non-null. The trimmed
                    ' codes are used for the saldo lookup and the batch procedures, while the
                    ' history insert below uses the raw column values.
                    SkdGudang = Trim(CType(drDt("kdgudang"), String))
                    SkdLokasi = Trim(CType(drDt("kdlokasi"), String))
                    SkdBarang = Trim(CType(drDt("kdbarang"), String))
                    ' An empty expiry after trimming selects the all-batches path below; a
                    ' non-empty value selects exactly one batch.
                    expired = Trim(CType(drDt("expired"), String))

                    ' These are reset for each row, so a line with no saldo row is checked against
                    ' zero and fails for any positive demand.
                    SaldoParam = 0
                    qtyKeluar = 0
                    faktor = 0
                    qtyKeluarTemp = 0
                    With cmdSaldo
                        .CommandText = "spfm_SaldoInventoryByGdLokasi"
                        .CommandType = CommandType.StoredProcedure
                        .Connection = conn
                        .Parameters.Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, New SqlString(ProcessNull.GetString(SkdBarang))))
                        .Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, New SqlString(ProcessNull.GetString(SkdGudang))))
                        .Parameters.Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, New SqlString(ProcessNull.GetString(SkdLokasi))))
                        .Transaction = transaction

                        Dim cmdSaldoD As New SqlDataAdapter(cmdSaldo)
                        Dim dtSaldo As New DataTable
                        cmdSaldoD.Fill(dtSaldo)

                        ' When the saldo procedure returns no rows, SaldoParam stays 0; only the
                        ' first row's saldo column is read.
                        If dtSaldo.Rows.Count > 0 Then
                            SaldoParam = ProcessNull.GetDouble(dtSaldo.Rows(0).Item("saldo"))
                        End If

                        qtyKeluar = ProcessNull.GetDouble(drDt("qtyKeluar"))
                        faktor = ProcessNull.GetDouble(drDt("Faktor"))
                        ' Demand is expressed in the saldo's unit by multiplying the line quantity
                        ' by its factor; for example, qtyKeluar 3 and Faktor 10 give 30.
                        qtyKeluarTemp = qtyKeluar * faktor
                        namaBarang = ProcessNull.GetString(drDt("nmdesc1"))
                        ' The comparison is strict, so a saldo equal to the demand passes. With
                        ' demand 30, a saldo of 25 throws, and the Catch block rolls back every
                        ' change made so far, including earlier lines.
                        If SaldoParam < qtyKeluarTemp Then
                            Throw New Exception(namaBarang & " pada gudang dan lokasi ini hanya ada " & SaldoParam & ", tidak mencukupi untuk transaksi ini")
                        End If

                    End With

                    ' The history row gets the line's raw quantities and factor as separate
                    ' values, not the multiplied demand. The money columns go through ProcessNull,
                    ' while every other column is converted directly and so must be present.
                    Dim cmdSaveHistory As New SqlCommand
                    'insert keluar berdasarkan barang alasan 
                    With cmdSaveHistory


                        .CommandText = "spfm_History_Insert"
                        .CommandType = CommandType.StoredProcedure

                        ' The insert must join the pending transaction so that a later failure on
                        ' any line also removes this row.
                        .Transaction = transaction
                        .Connection = conn

                        .Parameters.Add(New SqlParameter("@kdTransaksi_i", SqlDbType.Char, 5, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, New SqlString(CType(drDt("kdTransaksi"), String))))
                        .Parameters.Add(New SqlParameter("@noTransaksi_i", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, New SqlString(ProcessNull.GetString(drDt("noTransaksi")))))
                        .Parameters.Add(New SqlParameter("@tglTransaksi_i", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, New SqlDateTime(CType(drDt("tglTransaksi"), Date))))
                        .Parameters.Add(New SqlParameter("@kdGudang_i", SqlDbType.Char, 5, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, New SqlString(CType(drDt("kdgudang"), String))))
                        .Parameters.Add(New SqlParameter("@kdLokasi_i", SqlDbType.Char, 5, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, New SqlString(CType(drDt("kdlokasi"), String))))
                        .Parameters.Add(New SqlParameter("@satuan_i", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, New SqlString(CType(drDt("satuan"), String))))
                        .Parameters.Add(New SqlParameter("@satuanAlt_i", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, New SqlString(CType(drDt("satuankc"), String))))
                        .Parameters.Add(New SqlParameter("@kdBarang_i", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, New SqlString(CType(drDt("kdBarang"), String))))
                        .Parameters.Add(New SqlParameter("@qtyMasuk_i", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, New SqlDouble(CType(drDt("qtyMasuk"), Double))))
                        .Parameters.Add(New SqlParameter("@qtyKeluar_i", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, New SqlDouble(CType(drDt("qtyKeluar"), Double))))
                        .Parameters.Add(New SqlParameter("@faktor_i", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, New SqlDouble(CType(drDt("faktor"), Double))))
                        .Parameters.Add(New SqlParameter("@hpr_i", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, New SqlMoney(ProcessNull.GetDecimal(drDt("hpr")))))
                        .Parameters.Add(New SqlParameter("@hprppn_i", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, New SqlMoney(ProcessNull.GetDecimal(drDt("hprppn")))))
                        .Parameters.Add(New SqlParameter("@harga_i", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, New SqlMoney(ProcessNull.GetDecimal(drDt("harga")))))
                        .Parameters.Add(New SqlParameter("@hargaSatKcl_i", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, New SqlMoney(ProcessNull.GetDecimal(drDt("hargaSatKcl")))))
                        ' Although the parameter is declared nullable, the value still passes
                        ' through a direct string conversion, so Keterangan must be present in the
                        ' row.
                        .Parameters.Add(New SqlParameter("@Keterangan_i", SqlDbType.NVarChar, 255, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, New SqlString(CType(drDt("Keterangan"), String))))
                        .Parameters.Add(New SqlParameter("@updater_i", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, New SqlString(CType(drDt("updater"), String))))
                        .ExecuteNonQuery()


                    End With
                    cmdSaveHistory = Nothing

                    ' A specific expiry routes the whole demand to that single batch; otherwise
                    ' the demand is spread over all batches in the else branch.
                    If Len(Trim(expired)) > 0 Then

                        Dim cmdGetDetailExpired As New SqlCommand
                        With cmdGetDetailExpired
                            .CommandText = "spfm_HistoryExpired_SelectOne"
                            .CommandType = CommandType.StoredProcedure

                            .Transaction = transaction
                            .Connection = conn

                            .Parameters.Add(New SqlParameter("@kdGudang", SqlDbType.Char, 5, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, New SqlString(SkdGudang)))
                            .Parameters.Add(New SqlParameter("@kdLokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, New SqlString(SkdLokasi)))
                            .Parameters.Add(New SqlParameter("@kdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, New SqlString(SkdBarang)))
                            .Parameters.Add(New SqlParameter("@expired", SqlDbType.Char, 8, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, New SqlString(expired)))
                        End With

                        Dim dataTableDetailDT As DataTable = New DataTable()
                        Dim dataDetailDT As SqlDataAdapter = New SqlDataAdapter(cmdGetDetailExpired)
                        dataDetailDT.Fill(dataTableDetailDT)
                        Dim dataRowDetailArray As DataRow() = dataTableDetailDT.Select()
                        Dim Stok As Double
                        Dim tempexpired As String
                        Dim rDtDetailKeluar As DataRow

                        ' Stok starts as the converted demand (qtyKeluar * faktor), the same
                        ' figure the saldo check used.
                        Stok = qtyKeluarTemp

                        ' The batch lookup must return at least one row; with an empty result,
                        ' indexing row 0 throws and the whole posting is rolled back.
                        rDtDetailKeluar = dataRowDetailArray(0)

                        tempexpired = Trim(rDtDetailKeluar("expired"))
                        ' The remaining quantity of the batch is in minus out. For example,
                        ' qtymasuk 100 and qtykeluar 70 leave Sisa 30.
                        Dim jmlmasuk As Double = CDbl(rDtDetailKeluar("qtymasuk"))
                        Dim jmlkeluar As Double = CDbl(rDtDetailKeluar("qtykeluar"))
                        Dim Sisa As Double = jmlmasuk - jmlkeluar
                        Dim jmlkeluartemp As Double = 0

                        ' The check is inclusive, so a demand equal to the remainder empties the
                        ' batch. With Sisa 30 and Stok 30, the new qtykeluar is 70 + 30 = 100.
                        If Stok <= Sisa Then

                            jmlkeluartemp = jmlkeluar + Stok

                            Stok = 0

                            Dim cmduPDETAILL As New SqlCommand
                            With cmduPDETAILL
                                .CommandText = "spfm_HistoryExpired_Update"
                                .CommandType = CommandType.StoredProcedure
                                .Transaction = transaction
                                .Connection = conn
                                .Parameters.Add(New SqlParameter("@KdGudang", SqlDbType.Char, 5, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, New SqlString(Trim(SkdGudang))))
                                .Parameters.Add(New SqlParameter("@KdLokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, New SqlString(Trim(SkdLokasi))))
                                .Parameters.Add(New SqlParameter("@KdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, New SqlString(Trim(SkdBarang))))
                                .Parameters.Add(New SqlParameter("@Expired", SqlDbType.Char, 8, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, New SqlString(Trim(tempexpired))))
                                ' QtyMasuk is sent back unchanged; only QtyKeluar grows. The
                                ' update time comes from the client clock, and the updater comes
                                ' from the class field, not from the detail row.
                                .Parameters.Add(New SqlParameter("@QtyMasuk", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, New SqlDouble(jmlmasuk)))
                                .Parameters.Add(New SqlParameter("@QtyKeluar", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, New SqlDouble(jmlkeluartemp)))
                                .Parameters.Add(New SqlParameter("@Lupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, New SqlDateTime(DateTime.Now)))

                                .Parameters.Add(New SqlParameter("@Updater", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _updater))
                                .ExecuteNonQuery()
                            End With
                            cmduPDETAILL = Nothing
                        Else
                            ' The expiry is parsed as an 8-character yyyyMMdd value to show a date
                            ' in the message. A shorter or non-numeric value raises a conversion
                            ' error instead, which is still rolled back.
                            Throw New Exception(namaBarang & " dengan expired " & DateSerial(Convert.ToInt32(tempexpired.Substring(0, 4)), Convert.ToInt32(tempexpired.Substring(4, 2)), Convert.ToInt32(tempexpired.Substring(6, 2))) & " pada gudang dan lokasi ini hanya ada " & Sisa & ", tidak mencukupi untuk transaksi ini")
                        End If
                    Else

                        ' This is declared outside the loop but recreated for every row, so no
                        ' parameters carry over between lines.
                        cmdOutstanding = New SqlCommand()

                        With cmdOutstanding
                            .CommandText = "spfm_HistoryExpired_SelectAllExpired"
                            .CommandType = CommandType.StoredProcedure
                            .Transaction = transaction
                            .Connection = conn
                            .Parameters.Add(New SqlParameter("@kdGudang", SqlDbType.Char, 5, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, New SqlString(SkdGudang)))
                            .Parameters.Add(New SqlParameter("@kdLokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, New SqlString(SkdLokasi)))
                            .Parameters.Add(New SqlParameter("@kdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, New SqlString(SkdBarang)))
                            ' This passes the expiry string, which is empty on this branch; the
                            ' procedure decides which batches come back and in what order.
                            .Parameters.Add(New SqlParameter("@expired", SqlDbType.Char, 8, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, New SqlString(expired)))
                        End With

                        Dim dataTableOutstanding As DataTable = New DataTable()
                        Dim dataKeluarOutstanding As SqlDataAdapter = New SqlDataAdapter(cmdOutstanding)
                        dataKeluarOutstanding.Fill(dataTableOutstanding)
                        Dim dataRowKeluarOutstanding As DataRow() = dataTableOutstanding.Select()
                        Dim qtyKeluarOutstanding As Double
                        Dim iOutstanding As Int32

                        ' This is a worked example of the spreading loop below. With a demand of
                        ' 50 and batches with remaining 20 and 40, the first batch is fully
                        ' consumed, leaving 30, and the second gets 30 more, leaving 0.
                        qtyKeluarOutstanding = qtyKeluarTemp
                        iOutstanding = 1
                        If dataRowKeluarOutstanding.Length > 0 Then
                            ' The loop stops when the demand is covered or the rows run out.
                            ' Running out with demand left does not raise here, so the earlier
                            ' saldo check is the only shortage test on this path.
                            While iOutstanding <= dataRowKeluarOutstanding.Length And qtyKeluarOutstanding > 0

                                Dim drOutstanding As DataRow
                                drOutstanding = dataRowKeluarOutstanding(iOutstanding - 1)

                                Dim sExpired As String
                                Dim qtyMasuk As Double
                                Dim qtyKeluarExpired As Double

                                sExpired = drOutstanding("expired")
                                qtyMasuk = CDbl(drOutstanding("qtymasuk"))
                                qtyKeluarExpired = CDbl(drOutstanding("qtykeluar"))
                                ' This Sisa is local to the batch row and does not affect the
                                ' single-batch path above.
                                Dim Sisa As Double = qtyMasuk - qtyKeluarExpired
                                qtyMasukTemp = 0

                                ' The check is strict, so a demand exactly equal to the remainder
                                ' takes the else branch. That branch also leaves zero outstanding
                                ' and the batch fully consumed.
                                If qtyKeluarOutstanding < Sisa Then
                                    ' Despite its name, qtyMasukTemp holds the batch's new
                                    ' outgoing total: the previous qtykeluar plus the remaining
                                    ' demand.
                                    qtyMasukTemp = qtyKeluarExpired + qtyKeluarOutstanding

                                    qtyKeluarOutstanding = 0

                                    Dim cmduPDETAILL As New SqlCommand
                                    With cmduPDETAILL
                                        .CommandText = "spfm_HistoryExpired_Update"
                                        .CommandType = CommandType.StoredProcedure
                                        .Transaction = transaction
                                        .Connection = conn
                                        .Parameters.Add(New SqlParameter("@KdGudang", SqlDbType.Char, 5, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, New SqlString(Trim(SkdGudang))))
                                        .Parameters.Add(New SqlParameter("@KdLokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, New SqlString(Trim(SkdLokasi))))
                                        .Parameters.Add(New SqlParameter("@KdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, New SqlString(Trim(SkdBarang))))
                                        .Parameters.Add(New SqlParameter("@Expired", SqlDbType.Char, 8, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, New SqlString(Trim(sExpired))))
                                        .Parameters.Add(New SqlParameter("@QtyMasuk", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, New SqlDouble(qtyMasuk)))
                                        .Parameters.Add(New SqlParameter("@QtyKeluar", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, New SqlDouble(qtyMasukTemp)))
                                        .Parameters.Add(New SqlParameter("@Lupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, New SqlDateTime(DateTime.Now)))

                                        .Parameters.Add(New SqlParameter("@Updater", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _updater))
                                        .ExecuteNonQuery()
                                    End With
                                    cmduPDETAILL = Nothing

                                Else

                                    ' The batch is taken in full: qtykeluar + Sisa equals
                                    ' qtymasuk, so nothing remains in it.
                                    qtyMasukTemp = qtyKeluarExpired + Sisa

                                    ' Whatever this batch could not cover carries over to the next
                                    ' row of the loop.
                                    qtyKeluarOutstanding -= Sisa

                                    Dim cmduPDETAILL As New SqlCommand
                                    With cmduPDETAILL
                                        .CommandText = "spfm_HistoryExpired_Update"
                                        .CommandType = CommandType.StoredProcedure
                                        .Transaction = transaction
                                        .Connection = conn
                                        .Parameters.Add(New SqlParameter("@KdGudang", SqlDbType.Char, 5, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, New SqlString(Trim(SkdGudang))))
                                        .Parameters.Add(New SqlParameter("@KdLokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, New SqlString(Trim(SkdLokasi))))
                                        .Parameters.Add(New SqlParameter("@KdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, New SqlString(Trim(SkdBarang))))
                                        .Parameters.Add(New SqlParameter("@Expired", SqlDbType.Char, 8, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, New SqlString(Trim(sExpired))))
                                        .Parameters.Add(New SqlParameter("@QtyMasuk", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, New SqlDouble(qtyMasuk)))
                                        .Parameters.Add(New SqlParameter("@QtyKeluar", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, New SqlDouble(qtyMasukTemp)))
                                        .Parameters.Add(New SqlParameter("@Lupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, New SqlDateTime(DateTime.Now)))

                                        .Parameters.Add(New SqlParameter("@Updater", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _updater))
                                        .ExecuteNonQuery()
                                    End With
                                    cmduPDETAILL = Nothing

                                End If

                                ' The counter advances whether the batch was partly or fully used;
                                ' the outstanding test in the While condition ends the loop early
                                ' once the demand is met.
                                iOutstanding = iOutstanding + 1
                            End While
                        End If
                    End If
                    iGrid = iGrid + 1

                End While
            End If
            'UPDATE VALUE KETERANGAN FLAG AGAR BISA DIHITUNG STOCK OPNAMENYA 
            cmdMasuk.ExecuteNonQuery()
            ' The posting update, the history inserts, the batch updates and the final procedure
            ' all become visible together.
            transaction.Commit()

        Catch ex As Exception
            ' The rollback discards every write made through the transaction, including the lines
            ' processed before the failing one.
            transaction.Rollback()
            ExceptionManager.Publish(ex)
            ' A bare Throw rethrows the original exception with its stack trace, so callers still
            ' see the saldo or expiry message.
            Throw
        Finally
            ' The transaction and the connection are disposed here.
            transaction.Dispose()
            transaction = Nothing
            ' Disposing the connection also closes it; this runs after both the commit and the
            ' rollback.
            conn.Dispose()
        End Try
    End Sub


End Class

End Namespace
