' Each routine here takes back the posting of one kind of pharmacy transaction. It finds the
' transaction by _noTransaksi, sets its posting flag back to 0, runs a history stored procedure
' and, for some kinds, deletes the records built from it. All writes for one call go through a
' single SqlTransaction on a private connection, so they commit or roll back together. On failure
' the routine rolls back and passes the exception to ExceptionManager.Publish without rethrowing
' it, so the caller returns normally either way. The fields _noTransaksi, _updater, _noTerima and
' _kdSupplier must be set on the instance before a routine runs.
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.Common
Imports DRAVANIX.Common.Methods
Imports DRAVANIX.Common.Math
Imports System.Text
Imports DRAVANIX.Medinfras.BussinessRules.Billing
Imports DRAVANIX.Medinfras.BussinessRules.RawatDarurat

Namespace BussinessRules
    Partial Public Class History
        Inherits BRInteractionBase



#Region "Class Member Declarations"

#End Region

#Region "Unposting"

        ' Ditambahkan 18 Mar 2011 Begin ===================================================
        ' Untuk melakukan pembatalan Posting TukarFakturKonsinyasi
        Private Sub unpostingTukarFakturKonsinyasi()
            ' One connection serves the whole routine. It is opened only just before the
            ' transaction starts and is closed in the Finally block.
            Dim cnUnposting As New SqlConnection(HisConfiguration.ConnectionString)

            Dim sbSPHd As New StringBuilder
            Dim sbSPKonDt As New StringBuilder
            Dim sbSPDt As New StringBuilder
            Dim sbSPTFKonDt As New StringBuilder

            ' Stored Procedure untuk TukarFakturKonsinyasi yang akan di-Unposting
            ' Status Posting akan menjadi belum Post (0)            
            sbSPHd.Append("spfm_TukarFakturHD_UpdatePosting")

            ' Besides the header procedure, three procedures drive the detail walk: one reads
            ' consignment detail rows for a supplier and item, one receives a new qtytf for a
            ' single consignment row, and one reads the exchange detail rows.
            sbSPKonDt.Append("spfm_KonsinyasiDT_SelectBySuppBrgDesc")
            sbSPDt.Append("spfm_KonsinyasiDT_UpdateQty")
            sbSPTFKonDt.Append("spfm_TFKonsinyasiDT_SelectByNoTerima")

            ' Detail TukarFakturKonsinyasi akan di-unposting
            Dim iCommand As New SqlCommand()
            Dim uCommand As New SqlCommand()

            With iCommand
                .CommandText = sbSPHd.ToString()
                .CommandType = CommandType.StoredProcedure
                .Connection = cnUnposting

                ' @bposting is sent as False for the header named by _noTransaksi. This command
                ' runs only after every detail update, so the header is reset only if the whole
                ' walk succeeded.
                .Parameters.Add(New SqlParameter("@snovoucher", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
                .Parameters.Add(New SqlParameter("@bposting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, False))
            End With

            With uCommand
                .CommandText = sbSPTFKonDt.ToString()
                .CommandType = CommandType.StoredProcedure
                .Connection = cnUnposting

                ' The exchange detail rows are selected by _noTerima, not by _noTransaksi, so both
                ' fields must hold matching values before the call.
                .Parameters.Add(New SqlParameter("@snoterima", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTerima))
            End With

            Dim dtTFK As New DataTable("konsinyasiTFTmp")
            Dim daTFK As New SqlDataAdapter(uCommand)

            cnUnposting.Open()
            Dim trans As SqlTransaction = cnUnposting.BeginTransaction
            ' SqlClient refuses to run a command on a connection with a pending local transaction
            ' unless that command's Transaction is set. This is why every command here, including
            ' the ones created per row inside the loop, is bound to trans.
            iCommand.Transaction = trans
            uCommand.Transaction = trans

            Try
                Dim kdBarangTFK As String = String.Empty
                Dim kdBarangK As String = String.Empty
                Dim qtyTF, sisaQtyRebateTFK As Double
                Dim qtyTerima, faktor, FaktorTFD, sisaQtyTFDK, qtyBack, qtyTFK As Double
                Dim noTerima As String
                Dim guidCounter As Guid
                Dim boolPenguranganRebateTFK As Boolean

                Dim dntukar As DataRow()
                Dim i As Integer

                Dim qtySisaFakturK As Double

                ' sisaQtyRebateTFK holds the qtytf value written back to the current consignment
                ' row. It is reassigned on every match, so this initial 0 only matters if no row
                ' matches.
                sisaQtyRebateTFK = 0
                qtySisaFakturK = 0

                ' ============================================================================================================
                ' Proses untuk Pengecekan apakah diskon yang sudah dikeluarkan tidak melebihi jumlah pada Konsinyasi Detail
                ' jika kurang pakai retur kalau tidak pakai diskon(pengurangan sisa di rebate)
                ' =============================================================================================================
                boolPenguranganRebateTFK = True

                ' The adapter finds the connection already open, so Fill leaves it open and reads
                ' inside the transaction.
                daTFK.Fill(dtTFK)
                dntukar = dtTFK.Select()

                ' With no exchange detail rows, the loop is skipped and only the header flag is
                ' reset.
                If dntukar.Length > 0 Then
                    ' The loop counts from 1 and indexes with i - 1, so it still visits every row
                    ' from first to last.
                    For i = 1 To dntukar.Length

                        kdBarangTFK = Trim(dntukar(i - 1)("kdbarang"))
                        ' qtyTF is the quantity to hand back for this exchange item. It shrinks as
                        ' it is spread across the item's consignment rows.
                        qtyTF = CType(dntukar(i - 1)("qtytf"), Double)
                        FaktorTFD = CType(dntukar(i - 1)("faktor"), Double)

                        noTerima = String.Empty

                        ' The flag is reset for each exchange item, so every item starts by
                        ' applying its quantity to its first matching consignment row.
                        boolPenguranganRebateTFK = True

                        Dim cmdKonsinyasi As New SqlCommand
                        Dim dtKonsinyasi As New DataTable("konsinyasiTmp")
                        Dim daKonsinyasi As New SqlDataAdapter(cmdKonsinyasi)
                        Dim iTemp As Integer

                        With cmdKonsinyasi
                            .CommandText = sbSPKonDt.ToString()
                            .CommandType = CommandType.StoredProcedure
                            .Connection = cnUnposting
                            .Transaction = trans

                            ' Consignment rows are chosen by the supplier in _kdSupplier and the
                            ' trimmed item code of the current exchange row.
                            .Parameters.Add(New SqlParameter("@skdsupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdSupplier))
                            .Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, kdBarangTFK))

                        End With

                        daKonsinyasi.Fill(dtKonsinyasi)
                        Dim dntukarK As DataRow() = dtKonsinyasi.Select()

                        ' When an item has no consignment rows, nothing is written for it and the
                        ' loop moves to the next exchange row.
                        If dntukarK.Length > 0 Then
                            For iTemp = 1 To dntukarK.Length
                                noTerima = Trim(dntukarK(iTemp - 1)("noterima"))
                                guidCounter = dntukarK(iTemp - 1)("counter")

                                kdBarangK = Trim(dntukarK(iTemp - 1)("kdbarang"))
                                qtyTFK = CType(dntukarK(iTemp - 1)("qtytf"), Double)
                                faktor = CType(dntukarK(iTemp - 1)("faktor"), Double)

                                qtyTerima = CType(dntukarK(iTemp - 1)("qtyterima"), Double)
                                qtyBack = CType(dntukarK(iTemp - 1)("qtyback"), Double)

                                ' Once an item's quantity has been fully placed, the flag is
                                ' False. Later rows for that item are still read but no longer
                                ' updated.
                                If boolPenguranganRebateTFK = True Then

                                    ' Both codes are trimmed before comparing, so Char padding
                                    ' does not stop a match.
                                    If Trim(kdBarangK) = Trim(kdBarangTFK) Then

                                        ' Example: qtyTF = 10 with rows of qtytf 4 and 8. The
                                        ' first row gets 0 written and qtyTF drops to 6. The
                                        ' second row has 6 > 8 false, so it gets 8 - 6 = 2 and the
                                        ' flag turns False.
                                        If qtyTF > qtyTFK Then
                                            sisaQtyRebateTFK = 0
                                            qtyTF -= qtyTFK
                                        Else
                                            ' When qtyTF equals the row's qtytf, this branch
                                            ' writes 0 and stops, the same as an exact fit. If the
                                            ' rows run out while qtyTF is still larger, the last
                                            ' matched row gets 0 and the leftover quantity is not
                                            ' written anywhere.
                                            sisaQtyRebateTFK = qtyTFK - qtyTF
                                            boolPenguranganRebateTFK = False
                                        End If

                                        ' Update Rebate 
                                        Dim updateCommand2 As New SqlCommand
                                        With updateCommand2
                                            .CommandText = sbSPDt.ToString()
                                            .CommandType = CommandType.StoredProcedure
                                            .Connection = cnUnposting
                                            .Transaction = trans

                                            ' The row is addressed by its receipt number, counter
                                            ' GUID and item code, all taken from the consignment
                                            ' row just read. The value sent is the remainder
                                            ' computed above.
                                            .Parameters.Add(New SqlParameter("@snoterima", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Trim(noTerima)))
                                            .Parameters.Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, guidCounter))
                                            .Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Trim(kdBarangTFK)))
                                            .Parameters.Add(New SqlParameter("@fqtytf", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, sisaQtyRebateTFK))

                                            .ExecuteNonQuery()
                                        End With
                                    End If
                                End If
                            Next
                        End If
                    Next
                End If

                ' The header update runs last, after all detail writes, so a failure in the loop
                ' leaves the header posted once the rollback runs.
                iCommand.ExecuteNonQuery()

                ' The rebate updates and the header change are committed together.
                trans.Commit()

            Catch ex As Exception
                ' The exception is only published. The caller cannot tell a rolled-back unposting
                ' from a successful one.
                trans.Rollback()
                ExceptionManager.Publish(ex)
            Finally
                ' Disposing the transaction and closing the connection run on both paths.
                trans.Dispose()
                trans = Nothing
                cnUnposting.Close()
                cnUnposting = Nothing
            End Try
        End Sub
        ' Ditambahkan 18 Mar 2011 End. ====================================================

        ' Modified : 20120829
        Private Sub unpostingpenjc()
            ' ** Validation section
            Dim errMessage As String = "Penjualan BP tidak bisa di-unposting; penjualan belum di posting / penjualan ini sudah dilakukan pembayaran"

            ' The sales header is loaded by _noTransaksi so its posting flag can be checked before
            ' anything is changed.
            Dim objPenjcBebasBPHD As New penjcHd(HisConfiguration.ConnectionString)
            objPenjcBebasBPHD.Nobukti = _noTransaksi

            ' If no header row is found, the routine does nothing and publishes no message.
            If objPenjcBebasBPHD.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                ' OrElse skips the payment lookup when the sale is not posted. The routine refuses
                ' either an unposted sale or one with a payment row.
                If Not objPenjcBebasBPHD.Posting.Value OrElse fPaymentExists_penjc(_noTransaksi.Value) Then
                    ' The refusal is published rather than thrown, and the routine exits before
                    ' any connection is opened.
                    ExceptionManager.Publish(New Exception(errMessage))
                    Exit Sub
                End If

                ' *****
                Dim cnUnposting As New SqlConnection(HisConfiguration.ConnectionString)

                Dim updateSQL As String
                ' Besides clearing posting, the update records who unposted the sale and stamps
                ' the server time.
                updateSQL = "update fm_hdpenjc set posting = 0, updater = @updater, lupdate1 = getdate() where nobukti = @nobukti"
                Dim updateCommand As SqlCommand
                cnUnposting.Open()
                updateCommand = New SqlCommand()
                With updateCommand
                    .CommandText = updateSQL
                    .CommandType = CommandType.Text
                    .Connection = cnUnposting

                    .Parameters.Add(New SqlParameter("@nobukti", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
                    .Parameters.Add(New SqlParameter("@updater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))
                End With

                ' Ditambahkan pada Tgl 07 Juni 2011 Begin ===================================================
                Dim strSPNotrans As String
                ' The history procedure receives the same document number and the updater. It runs
                ' inside the same transaction, right after the flag update.
                strSPNotrans = "spfm_History_Unposting_InsertPenjualanC"

                ' Dibuat pada Tgl 05 Mei 2010. 
                ' Proses unposting transaksi ini adalah :
                ' 1. Mengupdate status yang semula posted(1) menjadi (0) / belum diposting menjadi 0
                ' 2. Mendelete data transaksi tersebut.
                Dim deleteCommand As New SqlCommand()
                With deleteCommand
                    .CommandText = strSPNotrans
                    .CommandType = CommandType.StoredProcedure
                    .Connection = cnUnposting

                    ' The number is sent here as NVarChar(15), while the update above sends it as
                    ' Char(10).
                    .Parameters.Add(New SqlParameter("@sNotransaksiHis", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
                    .Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))
                End With
                ' Ditambahkan pada Tgl 07 Juni 2011 End. =====================================================

                Dim trans As SqlTransaction = cnUnposting.BeginTransaction
                ' Both commands share the transaction, so the flag change and the history
                ' procedure commit or roll back together.
                updateCommand.Transaction = trans
                deleteCommand.Transaction = trans
                Try
                    ' The flag update runs before the history procedure.
                    updateCommand.ExecuteNonQuery()
                    deleteCommand.ExecuteNonQuery()

                    trans.Commit()
                Catch ex As Exception
                    trans.Rollback()
                    ExceptionManager.Publish(ex)
                Finally
                    cnUnposting.Close()
                    cnUnposting = Nothing
                End Try
            End If
        End Sub

        ' Penambahan ini Untuk mengetahui data ini pernah dibayar atau tidak

        Private Function fPaymentExists_penjc(ByVal nobukti As String) As Boolean
            ' Returns True when the sales document has at least one row in fm_dtByrPiutangC, which
            ' the caller treats as already paid.
            Dim exists As Boolean
            Dim sqlcommand As SqlCommand
            Dim Str_SQL As String
            ' Only whether a row exists matters; the selected columns are never read.
            Str_SQL = "Select * from fm_dtByrPiutangC where nobukti = @nobukti"
            Dim Sqlconnection As New SqlConnection(HisConfiguration.ConnectionString)
            sqlcommand = New SqlCommand(Str_SQL, Sqlconnection)
            Dim oSQLTable As SqlDataReader
            exists = False

            ' Open sits outside the Try. A connection failure therefore propagates to the caller
            ' instead of producing False.
            Sqlconnection.Open()
            Try
                ' The parameter value comes from the _noTransaksi field, not from the nobukti
                ' argument. The result depends on the field, and the one caller passes that same
                ' value.
                sqlcommand.Parameters.Add("@nobukti", _noTransaksi.Value)
                ' CloseConnection makes closing the reader also close the connection. The Close in
                ' the Finally block then covers only a failure before the reader exists.
                oSQLTable = sqlcommand.ExecuteReader(CommandBehavior.CloseConnection)

                ' Read returns True as soon as one matching row is found. No rows gives False.
                exists = oSQLTable.Read()
                oSQLTable.Close()
            Finally
                Sqlconnection.Close()
            End Try
            Return exists
        End Function

        Private Sub unpostingReturResepBebas()
            ' The header is loaded only to confirm the document exists. Its posting flag and any
            ' payments are not checked here.
            Dim objReturResepBebasHD As New returBebasHd(HisConfiguration.ConnectionString)
            Dim errMessage As String = "Retur Resep ini sudah dibayar atau belum di posting"

            objReturResepBebasHD.Nobukti = _noTransaksi
            ' A missing header means nothing is changed and no message is published.
            If objReturResepBebasHD.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                Dim cnUnposting As New SqlConnection(HisConfiguration.ConnectionString)

                Dim updateSQL As String
                ' Only the posting flag is cleared; no updater or timestamp is written for this
                ' kind.
                updateSQL = "update fm_hdreturbebas set posting = 0 where nobukti = @noresep"
                Dim sqlCommand As SqlCommand

                cnUnposting.Open()
                sqlCommand = New SqlCommand()
                With sqlCommand
                    .CommandText = updateSQL
                    .CommandType = CommandType.Text
                    .Connection = cnUnposting

                    .Parameters.Add(New SqlParameter("@noresep", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
                End With

                ' Ditambahkan pada Tgl 07 Juni 2011 Begin ===================================================
                Dim strSPNotrans As String
                strSPNotrans = "spfm_History_Unposting_InsertPenjualanReturResepBebas"

                ' Dibuat pada Tgl 05 Mei 2010. 
                ' Proses unposting transaksi ini adalah :
                ' 1. Mengupdate status yang semula posted(1) menjadi (0) / belum diposting menjadi 0
                ' 2. Mendelete data transaksi tersebut.
                Dim deleteCommand As New SqlCommand()
                With deleteCommand
                    .CommandText = strSPNotrans
                    .CommandType = CommandType.StoredProcedure
                    .Connection = cnUnposting

                    ' This history procedure receives only the document number, with no updater.
                    .Parameters.Add(New SqlParameter("@sNotransaksiHis", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
                End With
                ' Ditambahkan pada Tgl 07 Juni 2011 End. =====================================================

                Dim trans As SqlTransaction = cnUnposting.BeginTransaction
                sqlCommand.Transaction = trans
                deleteCommand.Transaction = trans

                Try
                    sqlCommand.ExecuteNonQuery()
                    ' The flag update runs before the history procedure, and both commit together.
                    deleteCommand.ExecuteNonQuery()
                    trans.Commit()
                Catch ex As Exception
                    trans.Rollback()
                    ExceptionManager.Publish(ex)
                Finally
                    cnUnposting.Close()
                    cnUnposting = Nothing
                End Try
            End If
        End Sub

        ' Created: 20080405
        Private Sub unpostingReturResepRD()
            ' This routine handles emergency-unit prescription returns. In addition, it removes
            ' the service transaction rows booked for the return under a configured service code.
            Dim objReturResepHD As New RawatDarurat.returResepHD(HisConfiguration.ConnectionString)
            Dim errMessage As String = "Retur Resep sudah di validasi atau sudah dilakukan pembayaran oleh bagian keuangan."

            objReturResepHD.Nobukti = _noTransaksi
            If objReturResepHD.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                Dim cnUnposting As New SqlConnection(HisConfiguration.ConnectionString)

                Dim updateSQL As String
                ' This update clears the flag with no posted or payment check beforehand.
                updateSQL = "update fm_hdreturrsprd set posting = 0 where nobukti = @noresep"
                Dim sqlCommand As SqlCommand

                cnUnposting.Open()
                sqlCommand = New SqlCommand()
                With sqlCommand
                    .CommandText = updateSQL
                    .CommandType = CommandType.Text
                    .Connection = cnUnposting

                    .Parameters.Add(New SqlParameter("@noresep", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
                End With

                ' Ditambahkan pada Tgl 07 Juni 2011 Begin ===================================================
                Dim strSPNotrans As String
                strSPNotrans = "spfm_History_Unposting_InsertPenjualanReturResepRD"

                ' Dibuat pada Tgl 05 Mei 2010. 
                ' Proses unposting transaksi ini adalah :
                ' 1. Mengupdate status yang semula posted(1) menjadi (0) / belum diposting menjadi 0
                ' 2. Mendelete data transaksi tersebut.
                Dim deleteCommand As New SqlCommand()
                With deleteCommand
                    .CommandText = strSPNotrans
                    .CommandType = CommandType.StoredProcedure
                    .Connection = cnUnposting

                    .Parameters.Add(New SqlParameter("@sNotransaksiHis", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
                End With
                ' Ditambahkan pada Tgl 07 Juni 2011 End. =====================================================

                GetSettingParameter("lynrtrrd", "FM_")
                Dim deleteCommand2 As New SqlCommand()
                With deleteCommand2
                    ' The batch first stores a header number from the matching detail rows,
                    ' because that number cannot be found once the details are deleted. It then
                    ' deletes the details and the header. If several detail rows match, the
                    ' variable keeps one of their values, so only one header is deleted. If none
                    ' match, it stays NULL and the header delete removes nothing.
                    .CommandText = "declare @NNN as varchar(15);select @NNN = nobukti from md_dttransaksiRD where noresep = @NoTrans and kdlayan = @KdLayan; delete from md_dttransaksiRD where noresep = @NoTrans and kdlayan = @KdLayan; delete from md_hdtransaksird where nobukti = @NNN;"
                    .CommandType = CommandType.Text
                    .Connection = cnUnposting
                    .Parameters.Add(New SqlParameter("@NoTrans", _noTransaksi))
                    ' The service code comes from the "lynrtrrd" setting under the "FM_" group.
                    ' Concatenating with "" turns a Nothing result into an empty string.
                    .Parameters.Add(New SqlParameter("@KdLayan", GetSettingParameter("lynrtrrd", "FM_") & ""))
                End With


                Dim trans As SqlTransaction = cnUnposting.BeginTransaction
                sqlCommand.Transaction = trans
                deleteCommand.Transaction = trans
                ' All three commands share one transaction, so the history procedure, the flag
                ' change and the deletions stand or fall together.
                deleteCommand2.Transaction = trans
                Try
                    sqlCommand.ExecuteNonQuery()
                    deleteCommand.ExecuteNonQuery()
                    ' The service transaction cleanup runs last, after the flag update and the
                    ' history procedure.
                    deleteCommand2.ExecuteNonQuery()
                    trans.Commit()
                Catch ex As Exception
                    trans.Rollback()
                    ExceptionManager.Publish(ex)
                Finally
                    cnUnposting.Close()
                    cnUnposting = Nothing
                End Try
            End If
        End Sub

        ' Created: 20080613
        Private Sub unpostingReturResepRI()
            ' This routine handles inpatient prescription returns. Before unposting, it checks the
            ' posting flag and calls fPostingExistsRI with the return's registration number.
            Dim objReturResepHD As New returResepRiHD(HisConfiguration.ConnectionString)
            Dim errMessage As String = "Retur Resep sudah di validasi oleh bagian keuangan."

            objReturResepHD.Nobukti = _noTransaksi
            If objReturResepHD.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                ' The registration number is read from the loaded header and is needed only for
                ' the check that follows.
                Dim strNoReg As String = objReturResepHD.NoReg.Value
                ' The routine refuses when the header is not posted or when fPostingExistsRI
                ' returns True. The refusal is published, not thrown, before any connection is
                ' opened.
                If Not objReturResepHD.Posting.Value OrElse fPostingExistsRI(strNoReg, _noTransaksi.Value) Then
                    ExceptionManager.Publish(New Exception(errMessage))
                    Exit Sub
                End If

                Dim cnUnposting As New SqlConnection(HisConfiguration.ConnectionString)

                Dim updateSQL As String
                updateSQL = "update fm_hdreturrspri set posting = 0 where nobukti = @noresep"
                Dim sqlCommand As SqlCommand

                cnUnposting.Open()
                sqlCommand = New SqlCommand()
                With sqlCommand
                    .CommandText = updateSQL
                    .CommandType = CommandType.Text
                    .Connection = cnUnposting

                    .Parameters.Add(New SqlParameter("@noresep", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
                End With

                ' Ditambahkan pada Tgl 07 Juni 2011 Begin ===================================================
                Dim strSPNotrans As String
                strSPNotrans = "spfm_History_Unposting_InsertPenjualanReturResepRI"

                ' Dibuat pada Tgl 05 Mei 2010. 
                ' Proses unposting transaksi ini adalah :
                ' 1. Mengupdate status yang semula posted(1) menjadi (0) / belum diposting menjadi 0
                ' 2. Mendelete data transaksi tersebut.
                Dim deleteCommand As New SqlCommand()
                With deleteCommand
                    .CommandText = strSPNotrans
                    .CommandType = CommandType.StoredProcedure
                    .Connection = cnUnposting

                    .Parameters.Add(New SqlParameter("@sNotransaksiHis", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
                End With
                ' Ditambahkan pada Tgl 07 Juni 2011 End. =====================================================

                Dim strSQL As String
                ' This query collects the service transaction header numbers tied to this return
                ' through nobuktipnj.
                strSQL = "select rdt.nobukti from md_dttransaksi rdt where nobuktipnj = @noresep"
                Dim dtMDDtTransaksi As New DataTable("md_dttransaksi")
                Dim daMDDtTransaksi As New SqlDataAdapter
                Dim ObjSqlCommand As New SqlCommand
                With ObjSqlCommand
                    .CommandText = strSQL
                    .CommandType = CommandType.Text
                    .Connection = cnUnposting
                    .Parameters.Add(New SqlParameter("@noresep", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
                End With
                daMDDtTransaksi.SelectCommand = ObjSqlCommand
                ' These numbers are read before the transaction starts and before the detail rows
                ' are deleted, because afterwards there would be nothing left to look them up by.
                daMDDtTransaksi.Fill(dtMDDtTransaksi)
                Dim rowcount As Integer
                rowcount = dtMDDtTransaksi.Rows.Count

                ' The flag update, the history procedure and both delete steps below all run in
                ' this one transaction.
                Dim trans As SqlTransaction = cnUnposting.BeginTransaction
                sqlCommand.Transaction = trans
                deleteCommand.Transaction = trans
                Try
                    sqlCommand.ExecuteNonQuery()
                    deleteCommand.ExecuteNonQuery()
                    ' 24 Sept 2010: HD transaksi ada relasi HD->DT
                    Dim strSQL2 As String

                    ' All service transaction detail rows linked to the return are deleted before
                    ' their headers.
                    strSQL2 = "delete md_dttransaksi where nobuktipnj = @nobuktipnj"

                    Dim uCommand As New SqlCommand
                    With uCommand

                        .CommandText = strSQL2
                        .CommandType = CommandType.Text
                        .Connection = cnUnposting
                        .Transaction = trans
                        ' The document number is trimmed here, while the other commands pass
                        ' _noTransaksi untrimmed.
                        .Parameters.Add(New SqlParameter("@nobuktipnj", Trim(_noTransaksi.Value)))
                        .ExecuteNonQuery()
                    End With
                    ' Fungsi hapus HD Nomor Transaksi
                    Dim RowPosItem As Integer = 0

                    ' One delete runs per collected row. If several detail rows shared a header
                    ' number, the later deletes for it remove nothing.
                    While dtMDDtTransaksi.Rows.Count > RowPosItem
                        Dim strTransHD As String

                        strTransHD = CType(dtMDDtTransaksi.Rows(RowPosItem)("nobukti"), String)

                        Dim strSQL3 As String
                        strSQL3 = "delete md_hdtransaksi where nobukti = @nobukti"
                        Dim uCommand2 As New SqlCommand
                        With uCommand2
                            .CommandText = strSQL3
                            .CommandType = CommandType.Text
                            .Connection = cnUnposting
                            .Transaction = trans
                            ' The header number from the pre-read table is trimmed before it is
                            ' matched.
                            .Parameters.Add(New SqlParameter("@nobukti", Trim(strTransHD)))
                            .ExecuteNonQuery()
                        End With
                        RowPosItem += 1
                    End While
                    ' The commit happens only after every header delete succeeds. Any failure
                    ' rolls back the flag change and all deletions.
                    trans.Commit()
                Catch ex As Exception
                    trans.Rollback()
                    ExceptionManager.Publish(ex)
                Finally
                    cnUnposting.Close()
                    cnUnposting = Nothing
                End Try
            End If
        End Sub

        Private Sub unpostingReturResepRJ()
            ' This routine handles outpatient prescription returns. Like the free-sale return
            ' routine, it checks only that the header exists before unposting.
            Dim objReturResepHD As New returResepHD(HisConfiguration.ConnectionString)
            Dim errMessage As String = "Retur Resep ini sudah dibayar atau belum di posting"

            objReturResepHD.Nobukti = _noTransaksi
            If objReturResepHD.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                Dim cnUnposting As New SqlConnection(HisConfiguration.ConnectionString)

                Dim updateSQL As String
                ' Only the posting flag is cleared; no service transaction rows are touched for
                ' this kind.
                updateSQL = "update fm_hdreturrsp set posting = 0 where nobukti = @noresep"
                Dim sqlCommand As SqlCommand

                cnUnposting.Open()
                sqlCommand = New SqlCommand()
                With sqlCommand
                    .CommandText = updateSQL
                    .CommandType = CommandType.Text
                    .Connection = cnUnposting

                    .Parameters.Add(New SqlParameter("@noresep", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
                End With

                ' Ditambahkan pada Tgl 07 Juni 2011 Begin ===================================================
                Dim strSPNotrans As String
                strSPNotrans = "spfm_History_Unposting_InsertPenjualanReturResepRJ"

                ' Dibuat pada Tgl 05 Mei 2010. 
                ' Proses unposting transaksi ini adalah :
                ' 1. Mengupdate status yang semula posted(1) menjadi (0) / belum diposting menjadi 0
                ' 2. Mendelete data transaksi tersebut.
                Dim deleteCommand As New SqlCommand()
                With deleteCommand
                    .CommandText = strSPNotrans
                    .CommandType = CommandType.StoredProcedure
                    .Connection = cnUnposting

                    .Parameters.Add(New SqlParameter("@sNotransaksiHis", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
                End With
                ' Ditambahkan pada Tgl 07 Juni 2011 End. =====================================================


                Dim trans As SqlTransaction = cnUnposting.BeginTransaction
                sqlCommand.Transaction = trans
                deleteCommand.Transaction = trans
                Try
                    ' The flag update runs first, then the history procedure, and both commit
                    ' together.
                    sqlCommand.ExecuteNonQuery()
                    deleteCommand.ExecuteNonQuery()
                    trans.Commit()
                Catch ex As Exception
                    trans.Rollback()
                    ExceptionManager.Publish(ex)
                Finally
                    cnUnposting.Close()
                    cnUnposting = Nothing
                End Try
            End If
        End Sub

#End Region

    End Class
End Namespace
