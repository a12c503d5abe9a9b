' Posts an inpatient prescription sale for the current registration and prescription number, with
' all writes inside one SQL transaction. It first refuses to post if the registration is no longer
' open. It then reads from the prescription header whether the sale is cash, and loads the detail
' rows before the transaction starts. Inside the transaction it marks header and details as
' posted, optionally validates the linked transaction record, checks stock and updates cost price
' per detail row, writes sale and material history, and for non-cash prescriptions may write the
' patient billing entry. Any failure rolls back every write and rethrows.
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.SqlClient

Imports DRAVANIX.Common
Imports DRAVANIX.Medinfras.Common
Imports DRAVANIX.Medinfras.Common.Lib
Imports DRAVANIX.Medinfras.DataAccessLayer

Namespace BussinessRules
    Partial Public Class History
        Inherits BRInteractionBase

#Region " Class Member Declarations "

#End Region

#Region " Methods Penjualan Bebas "

        ''' <summary>
        ''' Depends on the fields _noReg, _noTransaksi, _nomorfm, _nobuktiri, _masukpembayaran and
        ''' _updater, which must already be set. The same prescription number and _nomorfm pair keys
        ''' every stored procedure call below.
        ''' </summary>
        Private Sub postingPenjualanRI()
            Dim adapterfm As SqlDataAdapter
            Dim type As Integer
            Dim resepHd As ResepRiHd
            Dim tunai As Boolean
            Dim updateDTCmd As SqlCommand
            Dim updateHDCmd As SqlCommand
            Dim updateHistCmd As SqlCommand
            Dim selectFM As SqlCommand
            Dim cn As SqlConnection
            Dim dr() As DataRow
            Dim A1, A2, A3, A4, A5, A7, HIST, LG As System.Text.StringBuilder

            ' This check runs before any connection is opened, so a closed registration raises the
            ' error without touching the database.
            If Not IsRegRIOpen(Trim(_noReg.Value)) Then
                Throw New Exception("Pasien dengan Nomor Registrasi: " & Trim(_noReg.Value) & " sudah keluar; data tidak bisa di posting.")
            End If
            cn = New SqlConnection(HisConfiguration.ConnectionString)
            updateHDCmd = New SqlCommand
            updateDTCmd = New SqlCommand
            selectFM = New SqlCommand

            updateHistCmd = New SqlCommand
            A1 = New System.Text.StringBuilder
            A2 = New System.Text.StringBuilder
            A3 = New System.Text.StringBuilder
            A4 = New System.Text.StringBuilder
            A5 = New System.Text.StringBuilder
            HIST = New System.Text.StringBuilder
            A7 = New System.Text.StringBuilder
            'cari yg resepnya tunai atau piutang
            resepHd = New ResepRiHd
            ' The header is read only to get the cash flag. That flag is used again at the end to
            ' decide whether a billing row is written, so the object is disposed straight away.
            resepHd.Noresep = _noTransaksi.Value
            resepHd.SelectOne(DRAVANIXRecStatus.CurrentRecord)
            tunai = resepHd.IsResepTunai
            resepHd.Dispose()
            LG = New System.Text.StringBuilder
            ' Each StringBuilder holds the name of one stored procedure. A1 and A5 are read again
            ' for every detail row inside the loop.
            With LG
                'insert dulu history bahan
                .Append("spfm_HistoryResep_InsertPenjualanRI")
            End With
            With HIST
                ' insert history jual
                .Append("spfm_History_InsertPenjualanResepRI")
            End With
            With A1

                .Append("spfm_SaldoInventoryByGdLokasi")
            End With
            With A5

                .Append("spfm_History_PenjualanRI_UpdateHPP")
            End With
            With A2

                .Append("spfm_History_PenjualanRI_UpdateHDResepRI")
            End With
            With A3
                .Append("spfm_History_PenjualanRI_UpdateDTResepRI")
            End With
            With A4
                .Append("spfm_History_SelectDtResepRI")
            End With

            With A7
                .Append("spri_dttransaksijo_UpdateValidasi")
            End With
            ' Sets the posting bit on the prescription header. It has no effect until the
            ' transaction commits.
            With updateHDCmd

                .CommandText = A2.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = cn
                .Parameters.Add(New SqlParameter("@snotran", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
                .Parameters.Add(New SqlParameter("@bPosting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, New SqlBoolean(True)))

            End With
            With updateDTCmd

                .CommandText = A3.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = cn
                .Parameters.Add(New SqlParameter("@snotran", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
                .Parameters.Add(New SqlParameter("@snomorfm", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nomorfm))
                .Parameters.Add(New SqlParameter("@bPosting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, New SqlBoolean(True)))

            End With

            ' Parameters here are added by name and value, so their SQL types are inferred from
            ' the values. The command only runs when _nobuktiri is not blank.
            With updateHistCmd

                .CommandText = A7.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = cn
                .Parameters.Add("@nobukti", _nobuktiri)
                .Parameters.Add("@notransaksi", _noTransaksi)
                .Parameters.Add("@validasi", True)
                .Parameters.Add("@usrupdate", _updater)
            End With

            With selectFM
                .CommandText = A4.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = cn
                .Parameters.Add(New SqlParameter("@sNotranDt", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
                .Parameters.Add(New SqlParameter("@snomorfm", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nomorfm))
            End With
            cn.Open()
            Dim dt1 As DataTable = New DataTable("fm_resepdt")
            adapterfm = New SqlDataAdapter(selectFM)
            ' The detail rows are filled before BeginTransaction. SqlClient rejects a command on a
            ' connection with a pending local transaction unless that command's Transaction is
            ' set, and selectFM is never given one, so this order must stay.
            adapterfm.Fill(dt1)
            dr = dt1.Select()
            Dim trans As SqlTransaction
            trans = cn.BeginTransaction
            ' Every command that runs after this point must be bound to trans. That is why each
            ' per-row and history command also sets .Transaction.
            updateHDCmd.Transaction = trans
            updateDTCmd.Transaction = trans
            updateHistCmd.Transaction = trans
            Try
                ' The header and detail posting flags are written before the stock check. An
                ' insufficient-stock exception later still undoes them through the rollback.
                updateHDCmd.ExecuteNonQuery()
                updateDTCmd.ExecuteNonQuery()
                If Me._nobuktiri.Value.Trim.Length > 0 Then
                    updateHistCmd.ExecuteNonQuery()
                End If
                Dim i As Integer

                i = 1
                If dr.Length > 0 Then
                    ' The counter is 1-based while the array is 0-based. With 3 rows, i takes the
                    ' values 1, 2 and 3, reads dr(0) to dr(2), and stops when i becomes 4.
                    Do Until i > dr.Length
                        Dim SelectCmd1 As SqlCommand = New SqlCommand
                        Dim CmdRF1 As SqlCommand = New SqlCommand
                        Dim ADPT1 As SqlDataAdapter
                        Dim dr1 As DataRow
                        Dim dt0 As DataTable
                        Dim qty1 As Double
                        Dim saldo As Double
                        dr1 = dr(i - 1)
                        With SelectCmd1
                            .CommandText = A1.ToString
                            .CommandType = CommandType.StoredProcedure
                            .Connection = cn
                            ' The stock balance is looked up per item, warehouse and location
                            ' taken from the current detail row.
                            .Parameters.Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(ProcessNull.GetString(dr1.Item("kdBarang")))))
                            .Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(ProcessNull.GetString(dr1.Item("kdgudang")))))
                            .Parameters.Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(ProcessNull.GetString(dr1.Item("kdlokasi")))))
                            .Transaction = trans
                        End With
                        ADPT1 = New SqlDataAdapter(SelectCmd1)
                        dt0 = New DataTable
                        ADPT1.Fill(dt0)
                        saldo = 0
                        qty1 = 0
                        ' If the balance procedure returns no row, saldo stays 0, so any positive
                        ' quantity fails the check below.
                        If dt0.Rows.Count > 0 Then
                            saldo = ProcessNull.GetDouble(dt0.Rows(0).Item("saldo"))
                        End If
                        qty1 = ProcessNull.GetDouble(dr1.Item("hasil"))
                        Dim obat As String
                        obat = ProcessNull.GetString(dr1.Item("nmdesc1"))
                        ' The comparison is strict. A balance of 8 against a quantity of 8 passes,
                        ' while a balance of 5 against 8 throws, naming the item and the available
                        ' 5, and aborts the whole posting.
                        If saldo < qty1 Then
                            Throw New Exception(obat & " pada gudang dan lokasi ini hanya ada " & saldo & ", tidak mencukupi untuk transaksi ini")
                        End If
                        SelectCmd1 = Nothing
                        With CmdRF1
                            .CommandText = A5.ToString
                            .CommandType = CommandType.StoredProcedure
                            .Connection = cn
                            .Parameters.Add(New SqlParameter("@snoresep", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
                            .Parameters.Add(New SqlParameter("@snomorfm", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nomorfm))
                            .Parameters.Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, New SqlString(ProcessNull.GetString(dr1.Item("kdBarang")))))
                            ' Writes the row's hargastock as the cost price, as SQL money with
                            ' precision 19 and scale 4. This runs for each row only after that row
                            ' has passed the stock check.
                            .Parameters.Add(New SqlParameter("@curhpr", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlMoney(ProcessNull.GetDecimal(dr1.Item("hargastock")))))
                            .Transaction = trans
                            .ExecuteNonQuery()
                        End With
                        CmdRF1 = Nothing
                        i = i + 1
                    Loop
                End If
                Dim InCmd1 As SqlCommand = New SqlCommand
                'insert history
                With InCmd1
                    ' The sale history insert runs once, after every detail row has been checked
                    ' and priced.
                    .CommandText = HIST.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = cn
                    .Parameters.Add(New SqlParameter("@sNotransaksiHis", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
                    .Parameters.Add(New SqlParameter("@snomorfm", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nomorfm))
                    .Transaction = trans
                    .ExecuteNonQuery()
                End With
                InCmd1 = Nothing
                'insert laporan obat
                Dim inCMD As SqlCommand = New SqlCommand
                'insert history
                With inCMD
                    .CommandText = LG.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = cn
                    .Parameters.Add(New SqlParameter("@sNotransaksiHis", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksi))
                    .Parameters.Add(New SqlParameter("@snomorfm", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nomorfm))
                    ' Passes the payment flag on to the material history procedure, together with
                    ' the current local time and the updater.
                    .Parameters.Add(New SqlParameter("@bmasukpembayaran", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _masukpembayaran))
                    .Parameters.Add(New SqlParameter("@dalupdate", SqlDbType.DateTime, 8, ParameterDirection.Input, True, _
                    23, 3, "", DataRowVersion.Proposed, New SqlTypes.SqlDateTime(Date.Now)))
                    .Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _updater))

                    .Transaction = trans
                    .ExecuteNonQuery()
                End With
                inCMD = Nothing
                'insert data selalu transaksi untuk pembayaran pasien rawat inap
                If Me._masukpembayaran.Value = (Methods.GetSettingParameter("mskbyrri", HisConfiguration.AppId) = "1") And Not tunai Then
                    Me.writeToPnjMedisRI(cn, trans)
                End If

                ' Commit is reached only when every step above has succeeded.
                trans.Commit()
            Catch ex As Exception
                ' Rollback undoes all posting, pricing and history writes. The exception is
                ' published and then rethrown with Throw, which keeps its original stack.
                trans.Rollback()
                ExceptionManager.Publish(ex)
                Throw
            Finally
                ' Runs on both success and failure, releasing the transaction and closing the
                ' connection.
                trans.Dispose()
                trans = Nothing
                cn.Dispose()
            End Try

        End Sub

#End Region


    End Class
End Namespace
