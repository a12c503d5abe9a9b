' Stores and edits the detail lines of a return document through stored procedures, either one
' line at a time from this instance's fields or many lines at once from a DataTable. Each instance
' holds one line in SqlTypes fields that the properties fill. The single-line commands send those
' fields over the shared _mainConnection, which each call opens and then closes in Finally.
' Update, Delete and SelectOne find a line by _nobukti plus _counter, while Insert sends no
' counter. UpdateRekal uses its own connection and transaction and reads the History region
' fields, so those must be set before it runs. Most failures are published through
' ExceptionManager and come back as False or Nothing, not as exceptions.
Option Strict Off
Option Explicit On

Imports DRAVANIX.Common
Imports System.Text
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports DRAVANIX.SystemFrameWork
Namespace BussinessRules
Public Class returResepRiDT
    Inherits BRInteractionBase

    ''' <summary>
    ''' Fields that are never set keep their SqlType Null default, and the commands send them to the
    ''' procedures as database NULL. Most property setters refuse Null, so a field usually cannot be
    ''' set back to Null once it has a value.
    ''' </summary>
    Private _nobukti As SqlString
    Private _kdbarang As SqlString
    Private _satuan As SqlString
    Private _buktirsp As SqlString
    Private _kemasR As SqlString
    Private _kemasO As SqlString
    Private _kduangR As SqlString
    ''' <summary>
    ''' Together with _nobukti, this value picks out one line. Insert does not send it and does not
    ''' read it back, so after Insert this field is unchanged. SelectOne does load it.
    ''' </summary>
    Private _counter As SqlGuid
    Private _qtysatuan As SqlDouble
    Private _qtykemasR As SqlDouble
    Private _qtykemasO As SqlDouble
    Private _embalaceR As SqlDouble
    Private _embalaceO As SqlDouble
    Private _uangR As SqlDouble
    Private _diskonpc As SqlDouble
    Private _diskonrp As SqlDouble
    Private _hargajual As SqlMoney
    Private _jumlah As SqlMoney
    Private _selisih As SqlMoney
    Private _expired As SqlDateTime
    Private _posting As SqlBoolean
    Private _Ex As Exception

    Public Sub New()
    End Sub

    ''' <summary>
    ''' UpdateRekal builds its own SqlConnection from this ConnectionString, while the other data
    ''' methods all use _mainConnection.
    ''' </summary>
    Public Sub New(ByVal strConnectionString As String)
        MyBase.ConnectionString = strConnectionString
    End Sub

    ''' <summary>
    ''' Writes this instance as a new line. It returns True only when ExecuteNonQuery finishes. Any
    ''' exception, including one from Open, is published and the method returns False.
    ''' </summary>
    Public Overrides Function Insert() As Boolean
        Dim _result As Boolean = 0
        Dim cmd As New SqlCommand()

        cmd.CommandText = "spfm_ReturResepRiDt_Insert"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = _mainConnection

        Try
            ' Each parameter passes its SqlType field directly, with no conversion. Char sizes are
            ' 15, 10 or 5 depending on the column, and Float parameters use precision 38.
            cmd.Parameters.Add(New SqlParameter("@snobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))
            cmd.Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdbarang))
            cmd.Parameters.Add(New SqlParameter("@fqtysatuan", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtysatuan))
            cmd.Parameters.Add(New SqlParameter("@ssatuan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _satuan))
            ' Money parameters use precision 19 and scale 4, so the SqlMoney fields go out as they
            ' are.
            cmd.Parameters.Add(New SqlParameter("@curhargajual", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargajual))
            cmd.Parameters.Add(New SqlParameter("@curselisih", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _selisih))
            cmd.Parameters.Add(New SqlParameter("@fdiskonpc", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _diskonpc))
            cmd.Parameters.Add(New SqlParameter("@fdiskonrp", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _diskonrp))
            cmd.Parameters.Add(New SqlParameter("@daexpired", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _expired))
            cmd.Parameters.Add(New SqlParameter("@sbuktirsp", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _buktirsp))
            cmd.Parameters.Add(New SqlParameter("@bposting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _posting))
            cmd.Parameters.Add(New SqlParameter("@fqtykemasr", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtykemasR))
            cmd.Parameters.Add(New SqlParameter("@fembalacer", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _embalaceR))
            cmd.Parameters.Add(New SqlParameter("@skemasr", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kemasR))
            cmd.Parameters.Add(New SqlParameter("@fqtykemaso", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtykemasO))
            cmd.Parameters.Add(New SqlParameter("@fembalaceo", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _embalaceO))
            cmd.Parameters.Add(New SqlParameter("@skemaso", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kemasO))
            cmd.Parameters.Add(New SqlParameter("@fuangr", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _uangR))
            cmd.Parameters.Add(New SqlParameter("@skduangr", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kduangR))
            cmd.Parameters.Add(New SqlParameter("@curjumlah", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _jumlah))
            ' The connection is opened only after the parameter list is built. Finally closes it
            ' on success and on failure, so the connection is not left open between calls.
            _mainConnection.Open()
            cmd.ExecuteNonQuery()
            _result = True
        Catch ex As Exception
            ' Manage Exception '
            ExceptionManager.Publish(ex)
        Finally
            ' Close also runs when Open failed, and closing a connection that is not open has no
            ' effect.
            _mainConnection.Close()
            cmd.Dispose()
        End Try

        Return _result
    End Function

    Public Overrides Function Update() As Boolean
        Dim _result As Boolean = 0
        Dim cmd As New SqlCommand()

        cmd.CommandText = "spfm_ReturResepRiDt_Update"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = _mainConnection

        Try
            cmd.Parameters.Add(New SqlParameter("@snobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))
            ' If _counter is still Null, the procedure gets NULL as the second key.
            cmd.Parameters.Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))
            cmd.Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdbarang))
            cmd.Parameters.Add(New SqlParameter("@fqtysatuan", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtysatuan))
            cmd.Parameters.Add(New SqlParameter("@ssatuan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _satuan))
            cmd.Parameters.Add(New SqlParameter("@curhargajual", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargajual))
            cmd.Parameters.Add(New SqlParameter("@curselisih", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _selisih))
            cmd.Parameters.Add(New SqlParameter("@fdiskonpc", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _diskonpc))
            cmd.Parameters.Add(New SqlParameter("@fdiskonrp", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _diskonrp))
            cmd.Parameters.Add(New SqlParameter("@daexpired", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _expired))
            cmd.Parameters.Add(New SqlParameter("@sbuktirsp", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _buktirsp))
            cmd.Parameters.Add(New SqlParameter("@bposting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _posting))
            cmd.Parameters.Add(New SqlParameter("@fqtykemasr", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtykemasR))
            cmd.Parameters.Add(New SqlParameter("@fembalacer", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _embalaceR))
            cmd.Parameters.Add(New SqlParameter("@skemasr", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kemasR))
            cmd.Parameters.Add(New SqlParameter("@fqtykemaso", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtykemasO))
            cmd.Parameters.Add(New SqlParameter("@fembalaceo", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _embalaceO))
            cmd.Parameters.Add(New SqlParameter("@skemaso", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kemasO))
            cmd.Parameters.Add(New SqlParameter("@fuangr", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _uangR))
            cmd.Parameters.Add(New SqlParameter("@skduangr", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kduangR))
            cmd.Parameters.Add(New SqlParameter("@curjumlah", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _jumlah))
            _mainConnection.Open()
            cmd.ExecuteNonQuery()
            _result = True
        Catch ex As Exception
            ' Manage Exception '
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmd.Dispose()
        End Try

        Return _result
    End Function

    ''' <summary>
    ''' Recalculates the price figures of many lines in one transaction. Each row of detilRow is
    ''' sent to the rekal procedure, and then the dttransaksi rows tied to this instance's _nobukti
    ''' are deleted. Everything commits together or rolls back together. On failure the exception is
    ''' published and the function falls off the end, returning its default False.
    ''' </summary>
    Public Function UpdateRekal(ByVal detilRow As DataTable) As Boolean
        ' A missing or empty table returns False before any connection opens, and in these two
        ' cases the table is not disposed.
        If detilRow Is Nothing Then Return False
        If detilRow.Rows.Count = 0 Then Return False

        Dim _result As Boolean = 0
        ' This is a separate connection, not _mainConnection, so this transaction does not involve
        ' the single-line methods.
        Dim _conn As New SqlConnection(ConnectionString)
        Dim da As SqlDataAdapter
        Dim tranSql As SqlTransaction

        ' The StringBuilders hold only procedure names, so ToString returns the plain name each
        ' time a command is built.
        Dim cmd1 As New StringBuilder
        With cmd1
            .Append("spfm_ReturResepRiDT_UpdateRekal")
        End With

        Dim cmdDeleteDtTransaksi As New StringBuilder
        With cmdDeleteDtTransaksi
            .Append("spmd_dttransaksi_DeleteByNoResep")
        End With

        ' Open sits outside the Try. If it fails, the exception reaches the caller unpublished,
        ' and neither the rollback nor the Finally cleanup runs.
        _conn.Open()
        Try
            ' Every command below must be given this transaction, because ADO.NET rejects a
            ' command run on a connection that has an open transaction unless the command carries
            ' it.
            tranSql = _conn.BeginTransaction

            Dim cmdToSave As SqlCommand
            Dim _nobuktiDetil As String
            Dim _counter As Guid
            Dim _harga, _selisih, _diskon, _diskonrp, _jumlah As Decimal
            Dim tblDetil As DataTable = detilRow
            Dim i As Integer
            '-------- Save Detil -----------------------
            For i = 0 To tblDetil.Rows.Count - 1
                ' A new command for each row keeps parameters from piling up across iterations,
                ' and each command is enlisted in tranSql.
                cmdToSave = New SqlCommand
                With cmdToSave
                    .CommandText = cmd1.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = _conn
                    .Transaction = tranSql
                End With
                With tblDetil
                    ' Each row must have the columns nobukti, counter, harga, selisih, diskonpc,
                    ' diskon and jumlah. A missing column throws and rolls back the rows already
                    ' sent. Note that the diskon column feeds @fdiskonrp.
                    _nobuktiDetil = .Rows(i).Item("nobukti")
                    _counter = IIf(.Rows(i).Item("counter") Is Nothing, Guid.Empty, .Rows(i).Item("counter"))
                    ' With Option Strict Off, these Object-to-Decimal assignments convert at run
                    ' time. A DBNull in any of these columns raises InvalidCastException, which
                    ' rolls back the whole batch.
                    _harga = .Rows(i).Item("harga")
                    _selisih = .Rows(i).Item("selisih")
                    _diskon = .Rows(i).Item("diskonpc")
                    _diskonrp = .Rows(i).Item("diskon")
                    _jumlah = .Rows(i).Item("jumlah")
                End With
                With cmdToSave.Parameters
                    .Add(New SqlParameter("@snobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobuktiDetil))
                    .Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))
                    ' The amounts go out as Float, even under cur-prefixed names: each Decimal is
                    ' turned into a Double first. For example, a harga of 12500.25 is sent as the
                    ' double 12500.25.
                    .Add(New SqlParameter("@curhargajual", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, CDbl(_harga)))
                    .Add(New SqlParameter("@curselisih", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, CDbl(_selisih)))
                    .Add(New SqlParameter("@fdiskonpc", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, CDbl(_diskon)))
                    .Add(New SqlParameter("@fdiskonrp", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, CDbl(_diskonrp)))
                    .Add(New SqlParameter("@curjumlah", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, CDbl(_jumlah)))
                End With
                ' Rows run in table order. If row 3 fails, rows 0 to 2 have been sent but not
                ' committed, and the Catch undoes them.
                cmdToSave.ExecuteNonQuery()
            Next
            '-- delete dt transaksi
            Dim cmdDelete As New SqlCommand
            With cmdDelete
                .CommandText = cmdDeleteDtTransaksi.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = _conn
                .Transaction = tranSql
            End With
            With cmdDelete.Parameters
                ' The key is this instance's _nobukti, not the nobukti values in the rows, so
                ' Nobukti must be set before the call.
                .Add(New SqlParameter("@noresep", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, Me._nobukti))
            End With
            cmdDelete.ExecuteNonQuery()

            ' The History object is filled from _nobukti and the History region fields. Calling
            ' .Value on any of them while it is still Null throws SqlNullValueException, which
            ' rolls back everything above. So Nobukti, noReg, tglTrans, usrUpdate, kdRuang,
            ' kdKelas, kdDokter and kdCharge must all be set first.
            Dim _history As New History
            With _history
                .noTransaksi = _nobukti.Value.Trim
                .nomorRegistrasi = _noreg.Value.Trim
                .tglTransaksi = _tgltrans.Value
                .JamTransaksi = "12:00"
                .updater = _usrupdate.Value.Trim
                .kdruang = _kdruang.Value.Trim
                .kdkelas = _kdkelas.Value.Trim
                .KdDokter = _kddokter.Value.Trim
                .kdcharge = _kdcharge.Value.Trim
            End With
            _history.Dispose()
            _history = Nothing
            ' Commit is reached only after every row and the delete have succeeded. Return True
            ' inside the Try still runs the Finally.
            tranSql.Commit()
            Return True
        Catch ex As Exception
            ' Rollback undoes both the per-row updates and the dttransaksi delete.
            tranSql.Rollback()
            ExceptionManager.Publish(ex)
        Finally
            ' The caller's table is disposed on every path that reaches the Try, whether it
            ' succeeds or fails, so the caller should not reuse it. Setting detilRow to Nothing
            ' only clears this method's ByVal copy of the reference.
            If Not detilRow Is Nothing Then
                detilRow.Dispose()
            End If
            detilRow = Nothing

            ' The state check makes sure the connection is closed only if it is open, and then it
            ' is disposed.
            If _conn Is Nothing = False Then
                If _conn.State = ConnectionState.Open Then
                    _conn.Close()
                End If
            End If
            _conn.Dispose()
            _conn = Nothing

        End Try
    End Function
    ''' <summary>
    ''' Removes the single line found by _nobukti and _counter. As with Update, True means only that
    ''' the procedure ran without error.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        Dim _result As Boolean = 0
        Dim cmd As New SqlCommand()

        cmd.CommandText = "spfm_ReturResepRiDt_Delete"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = _mainConnection

        Try
            cmd.Parameters.Add(New SqlParameter("@snobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))
            cmd.Parameters.Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))
            _mainConnection.Open()
            cmd.ExecuteNonQuery()
            _result = True
        Catch ex As Exception
            ' Manage Exception '
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmd.Dispose()
        End Try

        Return _result
    End Function

    ''' <summary>
    ''' Removes all lines of the document by _nobukti alone and ignores _counter. It uses the same
    ''' open, close and False-on-error pattern as Insert.
    ''' </summary>
    Public Function DeleteByNoBukti() As Boolean
        Dim _result As Boolean = 0
        Dim cmd As New SqlCommand()

        cmd.CommandText = "spfm_ReturResepRiDt_DeleteByNoBukti"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = _mainConnection

        Try
            cmd.Parameters.Add(New SqlParameter("@snobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))
            _mainConnection.Open()
            cmd.ExecuteNonQuery()
            _result = True
        Catch ex As Exception
            ' Manage Exception '
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmd.Dispose()
        End Try

        Return _result
    End Function

    ''' <summary>
    ''' Returns all lines for _nobukti in a table named fm_dtreturrspri. On error it publishes the
    ''' exception and returns Nothing, so callers must check for Nothing as well as for zero rows.
    ''' </summary>
    Public Function SelectByNoBukti() As DataTable
        Dim cmd As New SqlCommand()
        Dim da As SqlDataAdapter

        cmd.CommandText = "spfm_ReturResepRiDt_SelectByNoBukti"
        cmd.CommandType = CommandType.StoredProcedure

        Dim dt As New DataTable("fm_dtreturrspri")
        ' The adapter holds the command object itself, so setting Connection on the next line is
        ' still seen by Fill.
        da = New SqlDataAdapter(cmd)
        cmd.Connection = _mainConnection

        Try
            cmd.Parameters.Add(New SqlParameter("@snobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))
            _mainConnection.Open()
            da.Fill(dt)
            ' Returning inside the Try still runs the Finally, which closes the connection after
            ' Fill has already loaded the rows.
            Return dt
        Catch ex As Exception
            ' Manage Exception '
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmd.Dispose()
            da.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Works like SelectByNoBukti but without a key: it returns every line from the procedure, or
    ''' Nothing on error.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable
        Dim cmd As New SqlCommand()
        Dim da As SqlDataAdapter

        cmd.CommandText = "spfm_ReturResepRiDt_SelectAll"
        cmd.CommandType = CommandType.StoredProcedure

        Dim dt As New DataTable("fm_dtreturrspri")
        da = New SqlDataAdapter(cmd)
        cmd.Connection = _mainConnection

        Try
            _mainConnection.Open()
            da.Fill(dt)
            Return dt
        Catch ex As Exception
            ' Manage Exception '
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmd.Dispose()
            da.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Loads the row of the current Nobukti and Counter into the fields. Returns the table, empty
    ''' when no row matches, or Nothing when an error was published.
    ''' </summary>
    Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        Dim table As DataTable = ExecuteTable("spfm_ReturResepRiDt_SelectOne", _
            New SqlParameter("@snobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti), _
            New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))
        ' Only the first row is copied, and only its non-null columns. A DBNull column leaves that
        ' field's earlier value in place, so reusing one instance for several lines can carry
        ' values over from the previous line.
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            With table.Rows(0)
                If Not IsDBNull(.Item("nobukti")) Then _nobukti = CStr(.Item("nobukti"))
                If Not IsDBNull(.Item("kdbarang")) Then _kdbarang = CStr(.Item("kdbarang"))
                If Not IsDBNull(.Item("qtysatuan")) Then _qtysatuan = CDbl(.Item("qtysatuan"))
                If Not IsDBNull(.Item("satuan")) Then _satuan = CStr(.Item("satuan"))
                ' hargajual, selisih and jumlah convert through Decimal into SqlMoney, and the
                ' float columns convert through CDbl into SqlDouble.
                If Not IsDBNull(.Item("hargajual")) Then _hargajual = CDec(.Item("hargajual"))
                If Not IsDBNull(.Item("selisih")) Then _selisih = CDec(.Item("selisih"))
                If Not IsDBNull(.Item("diskonpc")) Then _diskonpc = CDbl(.Item("diskonpc"))
                If Not IsDBNull(.Item("diskonrp")) Then _diskonrp = CDbl(.Item("diskonrp"))
                If Not IsDBNull(.Item("expired")) Then _expired = CDate(.Item("expired"))
                If Not IsDBNull(.Item("buktirsp")) Then _buktirsp = CStr(.Item("buktirsp"))
                If Not IsDBNull(.Item("posting")) Then _posting = CBool(.Item("posting"))
                If Not IsDBNull(.Item("qtykemasr")) Then _qtykemasR = CDbl(.Item("qtykemasr"))
                If Not IsDBNull(.Item("embalacer")) Then _embalaceR = CDbl(.Item("embalacer"))
                If Not IsDBNull(.Item("kemasr")) Then _kemasR = CStr(.Item("kemasr"))
                If Not IsDBNull(.Item("qtykemaso")) Then _qtykemasO = CDbl(.Item("qtykemaso"))
                If Not IsDBNull(.Item("embalaceo")) Then _embalaceO = CDbl(.Item("embalaceo"))
                If Not IsDBNull(.Item("kemaso")) Then _kemasO = CStr(.Item("kemaso"))
                If Not IsDBNull(.Item("uangr")) Then _uangR = CDbl(.Item("uangr"))
                If Not IsDBNull(.Item("kduangr")) Then _kduangR = CStr(.Item("kduangr"))
                If Not IsDBNull(.Item("jumlah")) Then _jumlah = CDec(.Item("jumlah"))
                ' Counter is read back too, so a following Update or Delete targets the row that
                ' was just loaded.
                If Not IsDBNull(.Item("counter")) Then _counter = CType(.Item("counter"), Guid)
            End With
        End If
        Return table
    End Function

    ''' <summary>
    ''' Most setters throw ArgumentOutOfRangeException when given Null. Only Counter, Expired and
    ''' Posting have no such check, so they are the only fields here that a caller can set back to
    ''' Null.
    ''' </summary>
    Public Property Nobukti() As SqlString
        Get
            Return _nobukti
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Nobukti", "Nobukti can't be NULL")
            Else
                _nobukti = Value
            End If
        End Set
    End Property

    Public Property Counter() As SqlGuid
        Get
            Return _counter
        End Get
        Set(ByVal Value As SqlGuid)
            _counter = Value
        End Set
    End Property

    Public Property Kdbarang() As SqlString
        Get
            Return _kdbarang
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Kdbarang", "Kdbarang can't be NULL")
            Else
                _kdbarang = Value
            End If
        End Set
    End Property

    Public Property Satuan() As SqlString
        Get
            Return _satuan
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Satuan", "Satuan can't be NULL")
            Else
                _satuan = Value
            End If
        End Set
    End Property

    Public Property QtySatuan() As SqlDouble
        Get
            Return _qtysatuan
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("QtySatuan", "QtySatuan can't be NULL")
            Else
                _qtysatuan = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' HargaJual, Selisih, DiskonPc, DiskonRp and Jumlah are used by Insert and Update. UpdateRekal
    ''' does not read these fields; it takes the same figures from its table rows.
    ''' </summary>
    Public Property HargaJual() As SqlMoney
        Get
            Return _hargajual
        End Get
        Set(ByVal Value As SqlMoney)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("HargaJual", "HargaJual can't be NULL")
            Else
                _hargajual = Value
            End If
        End Set
    End Property

    Public Property Selisih() As SqlMoney
        Get
            Return _selisih
        End Get
        Set(ByVal Value As SqlMoney)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Selisih", "Selisih can't be NULL")
            Else
                _selisih = Value
            End If
        End Set
    End Property

    Public Property DiskonPc() As SqlDouble
        Get
            Return _diskonpc
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("DiskonPc", "DiskonPc can't be NULL")
            Else
                _diskonpc = Value
            End If
        End Set
    End Property

    Public Property DiskonRp() As SqlDouble
        Get
            Return _diskonrp
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("DiskonRp", "DiskonRp can't be NULL")
            Else
                _diskonrp = Value
            End If
        End Set
    End Property

    Public Property Expired() As SqlDateTime
        Get
            Return _expired
        End Get
        Set(ByVal Value As SqlDateTime)
            _expired = Value
        End Set
    End Property

    Public Property BuktiRsp() As SqlString
        Get
            Return _buktirsp
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("BuktiRsp", "BuktiRsp can't be NULL")
            Else
                _buktirsp = Value
            End If
        End Set
    End Property

    Public Property Posting() As SqlBoolean
        Get
            Return _posting
        End Get
        Set(ByVal Value As SqlBoolean)
            _posting = Value
        End Set
    End Property

    Public Property QtyKemasR() As SqlDouble
        Get
            Return _qtykemasR
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("QtyKemasR", "QtyKemasR can't be NULL")
            Else
                _qtykemasR = Value
            End If
        End Set
    End Property

    Public Property EmbalaceR() As SqlDouble
        Get
            Return _embalaceR
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("EmbalaceR", "EmbalaceR can't be NULL")
            Else
                _embalaceR = Value
            End If
        End Set
    End Property

    Public Property KemasR() As SqlString
        Get
            Return _kemasR
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("KemasR", "KemasR can't be NULL")
            Else
                _kemasR = Value
            End If
        End Set
    End Property

    Public Property QtyKemasO() As SqlDouble
        Get
            Return _qtykemasO
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("QtyKemasO", "QtyKemasO can't be NULL")
            Else
                _qtykemasO = Value
            End If
        End Set
    End Property

    Public Property EmbalaceO() As SqlDouble
        Get
            Return _embalaceO
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("EmbalaceO", "EmbalaceO can't be NULL")
            Else
                _embalaceO = Value
            End If
        End Set
    End Property

    Public Property KemasO() As SqlString
        Get
            Return _kemasO
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("KemasO", "KemasO can't be NULL")
            Else
                _kemasO = Value
            End If
        End Set
    End Property

    Public Property UangR() As SqlDouble
        Get
            Return _uangR
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("UangR", "UangR can't be NULL")
            Else
                _uangR = Value
            End If
        End Set
    End Property

    Public Property KdUangR() As SqlString
        Get
            Return _kduangR
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("KdUangR", "KdUangR can't be NULL")
            Else
                _kduangR = Value
            End If
        End Set
    End Property

    Public Property Jumlah() As SqlMoney
        Get
            Return _jumlah
        End Get
        Set(ByVal Value As SqlMoney)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Jumlah", "Jumlah can't be NULL")
            Else
                _jumlah = Value
            End If
        End Set
    End Property


    ''' <summary>
    ''' Saves the prescription lines in <paramref name="rows"/> as lines of return
    ''' <paramref name="nobukti"/>, all in one transaction.
    ''' </summary>
    Public Function InsertSalinRetur(ByVal rows As DataTable, ByVal tgl As Date, ByVal user As String, ByVal nobukti As String) As Boolean
        ' The lines go under the return line's own columns, as Insert writes them: the copy
        ' grid's qty, harga and noresep are qtysatuan, hargajual and buktirsp here.
        Dim lines As DataTable = rows.Copy()
        ' The renaming is done on a copy, so the caller's table keeps its own column names. rows
        ' must not be Nothing and must have qty, harga and noresep columns. Otherwise Copy or the
        ' rename throws, and since this method has no Try, the exception reaches the caller
        ' unpublished.
        lines.Columns("qty").ColumnName = "qtysatuan"
        lines.Columns("harga").ColumnName = "hargajual"
        lines.Columns("noresep").ColumnName = "buktirsp"
        ' The renamed copy is passed along with three parameters shared by every row: the target
        ' nobukti, tgl as @lupdate1 and user as @updater.
        Return ExecuteEachRow("spfm_ReturResepRiDt_InsertSalinRetur", lines, New SqlParameter("@nobukti", nobukti), New SqlParameter("@lupdate1", tgl), New SqlParameter("@updater", user))
    End Function

#Region " History "
    ''' <summary>
    ''' These fields are read only by UpdateRekal, to fill its History object. Insert, Update and
    ''' Delete never send them.
    ''' </summary>
    Private _noreg As SqlString
    Private _kddokter As SqlString
    Private _kdruang As SqlString
    Private _kdkelas As SqlString
    Private _kdcharge As SqlString
    Private _usrupdate As SqlString
    Private _tgltrans As SqlDateTime

    ''' <summary>
    ''' Like every setter in this region, it rejects Null, so once set these values can be replaced
    ''' but not cleared.
    ''' </summary>
    Public Property noReg() As SqlString
        Get
            Return _noreg
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("noReg", "noReg can't be NULL")
            Else
                _noreg = Value
            End If
        End Set
    End Property

    Public Property kdDokter() As SqlString
        Get
            Return _kddokter
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("kdDokter", "kdDokter can't be NULL")
            Else
                _kddokter = Value
            End If
        End Set
    End Property

    Public Property kdRuang() As SqlString
        Get
            Return _kdruang
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("kdRuang", "kdRuang can't be NULL")
            Else
                _kdruang = Value
            End If
        End Set
    End Property

    Public Property kdKelas() As SqlString
        Get
            Return _kdkelas
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("kdKelas", "kdKelas can't be NULL")
            Else
                _kdkelas = Value
            End If
        End Set
    End Property

    Public Property kdCharge() As SqlString
        Get
            Return _kdcharge
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("kdCharge", "kdCharge can't be NULL")
            Else
                _kdcharge = Value
            End If
        End Set
    End Property

    Public Property usrUpdate() As SqlString
        Get
            Return _usrupdate
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("usrUpdate", "usrUpdate can't be NULL")
            Else
                _usrupdate = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' UpdateRekal uses this value as the History transaction date. JamTransaksi does not come from
    ''' its time part; UpdateRekal always sets it to 12:00.
    ''' </summary>
    Public Property tglTrans() As SqlDateTime
        Get
            Return _tgltrans
        End Get
        Set(ByVal Value As SqlDateTime)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("tglTrans", "tglTrans can't be NULL")
            Else
                _tgltrans = Value
            End If
        End Set
    End Property

#End Region

End Class
End Namespace
