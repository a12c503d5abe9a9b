' Runs, for one registration and payment, a set of stored procedures whose names end in Batal, and
' reads two result sets for a registration number. All four methods take their inputs from the
' partial class fields _noReg, _noBayar, _nobayar1 and _usrupdate, so a caller must set those
' fields before calling. DeletePembayaranTunaiPP works on the shared _mainConnection with the
' base-class helpers Begintrans, CommitTrans and RollBackTrans. UpdateBatalKW builds its own
' connection from ConnectionString and its own SqlTransaction. Both write methods return True
' after a commit and False after a rollback, and the two read methods return Nothing when the
' query fails.
#Region "Imports"

Imports DRAVANIX.Common
Imports DRAVANIX.SystemFrameWork
Imports System
Imports System.Collections.specialized
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports System.Text

#End Region

Namespace BussinessRules.RawatDarurat
    Partial Public Class bayar
        Inherits BRInteractionBase


        ''' <summary>
        ''' Runs nine stored procedures in a fixed order inside one transaction. It first deletes
        ''' the receivable keyed by _nobayar1, then calls sprd_bayar_UpdateBatal for _nobayar1 and
        ''' again for _noBayar, then three Transaksi procedures and three dttr procedures, each
        ''' given both numbers. Open and Begintrans sit outside the Try, so an exception from them
        ''' reaches the caller instead of producing False.
        ''' </summary>
        Public Function DeletePembayaranTunaiPP() As Boolean
            ' _mainConnection must be closed on entry, because SqlConnection.Open throws
            ' InvalidOperationException on a connection that is already open.
            _mainConnection.Open()
            ' Every command below sets Transaction to _transaction. SqlClient refuses to run a
            ' command whose Transaction does not match the pending local transaction on its
            ' connection, so this call must come before any command executes.
            Begintrans()
            Try
                'ke tabel pembayaran piutang Pasien Baru pbd
                Dim objCmdDelDetil32 As SqlCommand = New SqlCommand
                ' @noPiutang is filled from _nobayar1, so the receivable number and the second
                ' payment number are the same value here.
                objCmdDelDetil32.CommandText = "sprd_piutangpbd_delete"
                objCmdDelDetil32.CommandType = CommandType.StoredProcedure
                objCmdDelDetil32.Connection = _mainConnection
                objCmdDelDetil32.Transaction = _transaction

                ' The long SqlParameter constructor is used only to pass a value; the empty source
                ' column and DataRowVersion.Proposed matter only to a DataAdapter update, which
                ' none of these commands take part in. With Size 15, a longer string is sent as
                ' its first 15 characters. For example, a 16-character number would lose its last
                ' character.
                objCmdDelDetil32.Parameters.Add(New SqlParameter("@noPiutang", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobayar1))

                objCmdDelDetil32.ExecuteNonQuery()
                objCmdDelDetil32 = Nothing


                'UPDATE TABEL BAYAR
                Dim objCmd2 As SqlCommand = New SqlCommand
                ' The same procedure runs twice, once for each payment number. If _noBayar equals
                ' _nobayar1, it runs twice on the same number.
                objCmd2.CommandText = "sprd_bayar_UpdateBatal"
                objCmd2.CommandType = CommandType.StoredProcedure
                objCmd2.Connection = _mainConnection
                objCmd2.Transaction = _transaction

                ' @usrupdate is Char(10), so the user field is limited to ten characters in every
                ' call in this file.
                objCmd2.Parameters.Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobayar1))
                objCmd2.Parameters.Add(New SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _usrupdate))

                objCmd2.ExecuteNonQuery()
                objCmd2 = Nothing

                Dim objCmd3 As SqlCommand = New SqlCommand
                objCmd3.CommandText = "sprd_bayar_UpdateBatal"
                objCmd3.CommandType = CommandType.StoredProcedure
                objCmd3.Connection = _mainConnection
                objCmd3.Transaction = _transaction

                objCmd3.Parameters.Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noBayar))
                objCmd3.Parameters.Add(New SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _usrupdate))

                objCmd3.ExecuteNonQuery()
                objCmd3 = Nothing

                'UPDATE TABEL TRANSAKSI
                Dim objCmd8 As SqlCommand = New SqlCommand
                ' The three Transaksi procedures take the same four values. Only the procedure
                ' name changes among the detil, obat and logistik calls.
                objCmd8.CommandText = "sprd_Transaksi_Detil_UpdateNobayarNobayar1Batal"
                objCmd8.CommandType = CommandType.StoredProcedure
                objCmd8.Connection = _mainConnection
                objCmd8.Transaction = _transaction

                objCmd8.Parameters.Add(New SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noReg))
                objCmd8.Parameters.Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noBayar))
                objCmd8.Parameters.Add(New SqlParameter("@nobayar1", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobayar1))
                objCmd8.Parameters.Add(New SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _usrupdate))

                objCmd8.ExecuteNonQuery()
                objCmd8 = Nothing

                Dim objCmd9 As SqlCommand = New SqlCommand
                objCmd9.CommandText = "sprd_Transaksi_Obat_UpdateNobayarNobayar1Batal"
                objCmd9.CommandType = CommandType.StoredProcedure
                objCmd9.Connection = _mainConnection
                objCmd9.Transaction = _transaction

                objCmd9.Parameters.Add(New SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noReg))
                objCmd9.Parameters.Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noBayar))
                objCmd9.Parameters.Add(New SqlParameter("@nobayar1", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobayar1))
                objCmd9.Parameters.Add(New SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _usrupdate))

                objCmd9.ExecuteNonQuery()
                objCmd9 = Nothing

                Dim objCmd10 As SqlCommand = New SqlCommand
                objCmd10.CommandText = "sprd_Transaksi_Logistik_UpdateNobayarNobayar1Batal"
                objCmd10.CommandType = CommandType.StoredProcedure
                objCmd10.Connection = _mainConnection
                objCmd10.Transaction = _transaction

                objCmd10.Parameters.Add(New SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noReg))
                objCmd10.Parameters.Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noBayar))
                objCmd10.Parameters.Add(New SqlParameter("@nobayar1", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobayar1))
                objCmd10.Parameters.Add(New SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _usrupdate))

                objCmd10.ExecuteNonQuery()
                objCmd10 = Nothing

                'UPDATE TABEL DTTRANSAKSIRD
                Dim objCmd11 As SqlCommand = New SqlCommand
                ' The three spmd_ dttr procedures repeat the same four-value pattern as the
                ' Transaksi calls above, for the matching dttr tables.
                objCmd11.CommandText = "spmd_dttransaksiRD_UpdateNoBayarNoBayar1Batal"
                objCmd11.CommandType = CommandType.StoredProcedure
                objCmd11.Connection = _mainConnection
                objCmd11.Transaction = _transaction

                objCmd11.Parameters.Add(New SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noReg))
                objCmd11.Parameters.Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noBayar))
                objCmd11.Parameters.Add(New SqlParameter("@nobayar1", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobayar1))
                objCmd11.Parameters.Add(New SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _usrupdate))

                objCmd11.ExecuteNonQuery()
                objCmd11 = Nothing

                Dim objCmd12 As SqlCommand = New SqlCommand
                objCmd12.CommandText = "spmd_dttrobatRD_UpdateNoBayarNoBayar1Batal"
                objCmd12.CommandType = CommandType.StoredProcedure
                objCmd12.Connection = _mainConnection
                objCmd12.Transaction = _transaction

                objCmd12.Parameters.Add(New SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noReg))
                objCmd12.Parameters.Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noBayar))
                objCmd12.Parameters.Add(New SqlParameter("@nobayar1", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobayar1))
                objCmd12.Parameters.Add(New SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _usrupdate))

                objCmd12.ExecuteNonQuery()
                objCmd12 = Nothing

                Dim objCmd13 As SqlCommand = New SqlCommand
                objCmd13.CommandText = "spmd_dttrlogistikRD_UpdateNoBayarNoBayar1Batal"
                objCmd13.CommandType = CommandType.StoredProcedure
                objCmd13.Connection = _mainConnection
                objCmd13.Transaction = _transaction

                objCmd13.Parameters.Add(New SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noReg))
                objCmd13.Parameters.Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noBayar))
                objCmd13.Parameters.Add(New SqlParameter("@nobayar1", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobayar1))
                objCmd13.Parameters.Add(New SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _usrupdate))

                objCmd13.ExecuteNonQuery()
                objCmd13 = Nothing

                ' Execution reaches this point only if all nine procedures succeed. If, say, the
                ' fifth one throws, the first four changes are rolled back along with it and
                ' nothing is kept.
                CommitTrans()
                Return True

            Catch ex As Exception
                ' The error is published before the rollback. The function then ends without a
                ' Return, so Visual Basic returns the Boolean default, False.
                ExceptionManager.Publish(ex)
                RollBackTrans()

            Finally
                ' Finally also runs after Return True, so the connection is closed on both the
                ' success path and the failure path.
                _mainConnection.Close()
                ' _transaction is disposed only after it has been committed or rolled back.
                _transaction.Dispose()

            End Try
        End Function

        ''' <summary>
        ''' Fills a DataTable named rd_bayar from sprd_Bayar_SisaTagihan_Plafon, with _noReg as its
        ''' only parameter. The columns come entirely from the procedure. If anything throws, the
        ''' error is published and the function returns Nothing, so callers must check for Nothing.
        ''' </summary>
        Public Function GetSisaTagihanPlafon() As DataTable
            Dim cmd As SqlCommand = New SqlCommand
            cmd.CommandText = "dbo.[sprd_Bayar_SisaTagihan_Plafon]"
            cmd.CommandType = CommandType.StoredProcedure
            Dim objTable As DataTable = New DataTable("rd_bayar")
            Dim sqlDa As SqlDataAdapter = New SqlDataAdapter(cmd)
            cmd.Connection = _mainConnection
            Try
                ' The Add(String, Object) overload infers the SQL type from the .NET type of
                ' _noReg, unlike the explicit Char parameters in the write methods.
                cmd.Parameters.Add("@noreg", _noReg)
                _mainConnection.Open()
                ' Fill leaves the connection open because it was already open when Fill was
                ' called, so the Close in Finally is what releases it.
                sqlDa.Fill(objTable)
                Return objTable
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
                sqlDa.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Works exactly like GetSisaTagihanPlafon but calls the NonPlafon procedure. Both tables
        ''' are named rd_bayar, so adding both to one DataSet would raise a duplicate-name error
        ''' unless one is renamed first.
        ''' </summary>
        Public Function GetSisaTagihanNonPlafon() As DataTable
            Dim cmd As SqlCommand = New SqlCommand
            cmd.CommandText = "dbo.[sprd_Bayar_SisaTagihan_NonPlafon]"
            cmd.CommandType = CommandType.StoredProcedure
            Dim objTable As DataTable = New DataTable("rd_bayar")
            Dim sqlDa As SqlDataAdapter = New SqlDataAdapter(cmd)
            cmd.Connection = _mainConnection
            Try
                cmd.Parameters.Add("@noreg", _noReg)
                _mainConnection.Open()
                sqlDa.Fill(objTable)
                Return objTable
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
                sqlDa.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Runs eight stored procedures on a connection of its own, using only _noBayar as the
        ''' payment number, so it never touches _mainConnection or _transaction. It returns True
        ''' after the commit. On failure it rolls back, publishes the error and falls through to the
        ''' Boolean default, False.
        ''' </summary>
        Public Function UpdateBatalKW() As Boolean
            Dim conn As SqlClient.SqlConnection = New SqlClient.SqlConnection(MyBase.ConnectionString)
            Dim objSqlDataAdapter As SqlDataAdapter

            Dim sqlTrans As SqlClient.SqlTransaction

            ' Each StringBuilder holds a single procedure name. The numbers in sb1 to sb8 and
            ' objCmd1 to objCmd8 do not follow the run order, which is set only by the order of
            ' the With blocks further down.
            Dim sb1 As StringBuilder = New StringBuilder
            With sb1
                .Append("sprd_bayar_UpdateBatal")
            End With

            Dim sb4 As StringBuilder = New StringBuilder
            With sb4
                .Append("sprd_Transaksi_Detil_UpdateBayarBatal")
            End With

            Dim sb2 As StringBuilder = New StringBuilder
            With sb2
                .Append("sprd_Deposit_Insert_Batal")
            End With

            Dim sb7 As StringBuilder = New StringBuilder
            With sb7
                .Append("sprd_Transaksi_Obat_UpdateBayarBatal")
            End With

            Dim sb5 As StringBuilder = New StringBuilder
            With sb5
                .Append("sprd_Transaksi_Logistik_UpdateBayarBatal")
            End With

            Dim sb3 As StringBuilder = New StringBuilder
            With sb3
                .Append("spmd_dttransaksird_UpdateBayarBatal")
            End With

            Dim sb6 As StringBuilder = New StringBuilder
            With sb6
                .Append("spmd_dttrobatrd_UpdateBayarBatal")
            End With

            Dim sb8 As StringBuilder = New StringBuilder
            With sb8
                .Append("spmd_dttrlogistikrd_UpdateBayarBatal")
            End With

            ' The connection is opened before the Try, so a failure to connect reaches the caller
            ' as an exception rather than as False.
            conn.Open()
            Dim objCmd1 As SqlCommand
            Dim objCmd2 As SqlCommand
            Dim objCmd3 As SqlCommand
            Dim objCmd4 As SqlCommand
            Dim objCmd5 As SqlCommand
            Dim objCmd6 As SqlCommand
            Dim objCmd7 As SqlCommand
            Dim objCmd8 As SqlCommand
            Try
                sqlTrans = conn.BeginTransaction

                ' First step: sprd_bayar_UpdateBatal for _noBayar alone, the same procedure that
                ' DeletePembayaranTunaiPP calls once per payment number.
                objCmd2 = New SqlCommand
                With objCmd2
                    .CommandText = sb1.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = conn
                    .Transaction = sqlTrans

                    With objCmd2.Parameters
                        .Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noBayar))
                        .Add(New SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _usrupdate))

                    End With

                    .ExecuteNonQuery()

                End With

                ' Second step: sprd_Transaksi_Detil_UpdateBayarBatal, keyed by registration and
                ' payment number.
                objCmd6 = New SqlCommand
                With objCmd6
                    .CommandText = sb4.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = conn
                    .Transaction = sqlTrans

                    With objCmd6.Parameters
                        .Add(New SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noReg))
                        .Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noBayar))
                        .Add(New SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _usrupdate))

                    End With

                    .ExecuteNonQuery()
                End With

                ' Third step: sprd_Deposit_Insert_Batal. It uses AddWithValue, so the parameter
                ' types are inferred from the values rather than fixed at Char, and _usrupdate is
                ' passed under the name @usrinsert.
                objCmd1 = New SqlCommand
                With objCmd1
                    .CommandText = sb2.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = conn
                    .Transaction = sqlTrans

                    .Parameters.AddWithValue("@nobayar", _noBayar)
                    .Parameters.AddWithValue("@usrinsert", _usrupdate)

                    .ExecuteNonQuery()

                End With

                ' From here on, dttr and Transaksi procedures alternate. The run order is
                ' dttransaksird, Transaksi_Obat, dttrobatrd, Transaksi_Logistik, then
                ' dttrlogistikrd.
                objCmd7 = New SqlCommand
                With objCmd7
                    .CommandText = sb3.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = conn
                    .Transaction = sqlTrans

                    With objCmd7.Parameters
                        .Add(New SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noReg))
                        .Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noBayar))
                        .Add(New SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _usrupdate))

                    End With

                    .ExecuteNonQuery()
                End With

                objCmd8 = New SqlCommand
                With objCmd8
                    .CommandText = sb7.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = conn
                    .Transaction = sqlTrans

                    With objCmd8.Parameters
                        .Add(New SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noReg))
                        .Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noBayar))
                        .Add(New SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _usrupdate))

                    End With

                    .ExecuteNonQuery()
                End With

                objCmd5 = New SqlCommand
                With objCmd5
                    .CommandText = sb6.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = conn
                    .Transaction = sqlTrans

                    With objCmd5.Parameters
                        .Add(New SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noReg))
                        .Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noBayar))
                        .Add(New SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _usrupdate))

                    End With

                    .ExecuteNonQuery()
                End With

                objCmd3 = New SqlCommand
                With objCmd3
                    .CommandText = sb5.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = conn
                    .Transaction = sqlTrans

                    With objCmd3.Parameters
                        .Add(New SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noReg))
                        .Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noBayar))
                        .Add(New SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _usrupdate))

                    End With

                    .ExecuteNonQuery()
                End With

                objCmd4 = New SqlCommand
                With objCmd4
                    .CommandText = sb8.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = conn
                    .Transaction = sqlTrans

                    With objCmd4.Parameters
                        .Add(New SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noReg))
                        .Add(New SqlParameter("@nobayar", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noBayar))
                        .Add(New SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _usrupdate))

                    End With

                    .ExecuteNonQuery()
                End With

                ' The commit happens only after all eight procedures succeed. For example, if the
                ' sixth one (dttrobatrd) throws, the earlier five changes are rolled back together
                ' with it.
                sqlTrans.Commit()
                Return True
            Catch ex As Exception
                ' Here the rollback comes before the error is published, which is the reverse of
                ' the order in DeletePembayaranTunaiPP.
                sqlTrans.Rollback()
                ExceptionManager.Publish(ex)
            Finally
                ' The connection is closed only if it is still open, and then it is disposed on
                ' every path, including after Return True.
                If Not conn Is Nothing Then
                    If conn.State = ConnectionState.Open Then conn.Close()
                End If
                conn.Dispose()
                conn = Nothing
            End Try
        End Function

    End Class
End Namespace
