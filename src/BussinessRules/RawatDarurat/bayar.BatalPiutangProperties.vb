' Cancels a payment and its linked receivable inside one SQL Server transaction, in two variants
' that differ only in which stored procedures they call, and it also computes the next receipt
' number for a prefix. Both cancel methods take their inputs from instance fields (_noBayar,
' _noReg, _usrupdate, _app), so those must be set first. They return True only after all eight
' procedure calls succeed and the commit runs. The receipt-number property uses the shared
' _mainConnection rather than ConnectionString, opening and closing it around a single query. The
' remaining members are SqlTypes-typed properties, and most of their setters reject SQL null.
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports System.Text
Imports DRAVANIX.Common
Imports DRAVANIX.SystemFrameWork
Imports DRAVANIX.Common.BusinessRuleLayer
Imports DRAVANIX.Medinfras.Common.BusinessRuleLayer
Namespace BussinessRules.RawatDarurat
    Partial Public Class bayar
        Inherits BRInteractionBase


#Region "PUBLIC MEMBER VARIABLES"

        'Header Table





#End Region

#Region " Add, Edit, Delete Method "

        ''' <summary>
        ''' Cancels the payment in _noBayar for registration _noReg by running eight stored
        ''' procedures in a fixed order on one transaction. The order is the header update, then the
        ''' receivable delete, then three pairs of detail updates (services, drugs, logistics), each
        ''' pairing an sprd_ procedure with its spmd_ counterpart. Either all eight take effect or,
        ''' on any exception, none do, and the method returns False.
        ''' </summary>
        Public Function UpdateBatalPP() As Boolean
            Dim isSuccess As Boolean

            ' Opens a private connection built from ConnectionString, separate from the
            ' _mainConnection that the receipt-number property uses, so this transaction does not
            ' interfere with that connection's state.
            Dim sqlConn As New SqlConnection(ConnectionString)
            Dim sqlAdapterHandler As SqlDataAdapter
            Dim sqlCommand1 As SqlCommand
            Dim sqlCommand2 As SqlCommand
            Dim sqlCommand3 As SqlCommand
            Dim sqlCommand4 As SqlCommand
            Dim sqlCommand5 As SqlCommand
            Dim sqlCommand6 As SqlCommand
            Dim sqlTrans As SqlTransaction

            Dim updateHeader As New System.Text.StringBuilder
            Dim deletePiutangPribadi As New System.Text.StringBuilder
            Dim updateDetailItemPelayanan As New System.Text.StringBuilder

            Dim updateDetailItemObat As New System.Text.StringBuilder
            Dim updateDetailItemLogistik As New System.Text.StringBuilder

            Dim updateDttransaksird_pp As New System.Text.StringBuilder
            Dim updateDtrobatrd_pp As New System.Text.StringBuilder
            Dim updateDtrlogistikrd_pp As New System.Text.StringBuilder

            ' Each builder holds only a stored procedure name, because every command below uses
            ' CommandType.StoredProcedure. The CommandText is therefore the procedure name and not
            ' SQL text.
            updateHeader.Append("sprd_bayar_UpdateBatal")
            deletePiutangPribadi.Append("sprs_PiutangPribadi_DeleteInvoice")
            updateDetailItemPelayanan.Append("sprd_Transaksi_Detil_UpdateBayarBatal_pp")
            updateDetailItemObat.Append("sprd_Transaksi_Obat_UpdateBayarBatal_pp")
            updateDetailItemLogistik.Append("sprd_Transaksi_Logistik_UpdateBayarBatal_pp")

            updateDttransaksird_pp.Append("spmd_dttransaksird_UpdateBayarBatal_pp")
            updateDtrobatrd_pp.Append("spmd_dttrobatrd_UpdateBayarBatal_pp")
            updateDtrlogistikrd_pp.Append("spmd_dttrlogistikrd_UpdateBayarBatal_pp")


            ' The connection is opened before the Try. If Open throws, the exception reaches the
            ' caller instead of turning into a False return, and there is no transaction to roll
            ' back yet.
            sqlConn.Open()
            Try
                ' Every command below gets this transaction in its Transaction property. SqlClient
                ' refuses to run a command on a connection with a pending local transaction unless
                ' the command is enlisted in it.
                sqlTrans = sqlConn.BeginTransaction

                'update header
                sqlCommand1 = New SqlCommand
                With sqlCommand1
                    .CommandText = updateHeader.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = sqlConn
                    .Transaction = sqlTrans

                    ' The ten-argument SqlParameter constructor fixes name, type, size and value.
                    ' The empty source column and DataRowVersion only matter when a data adapter
                    ' maps rows, so here just the value is sent. String values longer than the
                    ' declared Char size (15 here, 10 for @usrupdate) are cut to that size when
                    ' sent.
                    .Parameters.Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._noBayar))
                    .Parameters.Add(New SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._usrupdate))
                    ' Execute query.
                    sqlCommand1.ExecuteNonQuery()
                End With

                'DELETE PIUTANG PRIBADI
                sqlCommand2 = New SqlCommand
                With sqlCommand2
                    .CommandText = deletePiutangPribadi.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = sqlConn
                    .Transaction = sqlTrans

                    ' The receivable is located by the payment number itself: @noPiutang receives
                    ' _noBayar, not a separate receivable field. The @app value comes from _app,
                    ' which must therefore be set along with the payment fields.
                    .Parameters.Add(New SqlParameter("@noPiutang", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._noBayar))
                    .Parameters.Add(New SqlParameter("@app", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._app))
                    ' Execute query.
                    sqlCommand2.ExecuteNonQuery()
                End With

                ' All six detail procedures receive the same three values (@noreg from _noReg,
                ' @nobayar from _noBayar, @usrupdate from _usrupdate). Changing a parameter means
                ' changing it in each block.
                sqlCommand3 = New SqlCommand
                With sqlCommand3
                    .CommandText = updateDetailItemPelayanan.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = sqlConn
                    .Transaction = sqlTrans

                    .Parameters.Add(New SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._noReg))
                    .Parameters.Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._noBayar))
                    .Parameters.Add(New SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._usrupdate))
                    ' Execute query.
                    sqlCommand3.ExecuteNonQuery()
                End With

                'UPDATE DETAIL ITEM PERLENGKAPAN RAWAT DARURAT TRANSAKSI
                sqlCommand4 = New SqlCommand
                ' Runs right after the service-detail procedure, so the sprd_ and spmd_ updates
                ' for the same item group stay adjacent inside the transaction.
                With sqlCommand4
                    .CommandText = updateDttransaksird_pp.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = sqlConn
                    .Transaction = sqlTrans

                    .Parameters.Add(New SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._noReg))
                    .Parameters.Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._noBayar))
                    .Parameters.Add(New SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._usrupdate))
                    ' Execute query.
                    sqlCommand4.ExecuteNonQuery()
                End With

                'UPDATE DETAIL ITEM OBAT RAWAT DARURAT TRANSAKSI
                sqlCommand5 = New SqlCommand
                With sqlCommand5
                    .CommandText = updateDetailItemObat.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = sqlConn
                    .Transaction = sqlTrans

                    .Parameters.Add(New SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._noReg))
                    .Parameters.Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._noBayar))
                    .Parameters.Add(New SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._usrupdate))
                    ' Execute query.
                    sqlCommand5.ExecuteNonQuery()
                End With
                ' The sqlCommand4 variable is reused for each spmd_ procedure. Every reuse starts
                ' with a new SqlCommand, so the three parameters of the earlier call are not
                ' carried over and added twice.
                sqlCommand4 = New SqlCommand
                With sqlCommand4
                    .CommandText = updateDtrobatrd_pp.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = sqlConn
                    .Transaction = sqlTrans

                    .Parameters.Add(New SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._noReg))
                    .Parameters.Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._noBayar))
                    .Parameters.Add(New SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._usrupdate))
                    ' Execute query.
                    sqlCommand4.ExecuteNonQuery()
                End With

                ' Logistics pair: the sprd_ logistics procedure first, then the spmd_ one below,
                ' with the same three inputs.
                sqlCommand6 = New SqlCommand
                With sqlCommand6
                    .CommandText = updateDetailItemLogistik.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = sqlConn
                    .Transaction = sqlTrans

                    .Parameters.Add(New SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._noReg))
                    .Parameters.Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._noBayar))
                    .Parameters.Add(New SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._usrupdate))
                    ' Execute query.
                    sqlCommand6.ExecuteNonQuery()
                End With
                sqlCommand4 = New SqlCommand
                With sqlCommand4
                    .CommandText = updateDtrlogistikrd_pp.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = sqlConn
                    .Transaction = sqlTrans

                    .Parameters.Add(New SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._noReg))
                    .Parameters.Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._noBayar))
                    .Parameters.Add(New SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._usrupdate))
                    ' Execute query.
                    sqlCommand4.ExecuteNonQuery()
                End With

                ' The commit is reached only when none of the eight calls threw. The row counts
                ' from ExecuteNonQuery are ignored, so a procedure that matches no rows still lets
                ' the cancellation commit.
                sqlTrans.Commit()
                isSuccess = True

            Catch ex As Exception
                ' sqlTrans is Nothing if BeginTransaction itself failed. Its Connection becomes
                ' Nothing once the transaction has completed, so this check stops Rollback from
                ' being called on a transaction that is not pending.
                If Not sqlTrans Is Nothing AndAlso Not sqlTrans.Connection Is Nothing Then
                    sqlTrans.Rollback()
                End If
                ' The exception is published and not rethrown. The caller only sees isSuccess left
                ' at its default False.
                ExceptionManager.Publish(ex)
            Finally
                ' Close runs only on an open connection, and Dispose follows either way, so each
                ' call releases its own connection whether it committed or rolled back.
                If Not sqlConn Is Nothing Then
                    If sqlConn.State = ConnectionState.Open Then
                        sqlConn.Close()
                    End If
                End If
                sqlConn.Dispose()
                sqlConn = Nothing
            End Try

            ' True only when the commit line was reached; every caught failure leaves False.
            Return isSuccess

        End Function


        ''' <summary>
        ''' Same eight-step cancellation as UpdateBatalPP, with the same inputs and transaction
        ''' handling. It deletes through the PiutangInstansi procedure and uses the _pi detail
        ''' procedures instead of the _pp ones. The header procedure sprd_bayar_UpdateBatal is
        ''' shared by both methods.
        ''' </summary>
        Public Function UpdateBatalPI() As Boolean
            Dim isSuccess As Boolean

            ' A fresh connection from ConnectionString, owned by this call alone and disposed in
            ' the Finally block.
            Dim sqlConn As New SqlConnection(ConnectionString)
            Dim sqlAdapterHandler As SqlDataAdapter
            Dim sqlCommand1 As SqlCommand
            Dim sqlCommand2 As SqlCommand
            Dim sqlCommand3 As SqlCommand
            Dim sqlCommand4 As SqlCommand
            Dim sqlCommand5 As SqlCommand
            Dim sqlCommand6 As SqlCommand
            Dim sqlTrans As SqlTransaction

            Dim updateHeader As New System.Text.StringBuilder
            Dim deletePiutangPribadi As New System.Text.StringBuilder
            Dim updateDetailItemPelayanan As New System.Text.StringBuilder

            Dim updateDetailItemObat As New System.Text.StringBuilder
            Dim updateDetailItemLogistik As New System.Text.StringBuilder

            Dim updateDttransaksird_pp As New System.Text.StringBuilder
            Dim updateDtrobatrd_pp As New System.Text.StringBuilder
            Dim updateDtrlogistikrd_pp As New System.Text.StringBuilder

            updateHeader.Append("sprd_bayar_UpdateBatal")
            ' The variable names are kept from UpdateBatalPP, but in this method
            ' deletePiutangPribadi holds the PiutangInstansi procedure and the *_pp builders below
            ' hold _pi procedure names.
            deletePiutangPribadi.Append("sprs_PiutangInstansi_DeleteInvoice")
            updateDetailItemPelayanan.Append("sprd_Transaksi_Detil_UpdateBayarBatal_pi")
            updateDetailItemObat.Append("sprd_Transaksi_Obat_UpdateBayarBatal_pi")
            updateDetailItemLogistik.Append("sprd_Transaksi_Logistik_updatebayarbatal_pi")

            ' SQL Server resolves procedure names by the database collation, so the lower-case
            ' spelling here still refers to whatever procedure that collation matches.
            updateDttransaksird_pp.Append("spmd_dttransaksird_updatebayarbatal_pi")
            updateDtrobatrd_pp.Append("spmd_dttrobatrd_UpdateBayarBatal_pi")
            updateDtrlogistikrd_pp.Append("spmd_dttrlogistikrd_UpdateBayarBatal_pi")


            ' As in UpdateBatalPP, a failed Open throws to the caller before any transaction
            ' exists.
            sqlConn.Open()
            Try
                ' One transaction covers all eight calls, so a failure in a late detail procedure
                ' also undoes the header update and the receivable delete.
                sqlTrans = sqlConn.BeginTransaction

                'update header
                sqlCommand1 = New SqlCommand
                With sqlCommand1
                    .CommandText = updateHeader.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = sqlConn
                    .Transaction = sqlTrans

                    ' The header procedure gets the same @nobayar and @usrupdate inputs as in
                    ' UpdateBatalPP, so both variants mark the payment header the same way.
                    .Parameters.Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._noBayar))
                    .Parameters.Add(New SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._usrupdate))
                    ' Execute query.
                    sqlCommand1.ExecuteNonQuery()
                End With

                'DELETE PIUTANG INSTANSI
                sqlCommand2 = New SqlCommand
                With sqlCommand2
                    .CommandText = deletePiutangPribadi.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = sqlConn
                    .Transaction = sqlTrans

                    ' As in UpdateBatalPP, the receivable number passed is the payment number
                    ' _noBayar, paired with _app.
                    .Parameters.Add(New SqlParameter("@noPiutang", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._noBayar))
                    .Parameters.Add(New SqlParameter("@app", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._app))
                    ' Execute query.
                    sqlCommand2.ExecuteNonQuery()
                End With

                ' Service-detail update for the _pi variant, with the same three inputs as every
                ' other detail call.
                sqlCommand3 = New SqlCommand
                With sqlCommand3
                    .CommandText = updateDetailItemPelayanan.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = sqlConn
                    .Transaction = sqlTrans

                    .Parameters.Add(New SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._noReg))
                    .Parameters.Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._noBayar))
                    .Parameters.Add(New SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._usrupdate))
                    ' Execute query.
                    sqlCommand3.ExecuteNonQuery()
                End With

                'UPDATE DETAIL ITEM PERLENGKAPAN RAWAT DARURAT TRANSAKSI
                sqlCommand4 = New SqlCommand
                ' Runs right after the service-detail call, keeping the sprd_/spmd_ pair for
                ' services together.
                With sqlCommand4
                    .CommandText = updateDttransaksird_pp.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = sqlConn
                    .Transaction = sqlTrans

                    .Parameters.Add(New SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._noReg))
                    .Parameters.Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._noBayar))
                    .Parameters.Add(New SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._usrupdate))
                    ' Execute query.
                    sqlCommand4.ExecuteNonQuery()
                End With

                'UPDATE DETAIL ITEM OBAT RAWAT DARURAT TRANSAKSI
                sqlCommand5 = New SqlCommand
                ' Drug-detail pair: this sprd_ call, then the spmd_ call in the reused sqlCommand4
                ' below.
                With sqlCommand5
                    .CommandText = updateDetailItemObat.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = sqlConn
                    .Transaction = sqlTrans

                    .Parameters.Add(New SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._noReg))
                    .Parameters.Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._noBayar))
                    .Parameters.Add(New SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._usrupdate))
                    ' Execute query.
                    sqlCommand5.ExecuteNonQuery()
                End With
                ' Re-creating the command keeps its parameter collection empty before the three
                ' Adds. Reusing the previous object would raise a duplicate-parameter error.
                sqlCommand4 = New SqlCommand
                With sqlCommand4
                    .CommandText = updateDtrobatrd_pp.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = sqlConn
                    .Transaction = sqlTrans

                    .Parameters.Add(New SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._noReg))
                    .Parameters.Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._noBayar))
                    .Parameters.Add(New SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._usrupdate))
                    ' Execute query.
                    sqlCommand4.ExecuteNonQuery()
                End With

                ' Logistics pair for the _pi variant, the last group before commit.
                sqlCommand6 = New SqlCommand
                With sqlCommand6
                    .CommandText = updateDetailItemLogistik.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = sqlConn
                    .Transaction = sqlTrans

                    .Parameters.Add(New SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._noReg))
                    .Parameters.Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._noBayar))
                    .Parameters.Add(New SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._usrupdate))
                    ' Execute query.
                    sqlCommand6.ExecuteNonQuery()
                End With
                ' The final procedure call. Any exception here still rolls back everything done
                ' above.
                sqlCommand4 = New SqlCommand
                With sqlCommand4
                    .CommandText = updateDtrlogistikrd_pp.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = sqlConn
                    .Transaction = sqlTrans

                    .Parameters.Add(New SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._noReg))
                    .Parameters.Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._noBayar))
                    .Parameters.Add(New SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._usrupdate))
                    ' Execute query.
                    sqlCommand4.ExecuteNonQuery()
                End With

                ' Commit follows the eighth call; row counts are not checked, as in UpdateBatalPP.
                sqlTrans.Commit()
                isSuccess = True

            Catch ex As Exception
                ' Same guard as UpdateBatalPP: no rollback when the transaction never started or
                ' has already completed.
                If Not sqlTrans Is Nothing AndAlso Not sqlTrans.Connection Is Nothing Then
                    sqlTrans.Rollback()
                End If
                ' Failure is reported through ExceptionManager and surfaces to the caller only as
                ' False.
                ExceptionManager.Publish(ex)
            Finally
                ' The connection is closed and disposed on every path, including after a rollback.
                If Not sqlConn Is Nothing Then
                    If sqlConn.State = ConnectionState.Open Then
                        sqlConn.Close()
                    End If
                End If
                sqlConn.Dispose()
                sqlConn = Nothing
            End Try

            Return isSuccess

        End Function

        ''' <summary>
        ''' Computes the next receipt number for a prefix. The result is two-digit current year plus
        ''' a six-digit counter, eight characters, without the prefix itself. Every read runs a
        ''' database query. Returns Nothing when the query gives no row or when any exception is
        ''' caught. It is the default member, so the payment routines read it as Me(prefix).
        ''' </summary>
        Default Public ReadOnly Property GetNewKwitansi(ByVal prefix As String) As String
            Get

                Dim cmdToExecute As SqlCommand
                cmdToExecute = New SqlCommand
                ' Asks the database for the highest existing number for the prefix. The result
                ' column read below is noMax.
                cmdToExecute.CommandText = "sprd_bayar_maxnobayar"
                cmdToExecute.CommandType = CommandType.StoredProcedure

                Dim adapter As SqlDataAdapter
                Dim dtToBound As New DataTable("rd_bayar")

                adapter = New SqlDataAdapter(cmdToExecute)

                ' Uses the shared _mainConnection, which is opened here and closed in the Finally
                ' block. The property must not be read while that connection is already open
                ' elsewhere, or Open throws and the result is Nothing.
                cmdToExecute.Connection = _mainConnection

                Dim nomaks As String

                Try

                    ' The prefix is sent as Char 3, so a longer prefix is cut to three characters.
                    ' The Substring(3, 2) below also assumes the stored number starts with three
                    ' prefix characters.
                    cmdToExecute.Parameters.Add(New SqlParameter("@prefix", SqlDbType.Char, 3, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, prefix))

                    _mainConnection.Open()
                    ' Fill reads the rows while the connection stays open. Closing it is left to
                    ' the Finally block.
                    adapter.Fill(dtToBound)

                    ' With no row the block is skipped and the Get ends without a Return, so the
                    ' property yields Nothing.
                    If dtToBound.Rows.Count > 0 Then
                        Dim strResult As String
                        ' ProcessNull.GetString turns a database null into a string that is then
                        ' trimmed. A null noMax follows the same path as an empty one.
                        strResult = ProcessNull.GetString(dtToBound.Rows(0).Item("noMax")).Trim
                        ' No earlier number for the prefix starts the counter at 1. The format
                        ' "0#####" pads to six digits, so the result is the two-digit year
                        ' followed by 000001.
                        If Len(Trim(strResult)) = 0 Then
                            nomaks = Format(Date.Now, "yy") & Format(1, "0#####")
                        Else
                            ' Characters 4 and 5 of the stored number hold its two-digit year. A
                            ' stored value shorter than five characters makes Substring throw,
                            ' which is caught below, and the property returns Nothing.
                            If Format(Date.Now, "yy") = strResult.Substring(3, 2) Then
                                ' Same year: the last six characters are the counter, incremented
                                ' by one. For example, a stored "ABC" + yy + "000041" gives yy +
                                ' "000042". A counter of 999999 becomes 1000000, which the format
                                ' prints as seven digits, giving a nine-character result. A
                                ' non-numeric tail makes CInt throw and the property return
                                ' Nothing.
                                nomaks = Format(Date.Now, "yy") & Format(CInt(Right(strResult, 6)) + 1, "0#####")
                            Else
                                ' The stored number belongs to a different year, so the counter
                                ' restarts at 000001 under the current year.
                                nomaks = Format(Date.Now, "yy") & Format(1, "0#####")
                            End If
                        End If
                        ' Nothing is reserved in the database here: two reads before a payment
                        ' with the first number is saved return the same value.
                        Return nomaks
                    End If


                Catch ex As Exception
                    ' Errors from Open, Fill, Substring or CInt are published and swallowed,
                    ' leaving the property to return Nothing.
                    ExceptionManager.Publish(ex)
                Finally

                    ' Runs on every path, so _mainConnection is closed again even when Open or
                    ' Fill failed, and the command and adapter are released.
                    _mainConnection.Close()
                    cmdToExecute.Dispose()
                    adapter.Dispose()

                End Try


            End Get

        End Property

        ''' <summary>
        ''' The next receipt number for a prefix, the same as Me(prefix).
        ''' </summary>
        Public Function GetNomor(ByVal prefix As String) As String
            Return Me(prefix)
        End Function

#End Region

#Region " Public Property "

        ''' <summary>
        ''' Backs _prefix. Like most setters below, it rejects SqlString.Null with
        ''' ArgumentOutOfRangeException, so once assigned the field never holds SQL null.
        ''' </summary>
        Public Property Prefix() As System.Data.SqlTypes.SqlString
            Get
                Return _prefix
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                Dim tempStr As System.Data.SqlTypes.SqlString
                tempStr = Value
                If tempStr.IsNull Then
                    Throw New ArgumentOutOfRangeException("prefix", "prefix can't be NULL")
                Else
                    _prefix = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Backs _prefixPP with the same null check as Prefix.
        ''' </summary>
        Public Property PrefixPP() As System.Data.SqlTypes.SqlString
            Get
                Return _prefixPP
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                Dim tempStr As System.Data.SqlTypes.SqlString
                tempStr = Value
                If tempStr.IsNull Then
                    Throw New ArgumentOutOfRangeException("prefixPP", "prefixPP can't be NULL")
                Else
                    _prefixPP = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Backs _prefixPI with the same null check as Prefix.
        ''' </summary>
        Public Property PrefixPI() As System.Data.SqlTypes.SqlString
            Get
                Return _prefixPI
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                Dim tempStr As System.Data.SqlTypes.SqlString
                tempStr = Value
                If tempStr.IsNull Then
                    Throw New ArgumentOutOfRangeException("prefixPI", "prefixPI can't be NULL")
                Else
                    _prefixPI = Value
                End If
            End Set
        End Property

        Public Property NoBayar() As System.Data.SqlTypes.SqlString
            Get
                Return _noBayar
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                Dim tempStr As System.Data.SqlTypes.SqlString
                tempStr = Value
                If tempStr.IsNull Then
                    Throw New ArgumentOutOfRangeException("NoBayar", "NoBayar can't be NULL")
                Else
                    _noBayar = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Backs _nobayar1, which is separate from _noBayar; the cancel methods read only _noBayar.
        ''' </summary>
        Public Property NoBayar1() As System.Data.SqlTypes.SqlString
            Get
                Return _nobayar1
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                Dim tempStr As System.Data.SqlTypes.SqlString
                tempStr = Value
                If tempStr.IsNull Then
                    Throw New ArgumentOutOfRangeException("NoBayar1", "NoBayar1 can't be NULL")
                Else
                    _nobayar1 = Value
                End If
            End Set
        End Property

        Public Property NoReg() As System.Data.SqlTypes.SqlString
            Get
                Return _noReg
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                Dim tempStr As System.Data.SqlTypes.SqlString
                tempStr = Value
                If tempStr.IsNull Then
                    Throw New ArgumentOutOfRangeException("NoReg", "NoReg can't be NULL")
                Else
                    _noReg = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Read-only from outside: there is no setter, so _tglBayar can only be assigned within the
        ''' class.
        ''' </summary>
        Public ReadOnly Property TglBayar() As System.Data.SqlTypes.SqlDateTime
            Get
                Return _tglBayar
            End Get
        End Property
        ''' <summary>
        ''' Backs _jamBayar. The property name starts lower case, but the exception message uses
        ''' "JamBayar".
        ''' </summary>
        Public Property jamBayar() As System.Data.SqlTypes.SqlString
            Get
                Return _jamBayar
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                Dim tempStr As System.Data.SqlTypes.SqlString
                tempStr = Value
                If tempStr.IsNull Then
                    Throw New ArgumentOutOfRangeException("JamBayar", "JamBayar can't be NULL")
                Else
                    _jamBayar = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Backs _kdStatusBayar with the usual null rejection.
        ''' </summary>
        Public Property KdStatusBayar() As System.Data.SqlTypes.SqlString
            Get
                Return _kdStatusBayar
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                Dim tempStr As System.Data.SqlTypes.SqlString
                tempStr = Value
                If tempStr.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdStatusBayar", "KdStatusBayar can't be NULL")
                Else
                    _kdStatusBayar = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' A SqlMoney property. The local is named tempStr but holds a SqlMoney, and its IsNull
        ''' check rejects SQL null the same way the string properties do.
        ''' </summary>
        Public Property TotalTagihan() As System.Data.SqlTypes.SqlMoney
            Get
                Return _totalTagihan
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlMoney)
                Dim tempStr As System.Data.SqlTypes.SqlMoney
                tempStr = Value
                If tempStr.IsNull Then
                    Throw New ArgumentOutOfRangeException("TotalTagihan", "TotalTagihan can't be NULL")
                Else
                    _totalTagihan = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Second total, with the same SqlMoney null check as TotalTagihan.
        ''' </summary>
        Public Property TotalTagihan2() As System.Data.SqlTypes.SqlMoney
            Get
                Return _totalTagihan2
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlMoney)
                Dim tempStr As System.Data.SqlTypes.SqlMoney
                tempStr = Value
                If tempStr.IsNull Then
                    Throw New ArgumentOutOfRangeException("TotalTagihan2", "TotalTagihan2 can't be NULL")
                Else
                    _totalTagihan2 = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Unlike most setters here, this one stores SqlMoney.Null without complaint, so readers of
        ''' Bayar1 must check IsNull.
        ''' </summary>
        Public Property Bayar1() As System.Data.SqlTypes.SqlMoney
            Get
                Return _bayar1
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlMoney)
                _bayar1 = Value
            End Set
        End Property
        ''' <summary>
        ''' Backs _kartu1 and rejects SQL null.
        ''' </summary>
        Public Property Kartu1() As System.Data.SqlTypes.SqlString
            Get
                Return _kartu1
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                Dim tempStr As System.Data.SqlTypes.SqlString
                tempStr = Value
                If tempStr.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kartu1", "Kartu1 can't be NULL")
                Else
                    _kartu1 = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Backs _bank1 and rejects SQL null.
        ''' </summary>
        Public Property Bank1() As System.Data.SqlTypes.SqlString
            Get
                Return _bank1
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                Dim tempStr As System.Data.SqlTypes.SqlString
                tempStr = Value
                If tempStr.IsNull Then
                    Throw New ArgumentOutOfRangeException("Bank1", "Bank1 can't be NULL")
                Else
                    _bank1 = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Backs _noKartu1 and rejects SQL null.
        ''' </summary>
        Public Property NoKartu1() As System.Data.SqlTypes.SqlString
            Get
                Return _noKartu1
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                Dim tempStr As System.Data.SqlTypes.SqlString
                tempStr = Value
                If tempStr.IsNull Then
                    Throw New ArgumentOutOfRangeException("NoKartu1", "NoKartu1 can't be NULL")
                Else
                    _noKartu1 = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Backs _pemegangkartu and rejects SQL null.
        ''' </summary>
        Public Property PemegangKartu() As System.Data.SqlTypes.SqlString
            Get
                Return _pemegangkartu
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                Dim tempStr As System.Data.SqlTypes.SqlString
                tempStr = Value
                If tempStr.IsNull Then
                    Throw New ArgumentOutOfRangeException("PemegangKartu", "PemegangKartu can't be NULL")
                Else
                    _pemegangkartu = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Read-only from outside, like TglBayar, so _tglKartu1 is set only inside the class.
        ''' </summary>
        Public ReadOnly Property TglKartu1() As System.Data.SqlTypes.SqlDateTime
            Get
                Return _tglKartu1
            End Get
        End Property
        ''' <summary>
        ''' Like Bayar1, it accepts SqlMoney.Null with no check.
        ''' </summary>
        Public Property Bayar2() As System.Data.SqlTypes.SqlMoney
            Get
                Return _bayar2
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlMoney)
                _bayar2 = Value
            End Set
        End Property
        ''' <summary>
        ''' Backs _kartu2 with the usual SQL null rejection.
        ''' </summary>
        Public Property Kartu2() As System.Data.SqlTypes.SqlString
            Get
                Return _kartu2
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                Dim tempStr As System.Data.SqlTypes.SqlString
                tempStr = Value
                If tempStr.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kartu2", "Kartu2 can't be NULL")
                Else
                    _kartu2 = Value
                End If
            End Set
        End Property

#End Region

    End Class
End Namespace
