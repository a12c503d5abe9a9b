' Posts pharmacy sales, sales returns and stock-opname documents into history, and builds new
' transaction numbers. Each posting routine opens its own connection from HisConfiguration and
' puts every write in one SqlTransaction. It commits only when all stored procedures succeed; on
' failure it rolls back, publishes and rethrows. For sales, the posting flag, the per-line stock
' check, the cost update and the history insert all run in that one transaction, so a stock
' shortage undoes the flag as well. The number-generating properties use the shared
' _mainConnection and the _tglTransaksi date, while the *_Rekal wrappers pass the caller's
' connection and transaction through to the writers.
Imports System.Text
Imports System.Data.SqlClient
Imports DRAVANIX.Common

Namespace BussinessRules
Partial Public Class History
    Inherits BRInteractionBase

    ''' <summary>
    ''' Posts sale _noTransaksi by setting its posting flag, checking every detail line against the
    ''' stock balance, updating line cost and inserting history. All steps share one transaction, so
    ''' if any line has too little stock the whole posting rolls back.
    ''' </summary>
    Private Sub postingPenjualanC()
        Dim _cnLog As New SqlConnection(HisConfiguration.ConnectionString)
        Dim _cmdCekLog As New SqlCommand
        Dim _cmdCekLok As New SqlCommand

        Dim _sbLog As New StringBuilder
        Dim _sbLok As New StringBuilder

        Dim _sbSPNotExist As New StringBuilder
        Dim _sbSPLog As New StringBuilder
        Dim _sbSPHpp As New StringBuilder

        ' Each stored-procedure name is wrapped in its own StringBuilder and read back with
        ' ToString when a command is configured.
        Dim _da As SqlDataAdapter

        With _sbSPLog
            .Append("spfm_SaldoInventoryByGdLokasi")
        End With

        With _sbSPNotExist
            .Append("spfm_History_InsertPenjualanC")
        End With

        With _sbSPHpp
            .Append("spfm_History_PenjC_UpdateHPP")
        End With

        With _sbLog
            .Append("spfm_History_PenjC_UpdateFPosting")
        End With

        With _sbLok
            .Append("spfm_History_SelectDtPenjC")
        End With

        With _cmdCekLok
            .CommandText = _sbLok.ToString
            .CommandType = CommandType.StoredProcedure
            .Connection = _cnLog

            .Parameters.Add(New SqlParameter("@nobukti", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, _
                                           0, 0, "", DataRowVersion.Proposed, _noTransaksi))
        End With

        ' The detail lines are loaded before BeginTransaction because _cmdCekLok carries no
        ' transaction; once a local transaction is pending, ADO.NET rejects commands on that
        ' connection that lack it. Fill leaves the already-open connection open for the
        ' transaction.
        _cnLog.Open()
        Dim _dtbCekLok As New DataTable("fm_dtpenjc")
        _da = New SqlClient.SqlDataAdapter(_cmdCekLok)
        _da.Fill(_dtbCekLok)

        ' Select() with no filter returns every loaded row as an array, and the loop indexes into
        ' it.
        Dim _matchfound() As DataRow = _dtbCekLok.Select()

        Dim _trans As SqlTransaction = _cnLog.BeginTransaction

        _cmdCekLog.Transaction = _trans

        Try
            Dim _cmdFlagLog As New SqlCommand

            ' The posting flag is set first, but it stays inside the transaction, so a later stock
            ' failure or error rolls it back.
            With _cmdFlagLog
                .CommandText = _sbLog.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = _cnLog

                .Parameters.Add(New SqlParameter("@nobukti", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, _
                                0, 0, "", DataRowVersion.Proposed, _noTransaksi))
                .Parameters.Add(New SqlParameter("@Posting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, New SqlTypes.SqlBoolean(True)))
                .Transaction = _trans
                .ExecuteNonQuery()
            End With

            Dim _a As Int32 = 1
            Dim _saldo As Double
            Dim _hasil As Double
            Dim _nmdesc1 As String

            If _matchfound.Length > 0 Then
                ' _a counts from 1 and is read as _a - 1, so all rows from index 0 to Length - 1
                ' are visited once each.
                Do While (_a <= _matchfound.Length)
                    Dim _cmdCekLogNot As New SqlCommand
                    Dim _cmdInpLogNot As New SqlCommand

                    Dim _row As DataRow = _matchfound(_a - 1)

                    With _cmdCekLogNot
                        .CommandText = _sbSPLog.ToString
                        .CommandType = CommandType.StoredProcedure
                        .Connection = _cnLog

                        .Parameters.Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, _
                                                       0, 0, "", DataRowVersion.Proposed, New SqlTypes.SqlString(ProcessNull.GetString(_row("kdBarang")))))
                        .Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, _
                                0, 0, "", DataRowVersion.Proposed, New SqlTypes.SqlString(ProcessNull.GetString(_row("kdgudang")))))
                        .Parameters.Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, _
                                0, 0, "", DataRowVersion.Proposed, New SqlTypes.SqlString(ProcessNull.GetString(_row("kdlokasi")))))
                        .Transaction = _trans

                        ' Reads the current balance for this line's item, warehouse and location
                        ' inside the transaction, so it sees earlier writes made by this posting.
                        Dim _daO As New SqlDataAdapter(_cmdCekLogNot)
                        Dim _dtbO As New DataTable
                        _daO.Fill(_dtbO)

                        ' If the balance procedure returns no row, the balance counts as 0, so any
                        ' positive quantity on the line fails the check.
                        If _dtbO.Rows.Count > 0 Then
                            _saldo = ProcessNull.GetDouble(_dtbO.Rows(0)("saldo"))
                        Else
                            _saldo = 0
                        End If

                        _hasil = ProcessNull.GetDouble(_row("hasil"))
                        _nmdesc1 = ProcessNull.GetString(_row("nmdesc1"))

                        ' The line fails only when the balance is strictly below the line's hasil.
                        ' For example, a balance of 3 against hasil 5 throws, and a balance of 5
                        ' against 5 passes. The message names the item by nmdesc1 and reports the
                        ' balance.
                        If _saldo < _hasil Then
                            Throw New Exception(_nmdesc1 & " pada gudang dan lokasi ini hanya ada " & _saldo & ", tidak mencukupi untuk transaksi ini")

                        End If
                    End With

                    With _cmdInpLogNot
                        .CommandText = _sbSPHpp.ToString
                        .CommandType = CommandType.StoredProcedure
                        .Connection = _cnLog
                        .Parameters.Add(New SqlParameter("@nobukti", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, _
                                                        0, 0, "", DataRowVersion.Proposed, _noTransaksi))
                        .Parameters.Add(New SqlParameter("@kdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, _
                                                         0, 0, "", DataRowVersion.Proposed, New SqlTypes.SqlString(ProcessNull.GetString(_row("kdBarang")))))
                        ' Sends the line's hargastock as a SqlMoney with precision 19 and scale 4.
                        ' A null hargastock goes through ProcessNull.GetDecimal first.
                        .Parameters.Add(New SqlParameter("@hpr", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, New SqlTypes.SqlMoney(ProcessNull.GetDecimal(_row("hargastock")))))

                        .Transaction = _trans
                        .ExecuteNonQuery()
                    End With
                    _a = _a + 1
                Loop
            End If

            ' The history insert runs only after every line passes its check and has its cost
            ' updated. With zero detail lines it still runs, right after the flag update.
            Dim _cmdHistStOpn As New SqlCommand

            With _cmdHistStOpn
                .CommandText = _sbSPNotExist.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = _cnLog

                .Parameters.Add(New SqlParameter("@sNotransaksiHis", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, _
                                0, 0, "", DataRowVersion.Proposed, _noTransaksi))

                .Transaction = _trans
                .ExecuteNonQuery()
            End With

            _trans.Commit()

        Catch ex As Exception
            ' The error is published and rethrown, so the caller learns when the posting did not
            ' commit.
            _trans.Rollback()
            ExceptionManager.Publish(ex)
            Throw
        Finally
            _trans.Dispose()
            _trans = Nothing
            _cnLog.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Posts return _noTransaksi: it updates the return's posting flag and then inserts its
    ''' history, and both commit or roll back together.
    ''' </summary>
    Private Sub postingReturPenjC()
        Dim _cnLog As New SqlConnection(HisConfiguration.ConnectionString)
        Dim _cmdCekLog As New SqlCommand
        Dim _no As Integer = 1

        Dim _sbLog As New StringBuilder
        Dim _sbSPLog As New StringBuilder
        Dim _cmdHist As New SqlCommand

        With _sbLog
            .Append("spfm_History_UpdateReturPenjCPosting")
        End With

        With _sbSPLog
            .Append("spfm_History_ReturPenjC_InsertHistory")
        End With

        With _cmdCekLog
            .CommandText = _sbLog.ToString
            .CommandType = CommandType.StoredProcedure
            .Connection = _cnLog

            .Parameters.Add(New SqlParameter("@snoretur", SqlDbType.Char, 15, ParameterDirection.Input, False, _
                                           0, 0, "", DataRowVersion.Proposed, _noTransaksi))
        End With

        With _cmdHist
            .CommandText = _sbSPLog.ToString
            .CommandType = CommandType.StoredProcedure
            .Connection = _cnLog

            .Parameters.Add(New SqlParameter("@snoretur", SqlDbType.Char, 15, ParameterDirection.Input, False, _
                                            0, 0, "", DataRowVersion.Proposed, _noTransaksi))
        End With

        With New SqlCommand
            .CommandText = "spfm_History_SelectDtReturPenjC"
            .CommandType = CommandType.StoredProcedure
            .Connection = _cnLog

            .Parameters.Add(New SqlParameter("@snoTransaksi", SqlDbType.NVarChar, 15, ParameterDirection.Input, False, _
                                            0, 0, "", DataRowVersion.Proposed, _noTransaksi))

        End With

        _cnLog.Open()

        Dim _trans As SqlTransaction = _cnLog.BeginTransaction


        ' Both commands must join the transaction before they run, because they share the
        ' connection that now has a pending local transaction.
        _cmdCekLog.Transaction = _trans
        _cmdHist.Transaction = _trans

        Try
            _cmdCekLog.ExecuteNonQuery()

            _cmdHist.ExecuteNonQuery()

            _trans.Commit()
        Catch ex As Exception
            _trans.Rollback()
            ExceptionManager.Publish(ex)
            Throw
        Finally
            _trans.Dispose()
            _trans = Nothing
            _cnLog.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Posts one page of stock opname _nobukti. It inserts the history rows for page _Page at
    ''' warehouse _kdGudang and location _kdLokasi, then updates the posting flag for the same
    ''' document and page.
    ''' </summary>
    Private Sub postingStockOpnameCL()

        Dim _cnLog As New SqlConnection(HisConfiguration.ConnectionString)

        Dim _cmdCekLog As New SqlCommand
        Dim _cmdInpLog As New SqlCommand

        Dim _sbLog As New StringBuilder
        Dim _sbLogNot As New StringBuilder

        Dim _sbSPInp As New StringBuilder
        Dim _sbSPLog As New StringBuilder

        Dim _cmdHist As New SqlCommand

        With _sbLog
            .Append("spfm_History_UpdateStockOpnameCLPosting")
        End With

        With _sbSPInp
            .Append("spfm_History_StOpnameCLInsertHistory")
        End With

        With _sbSPLog
            .Append("spfm_History_SelectStOpnameCLNotPosted")
        End With

        ' These parameters use the name/value constructor, so their SQL types are inferred from
        ' the runtime types of the fields.
        With _cmdCekLog
            .CommandText = _sbLog.ToString
            .CommandType = CommandType.StoredProcedure
            .Connection = _cnLog
            .Parameters.Add(New SqlParameter("@nobukti", _nobukti))
            .Parameters.Add(New SqlParameter("@page", _Page))
        End With

        With _cmdHist
            .CommandText = _sbSPInp.ToString
            .CommandType = CommandType.StoredProcedure
            .Connection = _cnLog
            .Parameters.Add(New SqlParameter("@nobukti", _nobukti))
            .Parameters.Add(New SqlParameter("@page", _Page))
            .Parameters.Add(New SqlParameter("@kdgudang", _kdGudang))
            .Parameters.Add(New SqlParameter("@kdlokasi", _kdLokasi))
        End With

        _cnLog.Open()
        Dim _trans As SqlTransaction = _cnLog.BeginTransaction

        _cmdCekLog.Transaction = _trans
        _cmdInpLog.Transaction = _trans
        _cmdHist.Transaction = _trans

        ' The history insert runs before the flag update. Both are in one transaction, so a
        ' failure in either leaves neither change.
        Try
            _cmdHist.ExecuteNonQuery()
            _cmdCekLog.ExecuteNonQuery()

            _trans.Commit()
        Catch ex As Exception
            _trans.Rollback()
            ExceptionManager.Publish(ex)
            Throw
        Finally
            _trans.Dispose()
            _trans = Nothing
            _cnLog.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The *_Rekal wrappers run the writers on the caller's connection and transaction, so the
    ''' writes commit or roll back with the caller's work.
    ''' </summary>
    Public Sub writeTopmedisrj_Rekal(ByVal cn As SqlClient.SqlConnection, ByVal trans As SqlClient.SqlTransaction)
        writeTopmedisrj(cn, trans)
    End Sub

    Public Sub writeTopmedisri_Rekal(ByVal cn As SqlClient.SqlConnection, ByVal trans As SqlClient.SqlTransaction)
        writeToPnjMedisRI(cn, trans)
    End Sub

    Public Sub writeTopmedisrd_Rekal(ByVal cn As SqlClient.SqlConnection, ByVal trans As SqlClient.SqlTransaction)
        writeTopmedisrd(cn, trans)
    End Sub

    ''' <summary>
    ''' Calls the same writer as writeTopmedisri_Rekal.
    ''' </summary>
    Public Sub writeToRI_Rekal(ByVal cn As SqlClient.SqlConnection, ByVal trans As SqlClient.SqlTransaction)
        writeToPnjMedisRI(cn, trans)
    End Sub

    Public Sub writeTopmedisRi_ri_retur_Rekal(ByVal cn As SqlClient.SqlConnection, ByVal trans As SqlClient.SqlTransaction)
        writeToPnjRi_ri_retur(cn, trans)
    End Sub

    ''' <summary>
    ''' Rounds a positive value up to the next whole number: 2.3 gives Int 2, which differs from
    ''' 2.3, so the result is 3, while 4.0 stays 4. For zero or negative input the function exits
    ''' without assigning, so it returns the Double default of 0.
    ''' </summary>
    Private Function Bulat(ByVal nilai As Double) As Double
        If nilai > 0 Then
            If Int(nilai) = nilai Then
                Bulat = nilai
            Else
                Bulat = Int(nilai) + 1
            End If
        Else
            Exit Function
        End If
    End Function

#Region "New Function"
    ''' <summary>
    ''' Default indexed property, so instance("RI_") works. "RI_" uses code 404, "RD_" uses 402 and
    ''' any other value uses 403, each generated on _mainConnection for _tglTransaksi. Errors are
    ''' published and rethrown.
    ''' </summary>
    Default Public ReadOnly Property NewNoBuktiPnj(ByVal _modul As String) As SqlTypes.SqlString
        Get
            Dim fNoBukti As String = ""

            Try
                Select Case _modul
                    Case "RI_"
                        fNoBukti = DRAVANIX.Medinfras.Common.Helper.GenerateTransactionNo(_mainConnection, "404", _tglTransaksi)
                    Case "RD_"
                        fNoBukti = DRAVANIX.Medinfras.Common.Helper.GenerateTransactionNo(_mainConnection, "402", _tglTransaksi)
                    Case Else
                        fNoBukti = DRAVANIX.Medinfras.Common.Helper.GenerateTransactionNo(_mainConnection, "403", _tglTransaksi)
                End Select
            Catch ex As Exception
                ExceptionManager.Publish(ex)
                Throw
            End Try

            Return (fNoBukti)
        End Get
    End Property
    ''' <summary>
    ''' Takes the highest number stored for tglResep, adds 1 to its last four digits and prefixes
    ''' the yyMMdd of _tglTransaksi. For example, a maximum ending "0037" gives 38, and format
    ''' "0###" turns that into "0038". An empty maximum starts at "0001".
    ''' </summary>
    Public ReadOnly Property NewNoBuktiRi(ByVal tglResep As SqlTypes.SqlDateTime) As SqlTypes.SqlString
        Get
            Dim cmd As New SqlClient.SqlCommand
            Dim da As SqlClient.SqlDataAdapter
            Dim fNoBukti As String

            cmd.CommandText = "spri_hdtransaksi_maxnobuktibytgltrans"
            cmd.CommandType = CommandType.StoredProcedure
            Dim dtb As New DataTable("MaxNoBukti")

            da = New SqlClient.SqlDataAdapter(cmd)
            cmd.Connection = _mainConnection

            ' Opens _mainConnection itself, so the connection must be closed on entry. Errors,
            ' including a non-numeric tail in CInt, are published but not rethrown. In that case,
            ' or when no row comes back, the getter ends without a Return.
            Try
                cmd.Parameters.Add(New SqlParameter("@tgltrans", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, tglResep))
                _mainConnection.Open()

                da.Fill(dtb)

                If dtb.Rows.Count > 0 Then
                    Dim _strNoBukti As String = ProcessNull.GetString(dtb.Rows(0)("NoBuktiMax"))
                    If Len(Trim(_strNoBukti)) > 0 Then
                        fNoBukti = Format(_tglTransaksi.Value, "yyMMdd") & Format(CInt(Microsoft.VisualBasic.Right(_strNoBukti.Trim, 4)) + 1, "0###")
                    Else
                        fNoBukti = Format(_tglTransaksi.Value, "yyMMdd") & Format(1, "0###")
                    End If

                    Return New SqlTypes.SqlString(fNoBukti)
                End If

            Catch ex As Exception
                ExceptionManager.Publish(ex)

            Finally
                _mainConnection.Close()
                cmd.Dispose()
                da.Dispose()
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Generates the number with code 404 for the current clock time, DateTime.Now. It publishes
    ''' errors without rethrowing and closes _mainConnection afterwards.
    ''' </summary>
    Public ReadOnly Property NewNoBuktiPnjRi(ByVal tglResep As SqlTypes.SqlDateTime) As SqlTypes.SqlString
        Get
            Try
                Dim fNoBukti As String = DRAVANIX.Medinfras.Common.Helper.GenerateTransactionNo(_mainConnection, "404", DateTime.Now)

                Return (New SqlTypes.SqlString(fNoBukti))
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Follows the same max-plus-one scheme as NewNoBuktiRi, but reads the maximum from the RD
    ''' transaction header procedure.
    ''' </summary>
    Public ReadOnly Property NewNoBuktiPnjRd(ByVal tglResep As SqlTypes.SqlDateTime) As SqlTypes.SqlString
        Get
            Dim cmd As New SqlClient.SqlCommand
            Dim da As SqlClient.SqlDataAdapter
            Dim fNoBukti As String

            cmd.CommandText = "spmd_hdtransaksird_MaxNoBuktiByTglTrans"
            cmd.CommandType = CommandType.StoredProcedure
            Dim dtb As New DataTable("MaxNoBuktiRD")

            da = New SqlClient.SqlDataAdapter(cmd)
            cmd.Connection = _mainConnection

            Try
                cmd.Parameters.Add(New SqlParameter("@tgltrans", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, tglResep))
                _mainConnection.Open()

                da.Fill(dtb)

                If dtb.Rows.Count > 0 Then
                    Dim _strNoBukti As String = ProcessNull.GetString(dtb.Rows(0)("NoBuktiMax"))
                    If Len(Trim(_strNoBukti)) > 0 Then
                        fNoBukti = Format(_tglTransaksi.Value, "yyMMdd") & Format(CInt(Microsoft.VisualBasic.Right(_strNoBukti.Trim, 4)) + 1, "0###")
                    Else
                        fNoBukti = Format(_tglTransaksi.Value, "yyMMdd") & Format(1, "0###")
                    End If

                    Return New SqlTypes.SqlString(fNoBukti)
                End If

            Catch ex As Exception
                ExceptionManager.Publish(ex)

            Finally
                _mainConnection.Close()
                cmd.Dispose()
                da.Dispose()
            End Try
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Plain accessors that store the given value with no validation.
    ''' </summary>
    Public Property NobuktiRj() As SqlTypes.SqlString
        Get
            Return _NobuktiRJ
        End Get
        Set(ByVal value As SqlTypes.SqlString)
            _NobuktiRJ = value
        End Set
    End Property
    Public Property NobuktiRd() As SqlTypes.SqlString
        Get
            Return _NobuktiRd
        End Get
        Set(ByVal value As SqlTypes.SqlString)
            _NobuktiRd = value
        End Set
    End Property
End Class
End Namespace
