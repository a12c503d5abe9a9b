' Reads and updates emergency-care payment records by running SQL Server stored procedures, taking
' every argument from fields of the partial class, so a caller sets those fields first and then
' calls a method. The two select methods and the two single-update methods share the class-level
' _mainConnection, opening it just before execution and closing it in Finally. UpdateBatalAll
' instead opens its own connection and runs ten cancellation procedures in a fixed order inside
' one transaction, committing only when every step has succeeded. Errors in all five methods are
' handed to ExceptionManager.Publish and not rethrown, so a failure shows up to the caller as
' Nothing or False.
Imports DRAVANIX.SystemFrameWork
Imports DRAVANIX.Common
Imports System.Text


Namespace BussinessRules.RawatDarurat
    Partial Public Class bayar
        Inherits BRInteractionBase


        ''' <summary>
        ''' To execute sprd_bayar_SelectByOtomatisTglBayar stored procedure and fill then into a DataTable object.
        ''' </summary>
        ''' <returns>DataTable</returns>
        Public Function SelectByOtomatisTglBayar() As DataTable
            ' Left unassigned on purpose: if the parameter setup, Open or Fill throws, the
            ' exception is published and the function returns Nothing, so callers must test for
            ' Nothing before reading rows.
            Dim _result As DataTable
            Dim cmd As New SqlClient.SqlCommand
            Dim dataAdapter As SqlClient.SqlDataAdapter

            cmd.CommandText = "dbo.[sprd_bayar_SelectByOtomatisTglBayar]"
            cmd.CommandType = CommandType.StoredProcedure

            ' The table is named rd_bayar, and that name travels with the returned DataTable to
            ' any caller that looks tables up by name.
            Dim dtb As New DataTable("rd_bayar")
            ' The adapter holds a reference to the same command object, so the connection and
            ' parameter added after this line are still used by Fill.
            dataAdapter = New SqlClient.SqlDataAdapter(cmd)
            cmd.Connection = _mainConnection

            Try
                ' Size 8, precision 23 and scale 3 describe a SQL datetime value; the value comes
                ' from _tglBayar, which must already be set on this instance.
                cmd.Parameters.Add(New SqlClient.SqlParameter("@tglBayar", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tglBayar))

                ' Opening the connection first means Fill leaves it open, so closing it is left to
                ' the Finally block.
                _mainConnection.Open()
                dataAdapter.Fill(dtb)

                _result = dtb

            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                ' Runs on success and on failure; closing a connection that never opened does
                ' nothing, so an Open failure does not cause a second exception here.
                _mainConnection.Close()
                cmd.Dispose()
                dataAdapter.Dispose()
            End Try
            Return _result
        End Function


        ''' <summary>
        ''' Saves the payer name and note for the payment in _noBayar, stamping _usrupdate. Returns
        ''' True whenever ExecuteNonQuery finishes without an exception; the affected-row count is
        ''' not checked, so True is also returned when no row matched.
        ''' </summary>
        Public Function updatePembayar() As Boolean

            Dim _result As Boolean = False
            Dim cmd As New SqlClient.SqlCommand
            cmd.CommandText = "sprd_bayar_UpdatePembayar"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = _mainConnection
            Try
                ' Char with size 15 means a payment number longer than 15 characters is cut off
                ' when sent, and a shorter one is padded by the column type.
                cmd.Parameters.Add(New SqlClient.SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noBayar))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@pembayar", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _pembayar))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@keterangan", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _keterangan))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _usrupdate))

                _mainConnection.Open()
                cmd.ExecuteNonQuery()
                _result = True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
            End Try
            Return _result
        End Function

        ''' <summary>
        ''' Declared without a return type, so it returns Object: True after the procedure runs, but
        ''' Nothing (not False) on failure, because _result starts as Nothing. A caller writing "If
        ''' Update_NoKwitansi() = False" therefore does not catch the failure case.
        ''' </summary>
        Public Function Update_NoKwitansi()

            Dim _result = Nothing
            Dim cmdToExecute As New SqlClient.SqlCommand
            cmdToExecute.CommandText = "dbo.[sprd_Bayar_Update_NoKwitansi]"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection
            Try
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noBayar))
                ' The receipt number is sent as Char 50, wider than the 15 used for the payment
                ' number, so the two values are not interchangeable in length.
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@nokwitansi", SqlDbType.Char, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nokwitansi))
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _usrupdate))


                _mainConnection.Open()
                cmdToExecute.ExecuteNonQuery()

                ' Set only after ExecuteNonQuery returns, so an exception leaves the result at
                ' Nothing.
                _result = True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
            Return _result
        End Function


        ''' <summary>
        ''' Loads payment rows for one registration for receipt printing, passing the value of NoReg
        ''' rather than the _noReg field used by UpdateBatalAll. As in SelectByOtomatisTglBayar, a
        ''' failure returns Nothing.
        ''' </summary>
        Public Function SelectByNoRegForCetakKW() As DataTable
            Dim _result As DataTable
            Dim cmd As New SqlClient.SqlCommand
            Dim dataAdapter As SqlClient.SqlDataAdapter

            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "dbo.[sprd_Bayar_SelectByNoreg3]"
            cmd.Connection = _mainConnection
            ' The DataTable is named after the procedure, which differs from the rd_bayar name
            ' used by SelectByOtomatisTglBayar.
            Dim dtb As New DataTable("sprd_Bayar_SelectByNoreg3")
            dataAdapter = New SqlClient.SqlDataAdapter(cmd)
            Try
                ' The source column and row version arguments only matter when an adapter writes
                ' changes back from rows; for this directly executed command only the value NoReg
                ' counts.
                cmd.Parameters.Add(New SqlClient.SqlParameter("@noReg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, Nothing, DataRowVersion.Current, NoReg))

                _mainConnection.Open()
                dataAdapter.Fill(dtb)
                _result = dtb

            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
                dataAdapter.Dispose()
            End Try
            Return _result
        End Function

        ''' <summary>
        ''' Melakukan update pembatalan data pembayaran
        ''' </summary>
        Public Function UpdateBatalAll() As Boolean
            ' Stays False unless the transaction commits, so every failure path after the Open
            ' returns False.
            Dim myResult As Boolean = False
            ' A fresh connection is used instead of _mainConnection because a transaction belongs
            ' to one connection, and all ten commands below must run on it to commit or roll back
            ' together.
            Dim conn As New SqlClient.SqlConnection(ConnectionString)
            Dim strSQL As New Text.StringBuilder
            Dim strSQL_DepositInsert As New Text.StringBuilder
            Dim strSQL_DeleteInvoicePribadi As New Text.StringBuilder
            Dim strSQL_DeleteInvoiceInstansi As New Text.StringBuilder
            Dim strSQL_DelUpdBayarDetailVoid As New Text.StringBuilder
            Dim strSQL_DelUpdObatBayarVoid As New Text.StringBuilder
            Dim strSQL_DelUpdLogistikBayarVoid As New Text.StringBuilder
            Dim strSQL_UpdateBayarVoidTransaksiRD As New Text.StringBuilder
            Dim strSQL_UpdateBayarVoidObatTransaksiRD As New Text.StringBuilder
            Dim strSQL_UpdateBayarVoidLogistikTransaksiRD As New Text.StringBuilder

            ' Each builder only holds one stored procedure name; nothing else is appended.
            strSQL.Append("sprd_Bayar_BatalAll")
            strSQL_DepositInsert.Append("sprd_Deposit_Insert_Batal")
            strSQL_DeleteInvoicePribadi.Append("sprs_PiutangPribadi_DeleteInvoice")
            strSQL_DeleteInvoiceInstansi.Append("sprs_PiutangInstansi_DeleteInvoice")
            strSQL_DelUpdBayarDetailVoid.Append("sprd_Transaksi_Detil_UpdateBayarVoid")
            strSQL_DelUpdObatBayarVoid.Append("sprd_Transaksi_Obat_UpdateBayarVoid")
            strSQL_DelUpdLogistikBayarVoid.Append("sprd_Transaksi_Logistik_UpdateBayarVoid")
            strSQL_UpdateBayarVoidTransaksiRD.Append("spmd_dttransaksird_updatebayarvoid")
            strSQL_UpdateBayarVoidObatTransaksiRD.Append("spmd_dttrobatrd_UpdateBayarVoid")
            strSQL_UpdateBayarVoidLogistikTransaksiRD.Append("spmd_dttrlogistikrd_UpdateBayarVoid")

            ' Open is outside the Try, so a failure to connect reaches the caller as an exception
            ' rather than being published and returned as False.
            conn.Open()
            ' Starts as Nothing so the Catch block can tell whether BeginTransaction ever
            ' succeeded.
            Dim trans As SqlClient.SqlTransaction = Nothing

            Try

                ' Every command below assigns this transaction; SqlClient refuses to execute a
                ' command on a connection with a pending transaction unless the command is
                ' enlisted in it.
                trans = conn.BeginTransaction

                Dim cmd As New SqlClient.SqlCommand
                Dim cmdDepositInsert As New SqlClient.SqlCommand
                Dim cmdCancelPiutangPribadi As New SqlClient.SqlCommand
                Dim cmdCancelPiutangInstansi As New SqlClient.SqlCommand
                Dim cmdDelUpdBayarDetailVoid As New SqlClient.SqlCommand
                Dim cmdDelUpdObatBayarVoid As New SqlClient.SqlCommand
                Dim cmdDelUpdLogistikBayarVoid As New SqlClient.SqlCommand
                Dim cmdUpdateBayarVoidTransaksiRD As New SqlClient.SqlCommand
                Dim cmdUpdateBayarVoidObatTransaksiRD As New SqlClient.SqlCommand
                Dim cmdUpdateBayarVoidLogistikTransaksiRD As New SqlClient.SqlCommand

                ' First step cancels the payment itself, passing the main number _noBayar together
                ' with _nobayar1 and _nobayar2 and the updating user.
                With cmd
                    .CommandText = strSQL.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = conn
                    .Transaction = trans
                    .Parameters.Add(New SqlClient.SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noBayar))
                    .Parameters.Add(New SqlClient.SqlParameter("@nobayar1", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobayar1))
                    .Parameters.Add(New SqlClient.SqlParameter("@nobayar2", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobayar2))
                    .Parameters.Add(New SqlClient.SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _usrupdate))
                    .ExecuteNonQuery()
                End With

                ' AddWithValue infers the SQL types from the field values, and the updating user
                ' is passed as @usrinsert, so the same person is recorded for the deposit row.
                With cmdDepositInsert
                    .CommandText = strSQL_DepositInsert.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = conn
                    .Transaction = trans
                    .Parameters.AddWithValue("@nobayar", _noBayar)
                    .Parameters.AddWithValue("@usrinsert", _usrupdate)
                    .ExecuteNonQuery()
                End With

                ' _nobayar1 is sent as the private receivable number and _nobayar2 in the next
                ' step as the institution receivable number, both tagged with _app.
                With cmdCancelPiutangPribadi
                    .CommandText = strSQL_DeleteInvoicePribadi.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = conn
                    .Transaction = trans
                    .Parameters.Add(New SqlClient.SqlParameter("@noPiutang", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobayar1))
                    .Parameters.Add(New SqlClient.SqlParameter("@app", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _app))
                    .ExecuteNonQuery()
                End With

                With cmdCancelPiutangInstansi
                    .CommandText = strSQL_DeleteInvoiceInstansi.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = conn
                    .Transaction = trans
                    .Parameters.Add(New SqlClient.SqlParameter("@noPiutang", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobayar2))
                    .Parameters.Add(New SqlClient.SqlParameter("@app", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _app))
                    .ExecuteNonQuery()
                End With

                ' The six steps from here all take the same five values (_noReg, _noBayar,
                ' _nobayar1, _nobayar2, _usrupdate) and run in pairs: service detail, then its
                ' dttransaksird counterpart, then medicine and its counterpart, then logistics and
                ' its counterpart.
                With cmdDelUpdBayarDetailVoid
                    .CommandText = strSQL_DelUpdBayarDetailVoid.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = conn
                    .Transaction = trans
                    .Parameters.Add(New SqlClient.SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noReg))
                    .Parameters.Add(New SqlClient.SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noBayar))
                    .Parameters.Add(New SqlClient.SqlParameter("@nobayar1", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobayar1))
                    .Parameters.Add(New SqlClient.SqlParameter("@nobayar2", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobayar2))
                    .Parameters.Add(New SqlClient.SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _usrupdate))
                    .ExecuteNonQuery()
                End With

                ' Runs second in the detail sequence, although its name was built in a different
                ' order above; execution order follows the With blocks, not the declarations.
                With cmdUpdateBayarVoidTransaksiRD
                    .CommandText = strSQL_UpdateBayarVoidTransaksiRD.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = conn
                    .Transaction = trans
                    .Parameters.Add(New SqlClient.SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noReg))
                    .Parameters.Add(New SqlClient.SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noBayar))
                    .Parameters.Add(New SqlClient.SqlParameter("@nobayar1", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobayar1))
                    .Parameters.Add(New SqlClient.SqlParameter("@nobayar2", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobayar2))
                    .Parameters.Add(New SqlClient.SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _usrupdate))
                    .ExecuteNonQuery()
                End With

                ' If this step throws, the payment cancellation, deposit, receivable deletions and
                ' both service-detail updates already executed are all undone by the rollback in
                ' the Catch block.
                With cmdDelUpdObatBayarVoid
                    .CommandText = strSQL_DelUpdObatBayarVoid.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = conn
                    .Transaction = trans
                    .Parameters.Add(New SqlClient.SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noReg))
                    .Parameters.Add(New SqlClient.SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noBayar))
                    .Parameters.Add(New SqlClient.SqlParameter("@nobayar1", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobayar1))
                    .Parameters.Add(New SqlClient.SqlParameter("@nobayar2", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobayar2))
                    .Parameters.Add(New SqlClient.SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _usrupdate))
                    .ExecuteNonQuery()
                End With

                With cmdUpdateBayarVoidObatTransaksiRD
                    .CommandText = strSQL_UpdateBayarVoidObatTransaksiRD.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = conn
                    .Transaction = trans
                    .Parameters.Add(New SqlClient.SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noReg))
                    .Parameters.Add(New SqlClient.SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noBayar))
                    .Parameters.Add(New SqlClient.SqlParameter("@nobayar1", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobayar1))
                    .Parameters.Add(New SqlClient.SqlParameter("@nobayar2", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobayar2))
                    .Parameters.Add(New SqlClient.SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _usrupdate))
                    .ExecuteNonQuery()
                End With

                With cmdDelUpdLogistikBayarVoid
                    .CommandText = strSQL_DelUpdLogistikBayarVoid.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = conn
                    .Transaction = trans
                    .Parameters.Add(New SqlClient.SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noReg))
                    .Parameters.Add(New SqlClient.SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noBayar))
                    .Parameters.Add(New SqlClient.SqlParameter("@nobayar1", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobayar1))
                    .Parameters.Add(New SqlClient.SqlParameter("@nobayar2", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobayar2))
                    .Parameters.Add(New SqlClient.SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _usrupdate))
                    .ExecuteNonQuery()
                End With

                ' Last of the ten steps; reaching its end means every procedure returned without
                ' an exception.
                With cmdUpdateBayarVoidLogistikTransaksiRD
                    .CommandText = strSQL_UpdateBayarVoidLogistikTransaksiRD.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = conn
                    .Transaction = trans
                    .Parameters.Add(New SqlClient.SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noReg))
                    .Parameters.Add(New SqlClient.SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noBayar))
                    .Parameters.Add(New SqlClient.SqlParameter("@nobayar1", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobayar1))
                    .Parameters.Add(New SqlClient.SqlParameter("@nobayar2", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobayar2))
                    .Parameters.Add(New SqlClient.SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _usrupdate))
                    .ExecuteNonQuery()
                End With

                ' Commit happens only here, so changes become visible to other connections all at
                ' once or not at all.
                trans.Commit()

                myResult = True
            Catch ex As Exception
                ' trans is Nothing when BeginTransaction itself failed, and its Connection is
                ' Nothing once the transaction is already finished, for example after a commit or
                ' a rollback done by the server; calling Rollback in either state would raise a
                ' new exception that would hide the original one.
                If trans IsNot Nothing AndAlso trans.Connection IsNot Nothing Then
                    trans.Rollback()
                End If
                ' The exception is published and not rethrown, so the caller only sees myResult as
                ' False.
                DRAVANIX.Common.ExceptionManager.Publish(ex)
            Finally
                If conn IsNot Nothing Then
                    ' Closing only an open connection avoids acting on one that failed partway;
                    ' Dispose below releases it in either state.
                    If conn.State = ConnectionState.Open Then
                        conn.Close()
                    End If
                    conn.Dispose()
                    conn = Nothing
                End If
            End Try
            Return myResult
        End Function

    End Class
End Namespace
