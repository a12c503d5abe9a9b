' Unposts a posted RI prescription or a posted Bebas prescription, both identified by the class
' field _noTransaksi. Each unposting routine loads its header entity and runs guard queries. The
' guards look for payments, posted returns or posted md_dttransaksi rows. The routine then runs
' its updates, stored procedures and deletes inside one SqlTransaction on a single connection.
' Every guard function opens its own connection, asks whether any row matches and closes that
' connection in a Finally. The routines read the class fields _noTransaksi, _nomorfm,
' _kdpenjualan, _nobuktiri and _updater, so these need to hold the current record's values before
' either routine runs.
Imports DRAVANIX.Medinfras.DataAccessLayer
Imports System
Imports System.Data
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Text
Imports DRAVANIX.SystemFrameWork
Imports DRAVANIX.Common
Namespace BussinessRules
Partial Public Class History
    Inherits BRInteractionBase

#Region " Class Member Declarations "

#End Region

#Region " Protected Methods "

    ''' <summary>
    ''' Returns True when at least one paid (bayar = 1) md_dttransaksirj row matches the trimmed
    ''' noreg and the configured kdlayan, and its header has the given noresep. The filter on
    ''' hd.noresep drops detail rows that have no header, so this LEFT OUTER JOIN behaves like an
    ''' inner join.
    ''' </summary>
    Private Function fPaymentExists_pm(ByVal noreg As String, ByVal noresep As String) As Boolean
        Dim cmd As SqlCommand
        Dim dbConn As SqlConnection
        Dim dbReader As SqlDataReader
        Dim hasRec As Boolean = False
        Dim SQLQuery As String = "select " & _
                                 " dt.nobukti, dt.noreg, dt.kdlayan, hd.noresep " & _
                                 "from md_dttransaksirj dt LEFT OUTER JOIN md_hdtransaksirj hd ON dt.nobukti = hd.nobukti " & _
                                 "where dt.bayar = 1 and dt.noreg = @noreg and dt.kdlayan = @kdlayan " & _
                                 "and hd.noresep = @noresep"

        dbConn = New SqlConnection(HisConfiguration.ConnectionString)
        cmd = New SqlCommand(SQLQuery, dbConn)

        hasRec = False
        dbConn.Open()
        Try
            cmd.Parameters.Add("@noreg", Trim(noreg))
            ' The service code is not an argument; it comes from the kdlayanfm setting for the
            ' current AppId, so both _pm payment checks match only that service.
            cmd.Parameters.Add("@kdlayan", Methods.GetSettingParameter("kdlayanfm", HisConfiguration.AppId))
            cmd.Parameters.Add("@noresep", Trim(noresep))

            ' CloseConnection closes dbConn together with the reader; the Close in Finally still
            ' runs and does nothing on an already closed connection.
            dbReader = cmd.ExecuteReader(CommandBehavior.CloseConnection)

            ' Read returns True as soon as a first row exists, so the result only says whether any
            ' match exists; no column value is used.
            hasRec = dbReader.Read
            dbReader.Close()
        Finally
            dbConn.Close()
        End Try

        fPaymentExists_pm = hasRec
    End Function

    ''' <summary>
    ''' Same check as fPaymentExists_pm, but against md_dttransaksird, where noresep sits on the
    ''' detail row itself, so no join is needed.
    ''' </summary>
    Private Function fPaymentExistsRd_pm(ByVal noreg As String, ByVal noresep As String) As Boolean
        Dim cmd As SqlCommand
        Dim dbConn As SqlConnection
        Dim dbReader As SqlDataReader
        Dim hasRec As Boolean = False
        Dim SQLQuery As String = "select " & _
                                 " nobukti, noreg, kdlayan, noresep " & _
                                 "from md_dttransaksird " & _
                                 "where bayar = 1 and noreg = @noreg and kdlayan = @kdlayan " & _
                                 "and noresep = @noresep"

        dbConn = New SqlConnection(HisConfiguration.ConnectionString)
        cmd = New SqlCommand(SQLQuery, dbConn)

        hasRec = False
        dbConn.Open()
        Try
            cmd.Parameters.Add("@noreg", Trim(noreg))
            cmd.Parameters.Add("@kdlayan", Methods.GetSettingParameter("kdlayanfm", HisConfiguration.AppId))
            cmd.Parameters.Add("@noresep", Trim(noresep))

            dbReader = cmd.ExecuteReader(CommandBehavior.CloseConnection)

            hasRec = dbReader.Read
            dbReader.Close()
        Finally
            dbConn.Close()
        End Try

        fPaymentExistsRd_pm = hasRec
    End Function

    ''' <summary>
    ''' Reports whether a posted fm_hdreturrsp return refers to the current prescription; the value
    ''' matched against buktirsp is the class field _noTransaksi.
    ''' </summary>
    Private Function fReturnResepExists(ByVal noreg As String) As Boolean
        Dim cmd As SqlCommand
        Dim dbConn As SqlConnection
        Dim dbReader As SqlDataReader
        Dim hasRec As Boolean = False
        Dim SQLQuery As String = "select nobukti from fm_hdreturrsp " & _
                                 "where posting = 1 and buktirsp = @noresep"

        dbConn = New SqlConnection(HisConfiguration.ConnectionString)
        cmd = New SqlCommand(SQLQuery, dbConn)

        hasRec = False
        dbConn.Open()
        Try
            cmd.Parameters.Add("@noresep", _noTransaksi.Value)

            dbReader = cmd.ExecuteReader(CommandBehavior.CloseConnection)

            hasRec = dbReader.Read
            dbReader.Close()
        Finally
            dbConn.Close()
        End Try

        fReturnResepExists = hasRec
    End Function

    ''' <summary>
    ''' Same check as fReturnResepExists, but against the fm_hdreturrsprd return headers.
    ''' </summary>
    Private Function fReturnResepRdExists(ByVal noreg As String) As Boolean
        Dim cmd As SqlCommand
        Dim dbConn As SqlConnection
        Dim dbReader As SqlDataReader
        Dim hasRec As Boolean = False
        Dim SQLQuery As String = "select nobukti from fm_hdreturrsprd " & _
                                 "where posting = 1 and buktirsp = @noresep"

        dbConn = New SqlConnection(HisConfiguration.ConnectionString)
        cmd = New SqlCommand(SQLQuery, dbConn)

        hasRec = False
        dbConn.Open()
        Try
            cmd.Parameters.Add("@noresep", _noTransaksi.Value)

            dbReader = cmd.ExecuteReader(CommandBehavior.CloseConnection)

            hasRec = dbReader.Read
            dbReader.Close()
        Finally
            dbConn.Close()
        End Try

        fReturnResepRdExists = hasRec
    End Function

    ''' <summary>
    ''' Reverses a posted RI prescription. It loads the header through ResepRiHd and checks four
    ''' conditions. In one transaction it then clears posting on the header and on the _nomorfm
    ''' detail line, and runs two history stored procedures. It optionally resets journal
    ''' validation, and deletes the linked md_dttransaksi rows and their md_hdtransaksi headers.
    ''' When no header row is found, nothing is done.
    ''' </summary>
    Private Sub unpostingResepRI()
        Dim entity As New ResepRiHd(HisConfiguration.ConnectionString)
        Dim errMsg As String = "Resep tidak bisa dibatalkan; resep belum di posting."
        Dim errMsgPayment As String = "Resep tidak bisa dibatalkan; resep sudah ada pembayaran."
        Dim errMsgReturn As String = "Resep tidak bisa dibatalkan; resep sudah ada retur."
        Dim errMsgJournal As String = "Resep tidak bisa dibatalkan; resep sudah divalidasi oleh bagian keuangan."
        Dim noreg As String

        With entity
            .Noresep = _noTransaksi

            ' SelectOne looks the row up by the Noresep just assigned; the code then reads .Noreg
            ' and .Posting from the entity.
            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                noreg = .Noreg.Value
                ' The guards run in this order: not yet posted, active payment, posted RI return,
                ' posted md_dttransaksi row. Each failed guard is reported through
                ' ExceptionManager.Publish with its own message.
                If Not .Posting.Value Then
                    ExceptionManager.Publish(New Exception(errMsg))
                End If
                ' The payment lookup uses the prescription number and _kdpenjualan, not the
                ' registration number.
                If fPaymentExistsRI(_noTransaksi.Value, _kdpenjualan.Value) Then
                    ExceptionManager.Publish(New Exception(errMsgPayment))
                End If
                If fReturnResepRIExists(noreg) Then
                    ExceptionManager.Publish(New Exception(errMsgReturn))
                End If
                ' A posting = 1 md_dttransaksi row for this noreg and prescription is treated as
                ' validation by finance, which matches the message above.
                If fPostingExistsRI(noreg, _noTransaksi.Value) Then
                    ExceptionManager.Publish(New Exception(errMsgJournal))
                End If

                ' One connection is opened here and shared by every command below. This lets them
                ' all join the single transaction started later.
                Dim dbConn As SqlConnection = New SqlConnection(HisConfiguration.ConnectionString)

                dbConn.Open()

                Dim cmdresepriHD As New SqlCommand
                Dim cmdresepriDT As New SqlCommand
                Dim cmdPenjualanRI As New SqlCommand
                Dim cmdHistory As New SqlCommand

                Dim SQL As String

                'Update Header Penjualan RI
                SQL = "update fm_hdresepri set posting = 0 where noresep = @noresep"
                With cmdresepriHD
                    .CommandText = SQL
                    .CommandType = CommandType.Text
                    .Connection = dbConn
                    ' The parameter is typed NVarChar(15) and marked Input, and its value is bound
                    ' from _noTransaksi. The source column and DataRowVersion only matter to data
                    ' adapters, not to ExecuteNonQuery.
                    .Parameters.Add(New SqlParameter("@noresep", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, _
                                                     "", DataRowVersion.Proposed, _noTransaksi))
                End With

                'Update Detail Penjualan RI
                SQL = "update fm_dtresepri set posting = 0 where noresep = @noresep and nomorfm = @nomorfm"
                ' The header update clears posting for the whole prescription, but this detail
                ' update clears only the line given by _nomorfm. A prescription with three lines
                ' therefore has its header unposted and just one line unposted.
                With cmdresepriDT
                    .CommandText = SQL
                    .CommandType = CommandType.Text
                    .Connection = dbConn
                    .Parameters.Add(New SqlParameter("@noresep", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, _
                                                     "", DataRowVersion.Proposed, _noTransaksi))
                    .Parameters.Add(New SqlParameter("@nomorfm", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, _
                                                     "", DataRowVersion.Proposed, _nomorfm))
                End With

                'Insert Penjualan RI
                SQL = "spfm_History_Unposting_InsertPenjualanResepRI"
                ' The stored procedure receives the transaction number and _nomorfm; what it
                ' writes is defined by the procedure itself.
                With cmdPenjualanRI
                    .CommandText = SQL
                    .CommandType = CommandType.StoredProcedure
                    .Connection = dbConn
                    .Parameters.Add(New SqlParameter("@sNotransaksiHis", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, _
                                                     "", DataRowVersion.Proposed, _noTransaksi))
                    .Parameters.Add(New SqlParameter("@snomorfm", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, _
                                                     "", DataRowVersion.Proposed, _nomorfm))
                End With

                'Menghapus Resep
                SQL = "spfm_History_DeleteHistoryResep"
                ' unpostingResepBebas calls the same procedure; here it gets _nomorfm and passes
                ' _kdpenjualan as @kdresep, typed Char(10).
                With cmdHistory
                    .CommandText = SQL
                    .CommandType = CommandType.StoredProcedure
                    .Connection = dbConn
                    .Parameters.Add(New SqlParameter("@noresep", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, _
                                                     "", DataRowVersion.Proposed, _noTransaksi))
                    .Parameters.Add(New SqlParameter("@nomorfm", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, _
                                                     "", DataRowVersion.Proposed, _nomorfm))
                    .Parameters.Add(New SqlParameter("@kdresep", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, _
                                                     "", DataRowVersion.Proposed, _kdpenjualan))
                End With

                Dim strSQL As String

                ' The nobukti values are read before the md_dttransaksi rows are deleted, because
                ' the header delete loop still needs them after those rows are gone.
                strSQL = "select rdt.nobukti from md_dttransaksi rdt where nobuktipnj = @noresep and nomorfm = @nomorfm"

                Dim dtPenjualan As New DataTable("md_dttransaksi")
                Dim cmdTmpPenjualan As New SqlCommand
                With cmdTmpPenjualan
                    .CommandText = strSQL
                    .CommandType = CommandType.Text
                    .Connection = dbConn
                    .Parameters.Add(New SqlParameter("@noresep", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, _
                                                     "", DataRowVersion.Proposed, _noTransaksi))
                    .Parameters.Add(New SqlParameter("@nomorfm", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, _
                                                     "", DataRowVersion.Proposed, _nomorfm))
                End With

                'Update Validasi Journal
                Dim commandUpdateValidasiJournal As New SqlCommand

                Dim strSQLJournal As New StringBuilder

                strSQLJournal.Append("spri_dttransaksijo_UpdateValidasi")

                ' Sets validasi to False for the journal entry _nobuktiri and the current
                ' transaction, recording _updater as the user who made the change.
                With commandUpdateValidasiJournal
                    .CommandText = strSQLJournal.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = dbConn
                    .Parameters.Add(New SqlParameter("@nobukti", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, _
                                                     String.Empty, DataRowVersion.Proposed, _nobuktiri))
                    .Parameters.Add(New SqlParameter("@notransaksi", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, _
                                                     String.Empty, DataRowVersion.Proposed, _noTransaksi))
                    ' SqlBoolean(False) binds the bit value 0; precision is set to 1 and scale to
                    ' 0.
                    .Parameters.Add(New SqlParameter("@validasi", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, _
                       String.Empty, DataRowVersion.Proposed, New SqlBoolean(False)))
                    .Parameters.Add(New SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, _
                                                     String.Empty, DataRowVersion.Proposed, _updater))
                End With

                Dim daPenjualan As New SqlDataAdapter(cmdTmpPenjualan)
                Dim dtTmpPenjualan As New DataTable("md_dttransaksi")
                Try
                    ' Fill runs before the transaction starts, so this lookup is not part of it.
                    ' Because the connection is already open, Fill leaves it open afterwards. On
                    ' failure, the connection is closed before the exception is rethrown.
                    daPenjualan.Fill(dtTmpPenjualan)
                Catch
                    dbConn.Close()
                    Throw
                End Try
                Dim intCounter As Integer = dtTmpPenjualan.Rows.Count
                Dim strNoBukti As String

                Dim myTrans As SqlTransaction

                Try
                    ' If BeginTransaction fails, the connection is closed and the error is
                    ' rethrown to the caller, unlike errors inside the transaction below.
                    myTrans = dbConn.BeginTransaction
                Catch
                    dbConn.Close()
                    Throw
                End Try

                ' While a local transaction is pending, every command executed on the connection
                ' needs its Transaction set, or ADO.NET throws. cmdTmpPenjualan is left out
                ' because it has already run.
                cmdresepriHD.Transaction = myTrans
                cmdresepriDT.Transaction = myTrans
                cmdHistory.Transaction = myTrans
                cmdPenjualanRI.Transaction = myTrans
                commandUpdateValidasiJournal.Transaction = myTrans

                Dim intCount As Integer = 0

                Try
                    ' The posting flags are cleared first, then the history procedures run. If any
                    ' later step fails, the rollback restores the posting flags as well.
                    cmdresepriHD.ExecuteNonQuery()
                    cmdresepriDT.ExecuteNonQuery()
                    cmdPenjualanRI.ExecuteNonQuery()
                    cmdHistory.ExecuteNonQuery()
                    ' Trim is called on the field's value, so an all-space value such as "   " has
                    ' length 0 and skips the journal update.
                    If _nobuktiri.Value.Trim.Length > 0 Then
                        commandUpdateValidasiJournal.ExecuteNonQuery()
                    End If

                    '====================================
                    ' Hapus transaksi detail limit
                    '====================================

                    Dim strDeleteDtTmp As String = "delete md_dttransaksi where nobuktipnj = @noresep and nomorfm = @nomorfm"
                    ' Deletes every md_dttransaksi row for this prescription and _nomorfm. These
                    ' are the same rows whose nobukti values were captured in dtTmpPenjualan.
                    Dim commandDeleteDtTmp As SqlCommand = New SqlCommand
                    commandDeleteDtTmp.CommandText = strDeleteDtTmp
                    commandDeleteDtTmp.CommandType = CommandType.Text
                    commandDeleteDtTmp.Connection = dbConn
                    commandDeleteDtTmp.Transaction = myTrans
                    commandDeleteDtTmp.Parameters.Add("@noresep", Trim(_noTransaksi.Value))
                    commandDeleteDtTmp.Parameters.Add("@nomorfm", Trim(_nomorfm.Value))
                    commandDeleteDtTmp.ExecuteNonQuery()

                    '====================================
                    ' Hapus transaksi header limit
                    '====================================

                    intCount = 0
                    ' Deletes the md_hdtransaksi header for each captured nobukti, using one
                    ' command per row. If two detail rows share nobukti X, the second delete
                    ' affects zero rows.
                    While (dtTmpPenjualan.Rows.Count > intCount)
                        ' A NULL nobukti makes CStr throw, which sends control to the Catch and
                        ' rolls back the whole unposting.
                        strNoBukti = CStr(dtTmpPenjualan.Rows(intCount)("nobukti"))

                        Dim strDelete As String
                        strDelete = "delete md_hdtransaksi where nobukti = @nobukti"
                        Dim commandDelete As SqlCommand = New SqlCommand
                        commandDelete.CommandText = strDelete
                        commandDelete.CommandType = CommandType.Text
                        commandDelete.Connection = dbConn
                        commandDelete.Transaction = myTrans
                        commandDelete.Parameters.Add("@nobukti", Trim(strNoBukti))
                        commandDelete.ExecuteNonQuery()
                        intCount = intCount + 1
                    End While

                    ' Commit is reached only after every step has succeeded. Any exception before
                    ' it rolls back the updates, the procedure effects and the deletes together.
                    myTrans.Commit()
                Catch ex As Exception
                    ' Errors inside the transaction are rolled back and passed to
                    ' ExceptionManager.Publish instead of being rethrown. The connection is closed
                    ' in Finally on both paths.
                    myTrans.Rollback()
                    ExceptionManager.Publish(ex)
                Finally
                    dbConn.Close()
                    dbConn = Nothing
                End Try

            End If

        End With

    End Sub

    ''' <summary>
    ''' Returns True when a payment with batal = 0 exists in fm_byrbebas for the trimmed
    ''' prescription number and kdresep. Cancelled payments (batal other than 0) do not count.
    ''' </summary>
    Private Function fPaymentExistsRI(ByVal noresep As String, ByVal jnjual As String) As Boolean
        Dim cmd As SqlCommand
        Dim dbConn As SqlConnection
        Dim dbReader As SqlDataReader
        Dim hasRec As Boolean = False
        Dim SQLQuery As String = "Select nobayar From fm_byrbebas Where kdresep = @jnjual And noresep = @noresep And batal = 0"

        dbConn = New SqlConnection(HisConfiguration.ConnectionString)
        cmd = New SqlCommand(SQLQuery, dbConn)

        hasRec = False
        dbConn.Open()
        Try
            cmd.Parameters.Add("@noresep", Trim(noresep))
            cmd.Parameters.Add("@jnjual", Trim(jnjual))

            dbReader = cmd.ExecuteReader(CommandBehavior.CloseConnection)

            hasRec = dbReader.Read
            dbReader.Close()
        Finally
            dbConn.Close()
        End Try

        fPaymentExistsRI = hasRec
    End Function

    ''' <summary>
    ''' Returns True when an md_dttransaksi row with posting = 1 exists for the trimmed noreg and
    ''' for a nobuktipnj equal to the prescription number.
    ''' </summary>
    Private Function fPostingExistsRI(ByVal noreg As String, ByVal noresep As String) As Boolean
        Dim cmd As SqlCommand
        Dim dbConn As SqlConnection
        Dim dbReader As SqlDataReader
        Dim hasRec As Boolean = False
        Dim SQLQuery As String = "select  nobukti, noreg, nobuktipnj from md_dttransaksi " & _
                                 "where posting = 1 and noreg = @noreg and nobuktipnj = @noresep"

        dbConn = New SqlConnection(HisConfiguration.ConnectionString)
        cmd = New SqlCommand(SQLQuery, dbConn)

        hasRec = False
        dbConn.Open()
        Try
            cmd.Parameters.Add("@noreg", Trim(noreg))
            cmd.Parameters.Add("@noresep", Trim(noresep))

            dbReader = cmd.ExecuteReader(CommandBehavior.CloseConnection)

            hasRec = dbReader.Read
            dbReader.Close()
        Finally
            dbConn.Close()
        End Try

        fPostingExistsRI = hasRec
    End Function

    ''' <summary>
    ''' Joins return headers to return details, so the prescription is matched on the detail's
    ''' buktirsp while posting is taken from the header. A return counts only if its header is
    ''' posted and at least one of its lines refers to _noTransaksi.
    ''' </summary>
    Private Function fReturnResepRIExists(ByVal noreg As String) As Boolean
        Dim cmd As SqlCommand
        Dim dbConn As SqlConnection
        Dim dbReader As SqlDataReader
        Dim hasRec As Boolean = False
        Dim SQLQuery As String = "select rhd.nobukti from fm_hdreturrspri rhd Inner Join fm_dtreturrspri rdt " & _
                                 "On rhd.nobukti = rdt.nobukti where rhd.posting = 1 and rdt.buktirsp = @noresep"

        dbConn = New SqlConnection(HisConfiguration.ConnectionString)
        cmd = New SqlCommand(SQLQuery, dbConn)

        hasRec = False
        dbConn.Open()
        Try
            cmd.Parameters.Add("@noresep", _noTransaksi.Value)

            dbReader = cmd.ExecuteReader(CommandBehavior.CloseConnection)

            hasRec = dbReader.Read
            dbReader.Close()
        Finally
            dbConn.Close()
        End Try

        fReturnResepRIExists = hasRec
    End Function

    ''' <summary>
    ''' Runs the same join and filter as fReturnResepRIExists with different aliases, so for the
    ''' same _noTransaksi both functions return the same result.
    ''' </summary>
    Private Function fReturnResepRIDBCExists(ByVal noreg As String) As Boolean
        Dim cmd As SqlCommand
        Dim dbConn As SqlConnection
        Dim dbReader As SqlDataReader
        Dim hasRec As Boolean = False
        Dim SQLQuery As String = "select h.nobukti from fm_hdreturrspri h " & _
                                 "Inner Join fm_dtreturrspri d On h.nobukti = d.nobukti where h.posting = 1 and d.buktirsp = @noresep"

        dbConn = New SqlConnection(HisConfiguration.ConnectionString)
        cmd = New SqlCommand(SQLQuery, dbConn)

        hasRec = False
        dbConn.Open()
        Try
            cmd.Parameters.Add("@noresep", _noTransaksi.Value)

            dbReader = cmd.ExecuteReader(CommandBehavior.CloseConnection)

            hasRec = dbReader.Read
            dbReader.Close()
        Finally
            dbConn.Close()
        End Try

        fReturnResepRIDBCExists = hasRec
    End Function

    ''' <summary>
    ''' Reverses a posted Bebas prescription. It loads the header through resepBebasHd and throws
    ''' when the prescription is not posted or a posted return exists. It then runs three stored
    ''' procedures in one transaction. When no header row is found, nothing is done.
    ''' </summary>
    Private Sub unpostingResepBebas()
        Dim entity As New resepBebasHd(HisConfiguration.ConnectionString)
        Dim errMsg As String = "Resep tidak bisa di-unposting; resep belum di posting"

        With entity
            .Noresep = _noTransaksi
            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                ' Throws unless the prescription is both posted and has no posted return. For
                ' example, Posting True with a return present gives Not (True AndAlso False),
                ' which is True, so it throws. Because AndAlso short-circuits, the return query
                ' runs only when Posting is True.
                If Not (.Posting.Value AndAlso Not fReturnResepBBSExists()) Then
                    Throw New Exception(errMsg)
                End If

                Dim dbConn As SqlConnection = New SqlConnection(HisConfiguration.ConnectionString)
                Dim strSQL As String

                strSQL = "spfm_History_Penjualan_UpdateHDResepBBS"

                Dim cmdResepHD As New SqlCommand
                ' The update procedure receives False through @bposting, so the header is set back
                ' to unposted.
                Dim Bposting As SqlBoolean = New SqlBoolean(False)
                With cmdResepHD
                    .CommandText = strSQL
                    .CommandType = CommandType.StoredProcedure
                    .Connection = dbConn
                    .Parameters.Add(New SqlParameter("@snotran", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _noTransaksi))
                    .Parameters.Add(New SqlParameter("@bposting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, String.Empty, DataRowVersion.Proposed, Bposting))
                End With

                strSQL = "spfm_History_Unposting_InsertPenjualanResepBBS"

                Dim cmdPenjualan As New SqlCommand
                With cmdPenjualan
                    .CommandText = strSQL
                    .CommandType = CommandType.StoredProcedure
                    .Connection = dbConn
                    .Parameters.Add(New SqlParameter("@sNotransaksiHis", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, _
                                                     "", DataRowVersion.Proposed, _noTransaksi))
                End With

                strSQL = "spfm_History_DeleteHistoryResep"

                Dim command As New SqlCommand
                With command
                    .CommandText = strSQL
                    .CommandType = CommandType.StoredProcedure
                    .Connection = dbConn
                    .Parameters.Add(New SqlParameter("@noresep", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, _
                                                     "", DataRowVersion.Proposed, _noTransaksi))
                    ' The history procedure gets an empty string for @nomorfm here, whereas the RI
                    ' routine passes _nomorfm to it.
                    .Parameters.Add(New SqlParameter("@nomorfm", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, 0, 0, _
                                                     "", DataRowVersion.Proposed, String.Empty))
                    .Parameters.Add(New SqlParameter("@kdresep", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, _
                                                     "", DataRowVersion.Proposed, _kdpenjualan))
                End With

                ' The connection opens only after all commands are built. Open and
                ' BeginTransaction sit outside the Try, so their errors propagate to the caller
                ' unpublished.
                dbConn.Open()
                Dim myTrans As SqlTransaction = dbConn.BeginTransaction

                cmdResepHD.Transaction = myTrans
                cmdPenjualan.Transaction = myTrans
                command.Transaction = myTrans

                Try
                    ' The header update runs first, then the insert and delete procedures; all
                    ' three commit or roll back together.
                    cmdResepHD.ExecuteNonQuery()
                    cmdPenjualan.ExecuteNonQuery()

                    command.ExecuteNonQuery()

                    myTrans.Commit()
                Catch ex As Exception
                    myTrans.Rollback()
                    ExceptionManager.Publish(ex)
                Finally
                    dbConn.Close()
                    dbConn = Nothing
                End Try
            End If
        End With
    End Sub

    ''' <summary>
    ''' Takes no argument and matches buktirsp against _noTransaksi. unpostingResepBebas calls it
    ''' only when the header's Posting is True.
    ''' </summary>
    Private Function fReturnResepBBSExists() As Boolean
        Dim cmd As SqlCommand
        Dim dbConn As SqlConnection
        Dim dbReader As SqlDataReader
        Dim hasRec As Boolean = False
        Dim SQLQuery As String = "select nobukti from fm_hdreturbebas " & _
                                 "where posting = 1 and buktirsp = @noresep"

        dbConn = New SqlConnection(HisConfiguration.ConnectionString)
        cmd = New SqlCommand(SQLQuery, dbConn)

        hasRec = False
        dbConn.Open()
        Try
            cmd.Parameters.Add("@noresep", _noTransaksi.Value)

            dbReader = cmd.ExecuteReader(CommandBehavior.CloseConnection)

            hasRec = dbReader.Read
            dbReader.Close()
        Finally
            dbConn.Close()
        End Try

        fReturnResepBBSExists = hasRec
    End Function

#End Region


End Class
End Namespace
