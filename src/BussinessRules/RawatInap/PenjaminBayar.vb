' Holds one payer record of a registration in typed SQL fields and writes it to SQL Server through
' stored procedures; each property setter refuses SQL null. Insert and Update each run the payer
' procedure and then spri_pasien_updateKdInstansi, keyed by Norm and carrying the same Kdinstansi,
' inside one transaction, so both writes commit or roll back together. Delete and DeleteByNoReg
' remove rows by Counter or by Noreg, and SelectAll and SelectByNoReg read rows back;
' SelectByNoReg also copies key columns of its first row into the fields. UpdateForTransaksiPlafon
' stands apart: it sends caller-supplied tpasien and tinstansi amounts for four tables of rows in
' one transaction. Errors raised inside the Try blocks are published through the exception manager
' rather than rethrown.
#Region "Imports"
Imports System
Imports System.Text
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.Medinfras.Common

#End Region

Namespace BussinessRules.RawatInap
    ''' <summary>
    ''' Derives from BRInteractionBase, which supplies ConnectionString, _mainConnection,
    ''' _transaction, the Begintrans, CommitTrans and RollBackTrans helpers, and ExecuteTable. The
    ''' fields set through the properties are the only source of parameter values, so set every
    ''' property a procedure needs before calling a write method.
    ''' </summary>
    Public Class PenjaminBayar
        Inherits BRInteractionBase

#Region " Private Variable "
        ''' <summary>
        ''' Fields never assigned keep the default value of their Sql type, which is null. Because
        ''' every setter rejects null, a field can only be null if its property was never set, and
        ''' that null is then what the matching parameter carries.
        ''' </summary>
        Private _noreg As SqlString
        Private _kdinstansi As SqlString
        Private _kdhubinst As SqlString
        Private _kdkelas As SqlString
        Private _nip As SqlString
        Private _usrupdate As SqlString
        Private _usrinsert As SqlString
        ''' <summary>
        ''' _norm is sent only to spri_pasien_updateKdInstansi, in both Insert and Update, and never
        ''' to the payer procedures.
        ''' </summary>
        Private _norm As SqlString
        Private _kdplafon As SqlString

        Private _tglakhir As SqlDateTime
        Private _tglupdate As SqlDateTime
        Private _tglinsert As SqlDateTime
        Private _tglmulai As SqlDateTime

        ''' <summary>
        ''' _counter is declared as an output parameter in Insert but serves as the input key in
        ''' Update and Delete; SelectByNoReg also fills it from the first returned row.
        ''' </summary>
        Private _counter As SqlDecimal
        ''' <summary>
        ''' Both money fields go out as SqlDbType.Money with precision 19 and scale 4, so values
        ''' carry at most four decimal places.
        ''' </summary>
        Private _plafon As SqlMoney
        Private _sisaplafon As SqlMoney

        ''' <summary>
        ''' Sent as a Bit parameter; it can be set only to True or False, since the setter rejects
        ''' SqlBoolean.Null.
        ''' </summary>
        Private _fplafonperhari As SqlBoolean
        Private _keterangan As SqlString
        Private _nmpeserta As SqlString

#End Region

#Region " Class Member Declarations "
        ''' <summary>
        ''' Does not set ConnectionString, so UpdateForTransaksiPlafon needs the other constructor
        ''' or a ConnectionString assigned later.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' The string stored here is the one UpdateForTransaksiPlafon opens; Insert ignores it and
        ''' reads HisConfiguration.ConnectionString instead.
        ''' </summary>
        Public Sub New(ByVal strConnectionString As String)
            Me.ConnectionString = strConnectionString
        End Sub

#End Region

#Region " Overloading Function "
        ''' <summary>
        ''' Adds the payer row and then applies Kdinstansi to the row keyed by Norm, with both
        ''' writes in a single transaction on a connection Insert opens itself. It returns True only
        ''' after the commit; on an error inside the Try it rolls back, publishes the error and
        ''' returns False.
        ''' </summary>
        Public Overrides Function Insert() As Boolean
            ' The connection comes from Common.HisConfiguration.ConnectionString, not from this
            ' object's ConnectionString, so the two settings must point to the same database for
            ' Insert and the other methods to agree.
            Dim _dbConn As New System.Data.SqlClient.SqlConnection(Common.HisConfiguration.ConnectionString)
            ' Open runs before the Try, so a connection failure propagates to the caller as an
            ' exception rather than producing False.
            _dbConn.Open()

            ' Both commands are given this transaction below; SqlClient refuses to run a command
            ' on a connection with a pending local transaction unless that transaction is attached
            ' to the command.
            Dim _trans As SqlTransaction = _dbConn.BeginTransaction

            Dim CmdInsert As New SqlCommand
            CmdInsert.CommandText = "spri_penjaminbayar_insert"
            CmdInsert.CommandType = CommandType.StoredProcedure
            CmdInsert.Connection = _dbConn
            CmdInsert.Transaction = _trans

            Dim CmdUpdate As New SqlCommand
            CmdUpdate.CommandText = "spri_pasien_updateKdInstansi"
            CmdUpdate.CommandType = CommandType.StoredProcedure
            CmdUpdate.Connection = _dbConn
            CmdUpdate.Transaction = _trans

            ' Direction is Output with precision 18 and scale 0; _counter supplies the value sent,
            ' and the procedure may write a value back into this parameter object.
            CmdInsert.Parameters.Add(New SqlParameter("@counter", SqlDbType.Decimal, 9, ParameterDirection.Output, True, 18, 0, "", DataRowVersion.Proposed, _counter))
            ' The sizes here (15 for noreg, 10 for the codes, 25 for nip, 50 for the NVarChar
            ' fields) must stay in step with the stored procedure's declared parameters.
            CmdInsert.Parameters.Add(New SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noreg))
            CmdInsert.Parameters.Add(New SqlParameter("@kdinstansi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdinstansi))
            CmdInsert.Parameters.Add(New SqlParameter("@kdhubinst", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdhubinst))
            CmdInsert.Parameters.Add(New SqlParameter("@kdkelas", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdkelas))
            CmdInsert.Parameters.Add(New SqlParameter("@kdplafon", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdplafon))
            CmdInsert.Parameters.Add(New SqlParameter("@plafon", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _plafon))
            CmdInsert.Parameters.Add(New SqlParameter("@sisaplafon", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _sisaplafon))
            CmdInsert.Parameters.Add(New SqlParameter("@fplafonperhari", SqlDbType.Bit, 1, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _fplafonperhari))
            CmdInsert.Parameters.Add(New SqlParameter("@nip", SqlDbType.Char, 25, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nip))
            CmdInsert.Parameters.Add(New SqlParameter("@keterangan", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _keterangan))
            CmdInsert.Parameters.Add(New SqlParameter("@tglmulai", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tglmulai))
            CmdInsert.Parameters.Add(New SqlParameter("@tglakhir", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tglakhir))
            CmdInsert.Parameters.Add(New SqlParameter("@nmpeserta", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nmpeserta))
            CmdInsert.Parameters.Add(New SqlParameter("@usrinsert", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _usrinsert))

            ' The second command needs only Norm and Kdinstansi; Kdinstansi gets its own parameter
            ' object here because a SqlParameter cannot belong to two commands at once.
            CmdUpdate.Parameters.Add(New SqlParameter("@norm", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _norm))
            CmdUpdate.Parameters.Add(New SqlParameter("@kdinstansi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdinstansi))

            Try
                ' The payer insert runs first; if the second command then fails, the rollback in
                ' the Catch also undoes this insert.
                CmdInsert.ExecuteNonQuery()
                CmdUpdate.ExecuteNonQuery()

                ' True is returned only once both commands succeed and the commit completes.
                _trans.Commit()
                Return True
            Catch ex As Exception
                ' After the rollback and publish, control leaves the function without a Return, so
                ' Visual Basic yields the Boolean default, False.
                _trans.Rollback()
                DRAVANIX.Common.ExceptionManager.Publish(ex)
            Finally
                ' This runs on both success and failure, releasing the connection, the transaction
                ' and both commands.
                _dbConn.Close()
                _trans.Dispose()
                CmdInsert.Dispose()
                CmdUpdate.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Changes the payer row selected by Counter and reapplies Kdinstansi to the row keyed by
        ''' Norm, with both writes in one transaction on the shared _mainConnection through the base
        ''' class helpers. It returns True after the commit and False on an error inside the Try.
        ''' </summary>
        Public Overrides Function Update() As Boolean
            Dim _cmd As New SqlCommand
            _cmd.CommandText = "spri_penjaminbayar_update"
            _cmd.CommandType = CommandType.StoredProcedure
            _cmd.Connection = _mainConnection

            Dim _cmdUpdate As New SqlCommand
            _cmdUpdate.CommandText = "spri_pasien_updateKdInstansi"
            _cmdUpdate.CommandType = CommandType.StoredProcedure
            _cmdUpdate.Connection = _mainConnection

            ' The connection is opened before Begintrans is called, and this is outside the Try,
            ' so an open failure reaches the caller as an exception.
            _mainConnection.Open()

            ' Unlike Insert, @counter is an input here and identifies which payer row the
            ' procedure changes.
            _cmd.Parameters.Add(New SqlParameter("@counter", SqlDbType.Decimal, 9, ParameterDirection.Input, False, 18, 0, "", DataRowVersion.Proposed, _counter))
            _cmd.Parameters.Add(New SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noreg))
            _cmd.Parameters.Add(New SqlParameter("@kdinstansi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdinstansi))
            _cmd.Parameters.Add(New SqlParameter("@kdhubinst", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdhubinst))
            _cmd.Parameters.Add(New SqlParameter("@kdkelas", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdkelas))
            _cmd.Parameters.Add(New SqlParameter("@kdplafon", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdplafon))
            _cmd.Parameters.Add(New SqlParameter("@plafon", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _plafon))
            _cmd.Parameters.Add(New SqlParameter("@sisaplafon", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _sisaplafon))
            _cmd.Parameters.Add(New SqlParameter("@fplafonperhari", SqlDbType.Bit, 1, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _fplafonperhari))
            _cmd.Parameters.Add(New SqlParameter("@nip", SqlDbType.Char, 25, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nip))
            _cmd.Parameters.Add(New SqlParameter("@keterangan", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _keterangan))
            _cmd.Parameters.Add(New SqlParameter("@tglmulai", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tglmulai))
            _cmd.Parameters.Add(New SqlParameter("@tglakhir", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tglakhir))
            _cmd.Parameters.Add(New SqlParameter("@nmpeserta", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nmpeserta))
            ' Update sends @usrupdate, whereas Insert sends @usrinsert; the other payer parameters
            ' match between the two.
            _cmd.Parameters.Add(New SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _usrupdate))

            _cmdUpdate.Parameters.Add(New SqlParameter("@norm", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _norm))
            _cmdUpdate.Parameters.Add(New SqlParameter("@kdinstansi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdinstansi))

            ' The transaction started by Begintrans is read from _transaction and attached to both
            ' commands before either command runs.
            Begintrans()
            _cmd.Transaction = _transaction
            _cmdUpdate.Transaction = _transaction

            Try
                _cmd.ExecuteNonQuery()
                _cmdUpdate.ExecuteNonQuery()
                ' Commit goes through the base helper only after both commands succeed, giving the
                ' same all-or-nothing result as Insert.
                CommitTrans()

                Return True
            Catch ex As Exception
                ' Rolls back through the base helper, publishes the error, then falls through to
                ' return False.
                RollBackTrans()
                DRAVANIX.Common.ExceptionManager.Publish(ex)
            Finally
                ' Closes the shared connection and disposes _transaction, so the next call on this
                ' object has to start a new transaction through Begintrans.
                _mainConnection.Close()
                _transaction.Dispose()
                _cmd.Dispose()
                _cmdUpdate.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Writes new tpasien and tinstansi amounts for every row in four tables, one stored
        ''' procedure per table (ri detail, ri drug, md detail, md drug), all in one transaction.
        ''' Each table must have counter, tpasien and tinstansi columns. For example, a ridetilRow
        ''' row with counter 12, tpasien 150000 and tinstansi 350000 produces one call of
        ''' spri_dttransaksi_UpdateForPlafon with those three values. An empty table just skips its
        ''' stage. The method returns True only after the commit.
        ''' </summary>
        Public Function UpdateForTransaksiPlafon(ByVal ridetilRow As DataTable, ByVal riobatRow As DataTable, ByVal mddetilRow As DataTable, ByVal mdobatRow As DataTable) As Boolean
            ' Uses this object's ConnectionString and a private connection, independent of
            ' _mainConnection.
            Dim _dbConn As New System.Data.SqlClient.SqlConnection(Me.ConnectionString) : Dim _dbTransaction As System.Data.SqlClient.SqlTransaction
            Dim _dbCommand As System.Data.SqlClient.SqlDataAdapter

            ' Each builder only holds a stored procedure name; ToString is called for every row to
            ' set CommandText.
            Dim updateRiDetilQuery As New System.Text.StringBuilder
            Dim updateRiObatQuery As New System.Text.StringBuilder
            Dim updateMdDetilQuery As New System.Text.StringBuilder
            Dim updateMdObatQuery As New System.Text.StringBuilder

            With updateRiDetilQuery
                .Append("spri_dttransaksi_UpdateForPlafon")
            End With
            With updateRiObatQuery
                .Append("spri_dttrobat_UpdateForPlafon")
            End With

            With updateMdDetilQuery
                .Append("spmd_dttransaksi_UpdateForPlafon")
            End With
            With updateMdObatQuery
                .Append("spmd_dttrobat_UpdateForPlafon")
            End With

            ' Opening happens before the Try, so a connection failure propagates and the tables
            ' are not disposed.
            _dbConn.Open()

            Try
                ' One transaction spans all four loops. A failure on any row, even late in the md
                ' drug table, rolls back every update already made in the earlier tables.
                _dbTransaction = _dbConn.BeginTransaction

                'Update Data Ri Detil
                For i As Integer = 0 To ridetilRow.Rows.Count - 1
                    ' Each row gets a new command, so parameters never carry over from one row to
                    ' the next.
                    Dim commandRiDetil As New System.Data.SqlClient.SqlCommand
                    With commandRiDetil
                        .CommandText = updateRiDetilQuery.ToString()
                        .CommandType = CommandType.StoredProcedure
                        .Connection = _dbConn
                        .Transaction = _dbTransaction
                    End With

                    ' CDec throws InvalidCastException when a column holds DBNull, which sends
                    ' control to the Catch and rolls back every row sent so far.
                    Dim deCounter As Decimal = CDec(ridetilRow.Rows(i).Item("counter"))
                    ' tpasien and tinstansi are the two amounts the row is split into; they are
                    ' sent as Money parameters.
                    Dim deTanggunganPenjamin As Decimal = CDec(ridetilRow.Rows(i).Item("tpasien"))
                    Dim deTanggunganPerusahaan As Decimal = CDec(ridetilRow.Rows(i).Item("tinstansi"))


                    With commandRiDetil.Parameters
                        .Add(New System.Data.SqlClient.SqlParameter("@counter", System.Data.SqlDbType.Decimal, 9, ParameterDirection.Input, False, 18, 0, "", System.Data.DataRowVersion.Proposed, deCounter))
                        .Add(New System.Data.SqlClient.SqlParameter("@tpasien", System.Data.SqlDbType.Money, 8, ParameterDirection.Input, False, 18, 0, "", System.Data.DataRowVersion.Proposed, deTanggunganPenjamin))
                        .Add(New System.Data.SqlClient.SqlParameter("@tinstansi", System.Data.SqlDbType.Money, 8, ParameterDirection.Input, False, 18, 0, "", System.Data.DataRowVersion.Proposed, deTanggunganPerusahaan))
                    End With

                    ' Runs inside the shared transaction; nothing is visible to other connections
                    ' until the final Commit.
                    commandRiDetil.ExecuteNonQuery()
                Next


                'Update Data Ri Obat
                For j As Integer = 0 To riobatRow.Rows.Count - 1
                    ' Same per-row pattern as the ri detail loop, sent to
                    ' spri_dttrobat_UpdateForPlafon.
                    Dim commandRiObat As New System.Data.SqlClient.SqlCommand

                    With commandRiObat
                        .CommandText = updateRiObatQuery.ToString()
                        .CommandType = CommandType.StoredProcedure
                        .Connection = _dbConn
                        .Transaction = _dbTransaction
                    End With

                    ' Column names are the same across all four tables, so every table passed in
                    ' must carry counter, tpasien and tinstansi.
                    Dim deCounter As Decimal = CDec(riobatRow.Rows(j).Item("counter"))
                    Dim deTanggunganPenjamin As Decimal = CDec(riobatRow.Rows(j).Item("tpasien"))
                    Dim deTanggunganPerusahaan As Decimal = CDec(riobatRow.Rows(j).Item("tinstansi"))

                    With commandRiObat.Parameters
                        .Add(New System.Data.SqlClient.SqlParameter("@counter", System.Data.SqlDbType.Decimal, 9, ParameterDirection.Input, False, 18, 0, "", System.Data.DataRowVersion.Proposed, deCounter))
                        .Add(New System.Data.SqlClient.SqlParameter("@tpasien", System.Data.SqlDbType.Money, 8, ParameterDirection.Input, False, 18, 0, "", System.Data.DataRowVersion.Proposed, deTanggunganPenjamin))
                        .Add(New System.Data.SqlClient.SqlParameter("@tinstansi", System.Data.SqlDbType.Money, 8, ParameterDirection.Input, False, 18, 0, "", System.Data.DataRowVersion.Proposed, deTanggunganPerusahaan))
                    End With

                    commandRiObat.ExecuteNonQuery()
                Next

                'Update Data Md Detil
                For i As Integer = 0 To mddetilRow.Rows.Count - 1
                    ' md detail rows go to spmd_dttransaksi_UpdateForPlafon, with the same three
                    ' parameters.
                    Dim commandMdDetil As New System.Data.SqlClient.SqlCommand
                    With commandMdDetil
                        .CommandText = updateMdDetilQuery.ToString()
                        .CommandType = CommandType.StoredProcedure
                        .Connection = _dbConn
                        .Transaction = _dbTransaction
                    End With

                    Dim deCounter As Decimal = CDec(mddetilRow.Rows(i).Item("counter"))
                    Dim deTanggunganPenjamin As Decimal = CDec(mddetilRow.Rows(i).Item("tpasien"))
                    Dim deTanggunganPerusahaan As Decimal = CDec(mddetilRow.Rows(i).Item("tinstansi"))

                    With commandMdDetil.Parameters
                        .Add(New System.Data.SqlClient.SqlParameter("@counter", System.Data.SqlDbType.Decimal, 9, ParameterDirection.Input, False, 18, 0, "", System.Data.DataRowVersion.Proposed, deCounter))
                        .Add(New System.Data.SqlClient.SqlParameter("@tpasien", System.Data.SqlDbType.Money, 8, ParameterDirection.Input, False, 18, 0, "", System.Data.DataRowVersion.Proposed, deTanggunganPenjamin))
                        .Add(New System.Data.SqlClient.SqlParameter("@tinstansi", System.Data.SqlDbType.Money, 8, ParameterDirection.Input, False, 18, 0, "", System.Data.DataRowVersion.Proposed, deTanggunganPerusahaan))
                    End With
                    commandMdDetil.ExecuteNonQuery()
                Next

                'Update Data Md Obat
                For i As Integer = 0 To mdobatRow.Rows.Count - 1
                    ' md drug rows go to spmd_dttrobat_UpdateForPlafon, the last of the four
                    ' stages.
                    Dim commandMdObat As New System.Data.SqlClient.SqlCommand
                    With commandMdObat
                        .CommandText = updateMdObatQuery.ToString()
                        .CommandType = CommandType.StoredProcedure
                        .Connection = _dbConn
                        .Transaction = _dbTransaction
                    End With

                    Dim deCounter As Decimal = CDec(mdobatRow.Rows(i).Item("counter"))
                    Dim deTanggunganPenjamin As Decimal = CDec(mdobatRow.Rows(i).Item("tpasien"))
                    Dim deTanggunganPerusahaan As Decimal = CDec(mdobatRow.Rows(i).Item("tinstansi"))

                    With commandMdObat.Parameters
                        .Add(New System.Data.SqlClient.SqlParameter("@counter", System.Data.SqlDbType.Decimal, 9, ParameterDirection.Input, False, 18, 0, "", System.Data.DataRowVersion.Proposed, deCounter))
                        .Add(New System.Data.SqlClient.SqlParameter("@tpasien", System.Data.SqlDbType.Money, 8, ParameterDirection.Input, False, 18, 0, "", System.Data.DataRowVersion.Proposed, deTanggunganPenjamin))
                        .Add(New System.Data.SqlClient.SqlParameter("@tinstansi", System.Data.SqlDbType.Money, 8, ParameterDirection.Input, False, 18, 0, "", System.Data.DataRowVersion.Proposed, deTanggunganPerusahaan))
                    End With
                    commandMdObat.ExecuteNonQuery()
                Next

                ' Commit happens only after all four loops finish, so the four tables are applied
                ' together or not at all.
                _dbTransaction.Commit()
                Return True
            Catch ex As Exception
                ' After rolling back and publishing the error, the function returns False.
                _dbTransaction.Rollback()
                DRAVANIX.Common.ExceptionManager.Publish(ex)
            Finally
                ' The caller's DataTables are disposed here whether or not the update succeeded,
                ' so the caller must not use them afterwards; setting them to Nothing clears only
                ' the local ByVal copies.
                If ridetilRow IsNot Nothing Then
                    ridetilRow.Dispose() : ridetilRow = Nothing
                End If
                If riobatRow IsNot Nothing Then
                    riobatRow.Dispose() : riobatRow = Nothing
                End If
                If mddetilRow IsNot Nothing Then
                    mddetilRow.Dispose() : mddetilRow = Nothing
                End If
                If mdobatRow IsNot Nothing Then
                    mdobatRow.Dispose() : mdobatRow = Nothing
                End If

                ' The connection is closed if it is still open and then disposed, on both the
                ' success and the failure path.
                If _dbConn IsNot Nothing Then
                    If _dbConn.State = ConnectionState.Open Then
                        _dbConn.Close()
                    End If
                    _dbConn.Dispose() : _dbConn = Nothing
                End If
            End Try
        End Function

        ''' <summary>
        ''' Sends only _counter to spri_penjaminbayar_delete on _mainConnection, with no
        ''' transaction. It returns True when the command runs and False after publishing an error.
        ''' </summary>
        Public Overrides Function Delete() As Boolean
            Dim _cmd As New SqlCommand
            _cmd.CommandText = "spri_penjaminbayar_delete"
            _cmd.CommandType = CommandType.StoredProcedure
            _cmd.Connection = _mainConnection

            Try
                _cmd.Parameters.Add(New SqlParameter("@counter", SqlDbType.Decimal, 9, ParameterDirection.Input, False, 18, 0, "", DataRowVersion.Proposed, _counter))

                ' Here the open is inside the Try, so a connection failure is published and yields
                ' False instead of propagating.
                _mainConnection.Open()
                _cmd.ExecuteNonQuery()

                Return True
            Catch ex As Exception
                DRAVANIX.Common.ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                _cmd.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Same pattern as Delete, but keyed by _noreg, so Noreg must be set before the call.
        ''' </summary>
        Public Function DeleteByNoReg() As Boolean
            Dim _cmd As New SqlCommand
            _cmd.CommandText = "spri_penjaminbayar_deletebynoreg"
            _cmd.CommandType = CommandType.StoredProcedure
            _cmd.Connection = _mainConnection

            Try
                _cmd.Parameters.Add(New SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noreg))

                _mainConnection.Open()
                _cmd.ExecuteNonQuery()

                Return True
            Catch ex As Exception
                DRAVANIX.Common.ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                _cmd.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Fills a table from spri_penjaminbayar_selectall. On an error it publishes the exception
        ''' and returns Nothing, so callers must check for Nothing before reading rows.
        ''' </summary>
        Public Overrides Function SelectAll() As DataTable
            Dim cmdQuery As New SqlCommand
            cmdQuery.CommandText = "spri_penjaminbayar_selectall"
            cmdQuery.CommandType = CommandType.StoredProcedure

            ' The table is named penjaminbayar; Fill adds the columns from the result set.
            Dim dtResult As New DataTable("penjaminbayar")
            Dim adapter As New SqlDataAdapter(cmdQuery)
            ' The adapter holds this same command object, so assigning the connection after
            ' building the adapter still takes effect.
            cmdQuery.Connection = _mainConnection

            Try
                _mainConnection.Open()
                adapter.Fill(dtResult)

                Return dtResult
            Catch ex As Exception
                DRAVANIX.Common.ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdQuery.Dispose()
                adapter.Dispose()
            End Try
        End Function
#End Region

        ''' <summary>
        ''' The payer of registration Noreg; the first row fills Counter, Kdinstansi, Kdhubinst,
        ''' Kdkelas and Kdplafon.
        ''' </summary>
        Public Function SelectByNoReg() As DataTable
            Dim table As DataTable = ExecuteTable("spri_penjaminbayar_selectbynoreg", New SqlParameter("@noreg", _noreg))
            ' Nothing is copied when the table is Nothing or has no rows, and the fields keep
            ' whatever values they held before.
            If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                With table.Rows(0)
                    ' Only these five fields are refreshed; rows after the first are ignored, and
                    ' fields such as Plafon or Norm are left unchanged.
                    _counter = ProcessNull.GetDecimal(.Item("counter"))
                    _kdinstansi = ProcessNull.GetString(.Item("kdinstansi"))
                    _kdhubinst = ProcessNull.GetString(.Item("kdhubinst"))
                    _kdkelas = ProcessNull.GetString(.Item("kdkelas"))
                    _kdplafon = ProcessNull.GetString(.Item("kdplafon"))
                End With
            End If
            ' The whole table is returned to the caller even when no fields were loaded from it.
            Return table
        End Function

#Region " Property "
        ''' <summary>
        ''' Noreg is the key read by SelectByNoReg and DeleteByNoReg and is sent by Insert and
        ''' Update as Char(15).
        ''' </summary>
        Public Property Noreg() As SqlString
            Get
                Return _noreg
            End Get
            Set(ByVal Value As SqlString)
                ' Every setter in this region follows this rule: a null value throws
                ' ArgumentOutOfRangeException and the field keeps its old value.
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Noreg", "No. Registrasi can't be NULL")
                Else
                    _noreg = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Kdinstansi goes to both procedures in Insert and Update, so changing it also changes the
        ''' value applied to the row keyed by Norm.
        ''' </summary>
        Public Property Kdinstansi() As SqlString
            Get
                Return _kdinstansi
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kdinstansi", "Kode Instansi can't be NULL")
                Else
                    _kdinstansi = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Sent as Char(15), and SelectByNoReg also refreshes it from the first row.
        ''' </summary>
        Public Property Kdplafon() As SqlString
            Get
                Return _kdplafon
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("kdplafon", "kdplafon can't be NULL")
                Else
                    _kdplafon = Value
                End If
            End Set
        End Property

        Public Property Kdhubinst() As SqlString
            Get
                Return _kdhubinst
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kdhubinst", "Hubungan Instansi can't be NULL")
                Else
                    _kdhubinst = Value
                End If
            End Set
        End Property

        Public Property Kdkelas() As SqlString
            Get
                Return _kdkelas
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kdkelas", "Kode Kelas can't be NULL")
                Else
                    _kdkelas = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Sent as Char(25), the widest of the Char parameters.
        ''' </summary>
        Public Property Nip() As SqlString
            Get
                Return _nip
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Nip", "Nip can't be NULL")
                Else
                    _nip = Value
                End If
            End Set
        End Property

        Public Property Usrupdate() As SqlString
            Get
                Return _usrupdate
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Usrupdate", "User update can't be NULL")
                Else
                    _usrupdate = Value
                End If
            End Set
        End Property

        Public Property Usrinsert() As SqlString
            Get
                Return _usrinsert
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Usrinsert", "User Insert can't be NULL")
                Else
                    _usrinsert = Value
                End If
            End Set
        End Property


        ''' <summary>
        ''' Sent as a DateTime parameter next to Tglmulai in Insert and Update.
        ''' </summary>
        Public Property Tglakhir() As SqlDateTime
            Get
                Return _tglakhir
            End Get
            Set(ByVal Value As SqlDateTime)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Tglakhir", "Tgl.Akhir can't be NULL")
                Else
                    _tglakhir = Value
                End If
            End Set
        End Property

        Public Property Tglupdate() As SqlDateTime
            Get
                Return _tglupdate
            End Get
            Set(ByVal Value As SqlDateTime)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Tglupdate", "Tgl.Update can't be NULL")
                Else
                    _tglupdate = Value
                End If
            End Set
        End Property

        Public Property Tglinsert() As SqlDateTime
            Get
                Return _tglinsert
            End Get
            Set(ByVal Value As SqlDateTime)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Tglinsert", "Tgl.Insert can't be NULL")
                Else
                    _tglinsert = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Sent as a DateTime parameter, paired with Tglakhir.
        ''' </summary>
        Public Property Tglmulai() As SqlDateTime
            Get
                Return _tglmulai
            End Get
            Set(ByVal Value As SqlDateTime)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Tglmulai", "Tgl.Mulai can't be NULL")
                Else
                    _tglmulai = Value
                End If
            End Set
        End Property


        ''' <summary>
        ''' Set Counter before Update or Delete, because it selects the row they affect.
        ''' </summary>
        Public Property Counter() As SqlDecimal
            Get
                Return _counter
            End Get
            Set(ByVal Value As SqlDecimal)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Counter", "Counter can't be NULL")
                Else
                    _counter = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Plafon and SisaPlafon are sent side by side as Money in Insert and Update; this class
        ''' applies no rule linking the two values.
        ''' </summary>
        Public Property Plafon() As SqlMoney
            Get
                Return _plafon
            End Get
            Set(ByVal Value As SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("plafon", "plafon can't be NULL")
                Else
                    _plafon = Value
                End If
            End Set
        End Property

        Public Property SisaPlafon() As SqlMoney
            Get
                Return _sisaplafon
            End Get
            Set(ByVal Value As SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("SisaPlafon", "SisaPlafon can't be NULL")
                Else
                    _sisaplafon = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Sent as a Bit parameter in Insert and Update.
        ''' </summary>
        Public Property FPlafonPerHari() As SqlBoolean
            Get
                Return _fplafonperhari
            End Get
            Set(ByVal Value As SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("FPlafonPerHari", "FPlafonPerHari can't be NULL")
                Else
                    _fplafonperhari = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Sent as NVarChar with size 50.
        ''' </summary>
        Public Property Keterangan() As SqlString
            Get
                Return _keterangan
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Keterangan", "Keterangan can't be NULL")
                Else
                    _keterangan = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Sent as NVarChar with size 50, like Keterangan.
        ''' </summary>
        Public Property Nmpeserta() As SqlString
            Get
                Return _nmpeserta
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Nmpeserta", "Nama Peserta can't be NULL")
                Else
                    _nmpeserta = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Norm is the key of the second procedure in Insert and Update; if it is left unset, that
        ''' procedure receives null.
        ''' </summary>
        Public Property Norm() As SqlString
            Get
                Return _norm
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Norm", "No. Rekam Medis can't be NULL")
                Else
                    _norm = Value
                End If
            End Set
        End Property

#End Region

    End Class
End Namespace
