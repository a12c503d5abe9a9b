' Maps one detail line of a nominta to stored procedures by holding its fields in private members.
' Callers set those fields through the properties, or load them with SelectOne, and then call a
' command method that passes the fields as parameters over the inherited _mainConnection.
' Single-row methods need nominta set, and Update, Delete and SelectOne also need Counter. The
' batch methods read a DataTable instead and overwrite or bypass the fields. Most failures are
' published through ExceptionManager and show up as a False or Nothing result, but
' Update_TblTempPP keeps the exception in _Ex.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Text
Imports DRAVANIX.Common

Namespace BussinessRules
''' <summary>
''' An instance holds one line's state at a time, so each batch call leaves behind the values of the
''' last row it processed.
''' </summary>
Public Class permintaanDT
    Inherits BRInteractionBase
    Private _deactivate As SqlBoolean
    Private _approval As SqlBoolean
    ''' <summary>
    ''' _nmsupplier is reached only through the Supplier property, and none of the commands here
    ''' send it; _KdGudang is read only by the two SelectByKdGudang methods.
    ''' </summary>
    Private _nominta, _kdbarang, _satuan, _kdsupplier, _nmsupplier, _KdGudang, _usrupdate As SqlString
    ''' <summary>
    ''' _qtyproses is sent only by UpdateQtyProses, and no command here reads _qtysisa.
    ''' </summary>
    Private _diskonpc, _qtyminta, _qtyproses, _qtysisa, _faktor As SqlDouble
    Private _harga As SqlMoney
    ''' <summary>
    ''' Together with _nominta, this identifies a row for Update, Delete and SelectOne; Insert does
    ''' not send it, so the value a new row gets has to be read back, for example with SelectOne or
    ''' SelectByNoMinta.
    ''' </summary>
    Private _counter As SqlGuid
    ''' <summary>
    ''' Receives the exception caught by Update_TblTempPP, which does not publish it; nothing else
    ''' in this class sets it.
    ''' </summary>
    Private _Ex As Exception

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal strConnectionString As String)
        ' The base class's parameterless constructor runs implicitly before the connection string
        ' is assigned.
        ConnectionString = strConnectionString
    End Sub
    ''' <summary>
    ''' Sends every editable field except Counter; if a field was never set, its SqlType default,
    ''' which is Null, is passed as a database null.
    ''' </summary>
    Public Overrides Function Insert() As Boolean
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_PermintaanDt_Insert"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute.Connection = Me._mainConnection
        Try
            cmdToExecute.Parameters.Add("@nominta", Me._nominta)
            cmdToExecute.Parameters.Add("@kdsupplier", Me._kdsupplier)
            cmdToExecute.Parameters.Add("@kdbarang", Me._kdbarang)
            cmdToExecute.Parameters.Add("@satuan", Me._satuan)
            cmdToExecute.Parameters.Add("@faktor", Me._faktor)
            cmdToExecute.Parameters.Add("@harga", Me._harga)
            cmdToExecute.Parameters.Add("@qtyminta", Me._qtyminta)
            cmdToExecute.Parameters.Add("@diskonpc", Me._diskonpc)
            cmdToExecute.Parameters.Add("@deactivate", Me._deactivate)
            cmdToExecute.Parameters.Add("@approval", Me._approval)
            cmdToExecute.Parameters.Add("@usrupdate", Me._usrupdate)

            'open connection.
            Me._mainConnection.Open()

            'execute query.
            cmdToExecute.ExecuteNonQuery()
            ' Reached only when ExecuteNonQuery does not throw; after an exception is published,
            ' control falls out of the function and it returns the Boolean default, False.
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            ' Runs on both the success and the failure path, so _mainConnection is closed again
            ' before the next method on this instance opens it.
            Me._mainConnection.Close()
            cmdToExecute.Dispose()
        End Try
    End Function
    Public Overrides Function Update() As Boolean
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_PermintaanDt_Update"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute.Connection = Me._mainConnection
        Try
            cmdToExecute.Parameters.Add("@nominta", Me._nominta)
            cmdToExecute.Parameters.Add("@kdsupplier", Me._kdsupplier)
            cmdToExecute.Parameters.Add("@guidcounter", Me._counter)
            cmdToExecute.Parameters.Add("@kdbarang", Me._kdbarang)
            cmdToExecute.Parameters.Add("@satuan", Me._satuan)
            cmdToExecute.Parameters.Add("@faktor", Me._faktor)
            cmdToExecute.Parameters.Add("@harga", Me._harga)
            cmdToExecute.Parameters.Add("@qtyminta", Me._qtyminta)
            cmdToExecute.Parameters.Add("@diskonpc", Me._diskonpc)
            cmdToExecute.Parameters.Add("@deactivate", Me._deactivate)
            cmdToExecute.Parameters.Add("@approval", Me._approval)
            cmdToExecute.Parameters.Add("@usrupdate", Me._usrupdate)
            'open connection.
            Me._mainConnection.Open()

            'execute query.
            cmdToExecute.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            Me._mainConnection.Close()
            cmdToExecute.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Removes the single line keyed by nominta and Counter; on failure it returns False like the
    ''' other commands.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_PermintaanDt_Delete"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute.Connection = Me._mainConnection
        Try
            cmdToExecute.Parameters.Add("@nominta", Me._nominta)
            cmdToExecute.Parameters.Add("@guidcounter", Me._counter)

            'open connection.
            Me._mainConnection.Open()

            'execute query.
            cmdToExecute.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            Me._mainConnection.Close()
            cmdToExecute.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Sends only nominta, so whatever the procedure does applies to all lines under that number
    ''' rather than one Counter.
    ''' </summary>
    Public Function DeleteByNoMinta() As Boolean
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_PermintaanDt_DeleteByNoMinta"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute.Connection = Me._mainConnection
        Try
            cmdToExecute.Parameters.Add("@nominta", Me._nominta)

            'open connection.
            Me._mainConnection.Open()

            'execute query.
            cmdToExecute.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            Me._mainConnection.Close()
            cmdToExecute.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Filters by both nominta and Kdbarang; returns the filled table, or Nothing when an error was
    ''' published, because the function then ends without a Return.
    ''' </summary>
    Public Function SelectByKdBarang() As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_PermintaanDt_SelectByKdBarang"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        ' The table name differs from the fm_dtminta used by the other selects, which matters to
        ' code that looks tables up by name.
        Dim result As DataTable = New DataTable("fm_dtpesan")
        Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
        cmdToExecute.Connection = Me._mainConnection
        Try
            cmdToExecute.Parameters.Add("@nominta", Me._nominta)
            cmdToExecute.Parameters.Add("@kdbarang", Me._kdbarang)
            'open connection.
            Me._mainConnection.Open()
            adapter.Fill(result)
            Return result
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            Me._mainConnection.Close()
            cmdToExecute.Dispose()
            adapter.Dispose()
        End Try
    End Function
    Public Function SelectByKdGudang(ByVal needAppr As Boolean) As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand
        ' False runs the procedure with the 2 suffix and True runs the one without it; both
        ' receive only @KdGudang.
        Select Case needAppr
            Case False
                cmdToExecute.CommandText = "spfm_PermintaanDt_SelectByKdGudang2"
            Case True
                cmdToExecute.CommandText = "spfm_PermintaanDt_SelectByKdGudang"
        End Select


        cmdToExecute.CommandType = CommandType.StoredProcedure
        Dim result As DataTable = New DataTable("fm_dtminta")
        Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
        cmdToExecute.Connection = Me._mainConnection
        Try
            cmdToExecute.Parameters.Add("@KdGudang", Me._KdGudang)
            'open connection.
            Me._mainConnection.Open()
            adapter.Fill(result)
            Return result
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            Me._mainConnection.Close()
            cmdToExecute.Dispose()
            adapter.Dispose()
        End Try
    End Function
    Public Function SelectByKdGudang_ForApproval() As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_PermintaanDt_SelectByKdGudang_ForApproval"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        Dim result As DataTable = New DataTable("fm_dtminta")
        Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
        cmdToExecute.Connection = Me._mainConnection
        Try
            cmdToExecute.Parameters.Add("@KdGudang", Me._KdGudang)
            'open connection.
            Me._mainConnection.Open()
            adapter.Fill(result)
            Return result
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            Me._mainConnection.Close()
            cmdToExecute.Dispose()
            adapter.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Takes no parameters, so none of the instance fields affect the result.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_PermintaanDt_SelectAll"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        Dim result As DataTable = New DataTable("fm_dtminta")
        Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
        cmdToExecute.Connection = Me._mainConnection
        Try
            'open connection.
            Me._mainConnection.Open()
            adapter.Fill(result)
            Return result
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            Me._mainConnection.Close()
            cmdToExecute.Dispose()
            adapter.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Loads the row of the current nominta and Counter into the fields. Returns the table, empty
    ''' when no row matches, or Nothing when an error was published.
    ''' </summary>
    Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        Dim table As DataTable = ExecuteTable("spfm_PermintaanDt_SelectOne", _
            New SqlParameter("@nominta", _nominta), _
            New SqlParameter("@guidcounter", _counter))
        ' A Nothing result (error) or an empty result leaves every field unchanged.
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            With table.Rows(0)
                ' The fields are written directly, not through the properties, so a NULL column
                ' skips the assignment instead of throwing, and the field keeps whatever value an
                ' earlier load or setter gave it.
                If Not IsDBNull(.Item("nominta")) Then _nominta = CStr(.Item("nominta"))
                If Not IsDBNull(.Item("kdsupplier")) Then _kdsupplier = CStr(.Item("kdsupplier"))
                If Not IsDBNull(.Item("kdbarang")) Then _kdbarang = CStr(.Item("kdbarang"))
                If Not IsDBNull(.Item("satuan")) Then _satuan = CStr(.Item("satuan"))
                If Not IsDBNull(.Item("faktor")) Then _faktor = CDbl(.Item("faktor"))
                If Not IsDBNull(.Item("harga")) Then _harga = CDec(.Item("harga"))
                If Not IsDBNull(.Item("qtyminta")) Then _qtyminta = CDbl(.Item("qtyminta"))
                If Not IsDBNull(.Item("diskonpc")) Then _diskonpc = CDbl(.Item("diskonpc"))
                If Not IsDBNull(.Item("deactivate")) Then _deactivate = CBool(.Item("deactivate"))
                If Not IsDBNull(.Item("approval")) Then _approval = CBool(.Item("approval"))
                If Not IsDBNull(.Item("usrupdate")) Then _usrupdate = CStr(.Item("usrupdate"))
                ' The column value is cast to Guid and then widened implicitly to SqlGuid, so
                ' Counter is refreshed from the loaded row as well.
                If Not IsDBNull(.Item("counter")) Then _counter = CType(.Item("counter"), Guid)
            End With
        End If
        Return table
    End Function

    ''' <summary>
    ''' Replaces the contents behind spfm_tblTempPP with the rows of detilRow, using its own
    ''' connection built from ConnectionString rather than _mainConnection, so it does not interfere
    ''' with the other methods' open/close cycle.
    ''' </summary>
    Public Function Update_TblTempPP(ByVal detilRow As DataTable) As Boolean
        Dim conn As SqlClient.SqlConnection = New SqlClient.SqlConnection(Me.ConnectionString)
        ' Null or empty input returns False before any connection is opened or any delete is run.
        If detilRow Is Nothing Then Return False
        If detilRow.Rows.Count = 0 Then Return False

        'setup sp for delete detil data
        Dim sbDeleteDetil As StringBuilder = New StringBuilder
        With sbDeleteDetil
            .Append("spfm_tblTempPP_Delete")
        End With

        'setup sp to insert detil data
        Dim sbInsertDetil As StringBuilder = New StringBuilder
        With sbInsertDetil
            .Append("spfm_tblTempPP_Insert")
        End With

        ' Open sits outside the Try, so a connection failure propagates to the caller instead of
        ' being stored in _Ex.
        conn.Open()

        'start transaction
        Dim transDetil As SqlClient.SqlTransaction

        'do while requirement meet
        Try
            'begin transaction for detil
            transDetil = conn.BeginTransaction

            'create instance for delete detil
            Dim cmdDeleteDetil As New SqlClient.SqlCommand

            'define command for delete detil data
            With cmdDeleteDetil
                .CommandText = sbDeleteDetil.ToString
                .CommandType = CommandType.StoredProcedure
                .Connection = conn
                .Transaction = transDetil

            End With

            'massive delete detil data
            With cmdDeleteDetil
                ' The delete procedure is called with no parameters and always before any insert,
                ' and inside the same transaction, so if an insert fails the rollback restores the
                ' deleted rows too.
                .ExecuteNonQuery()
            End With

            'define variable
            Dim isiHeaderRows As DataTable = detilRow
            Dim detilRowsLoop As Integer = 0

            ' The index starts at 0 and the loop stops once it reaches the row count; with 3 rows
            ' it inserts rows 0, 1 and 2 and exits when the index becomes 3.
            Do Until isiHeaderRows.Rows.Count <= detilRowsLoop
                'instance for insert detil data
                Dim cmdInsertDetil As New SqlClient.SqlCommand

                'define comomand for insert Dt data
                With cmdInsertDetil
                    .CommandText = sbInsertDetil.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = conn
                    .Transaction = transDetil

                End With

                'define parameter
                Dim detilKdbarang As SqlTypes.SqlString = New SqlTypes.SqlString(isiHeaderRows.Rows(detilRowsLoop)("kdbarang"))
                ' Each row must have the columns kdbarang, pesan, satuan and faktor; a missing
                ' column throws, which rolls back the whole batch.
                Dim pesan As SqlTypes.SqlDouble = New SqlTypes.SqlDouble(isiHeaderRows.Rows(detilRowsLoop)("pesan"))
                Dim detilSatuan As SqlTypes.SqlString = New SqlTypes.SqlString(isiHeaderRows.Rows(detilRowsLoop)("satuan"))
                Dim detilFaktor As SqlTypes.SqlDouble = New SqlTypes.SqlDouble(isiHeaderRows.Rows(detilRowsLoop)("faktor"))


                With cmdInsertDetil.Parameters
                    .Add("@kdbarang", detilKdbarang)
                    .Add("@pesan", pesan)
                    .Add("@satuan", detilSatuan)
                    .Add("@faktor", detilFaktor)

                End With

                'execute query
                cmdInsertDetil.ExecuteNonQuery()

                detilRowsLoop += 1
            Loop

            'commit transaction
            transDetil.Commit()

            ' Only reached after every insert and the commit succeed; on the failure path the
            ' function ends after the Catch and returns False.
            Return True

        Catch ex As Exception
            'invid transation
            transDetil.Rollback()

            'get original exception
            _Ex = ex

        Finally
            ' The caller's DataTable is disposed here on every path, including success, so callers
            ' should not use it after this call.
            If Not (detilRow Is Nothing) Then
                detilRow.Dispose()
            End If
            detilRow = Nothing
            If Not (conn Is Nothing) Then
                If conn.State = ConnectionState.Open Then
                    conn.Close()
                End If
            End If
            ' Disposing also releases the connection on the failure path, where Close above has
            ' already run when the connection was still open.
            conn.Dispose()
            conn = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Pushes _qtyproses for the line identified by nominta and Kdbarang; Counter is not sent, so
    ''' that pair alone picks the row or rows.
    ''' </summary>
    Public Function UpdateQtyProses() As Boolean
        Dim cmdToExecute As SqlCommand = New SqlCommand
        Dim qString As StringBuilder = New StringBuilder
        cmdToExecute.CommandText = "spfm_PermintaanDT_UpdateQtyProses"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute.Connection = Me._mainConnection

        Try
            With cmdToExecute.Parameters
                ' The procedure's parameter names differ from the field names (@snominta,
                ' @skdbarang, @qty), so renaming either side has to keep this mapping.
                .Add("@snominta", Me._nominta)
                .Add("@skdbarang", Me._kdbarang)
                .Add("@qty", Me._qtyproses)
            End With

            'open connection.
            Me._mainConnection.Open()

            'execute query.
            cmdToExecute.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            Me._mainConnection.Close()
            cmdToExecute.Dispose()
        End Try
    End Function
    Public Property nominta() As SqlTypes.SqlString
        Get
            Return Me._nominta
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            ' Most setters reject a Null value with ArgumentOutOfRangeException, so setting a
            ' property cannot produce the Null values that Insert and Update would otherwise send
            ' for unset fields.
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("nominta", "nominta can't be NULL")
            Else
                Me._nominta = Value
            End If
        End Set
    End Property
    Public Property KdSupplier() As SqlTypes.SqlString
        Get
            Return Me._kdsupplier
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("kdsupplier", "kdsupplier can't be NULL")
            Else
                Me._kdsupplier = Value
            End If
        End Set
    End Property
    Public Property KdGudang() As SqlTypes.SqlString
        Get
            Return Me._KdGudang
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("kdgudang", "kdgudang can't be NULL")
            Else
                Me._KdGudang = Value
            End If
        End Set
    End Property
    Public Property Supplier() As SqlTypes.SqlString
        Get
            Return Me._nmsupplier
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Supplier", "Supplier can't be NULL")
            Else
                Me._nmsupplier = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Unlike most setters, this one accepts Null, as do Deactivate, Approval and UsrUpdate.
    ''' </summary>
    Public Property Counter() As SqlTypes.SqlGuid
        Get
            Return Me._counter
        End Get
        Set(ByVal Value As SqlTypes.SqlGuid)
            Me._counter = Value
        End Set
    End Property
    Public Property Kdbarang() As SqlTypes.SqlString
        Get
            Return Me._kdbarang
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Kdbarang", "Kdbarang can't be NULL")
            Else
                Me._kdbarang = Value
            End If
        End Set
    End Property
    Public Property Satuan() As SqlTypes.SqlString
        Get
            Return Me._satuan
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Satuan", "Satuan can't be NULL")
            Else
                Me._satuan = Value
            End If
        End Set
    End Property
    Public Property Faktor() As SqlTypes.SqlDouble
        Get
            Return Me._faktor
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Faktor", "Faktor can't be NULL")
            Else
                Me._faktor = Value
            End If
        End Set
    End Property
    Public Property Harga() As SqlTypes.SqlMoney
        Get
            Return Me._harga
        End Get
        Set(ByVal Value As SqlTypes.SqlMoney)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Harga", "Harga can't be NULL")
            Else
                Me._harga = Value
            End If
        End Set
    End Property
    Public Property qtyminta() As SqlTypes.SqlDouble
        Get
            Return Me._qtyminta
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("qtyminta", "qtyminta can't be NULL")
            Else
                Me._qtyminta = Value
            End If
        End Set
    End Property
    Public Property QtySisa() As SqlTypes.SqlDouble
        Get
            Return Me._qtysisa
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("QtySisa", "QtySisa can't be NULL")
            Else
                Me._qtysisa = Value
            End If
        End Set
    End Property
    Public Property qtyproses() As SqlTypes.SqlDouble
        Get
            Return Me._qtyproses
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("qtyproses", "qtyproses can't be NULL")
            Else
                Me._qtyproses = Value
            End If
        End Set
    End Property
    Public Property diskonpc() As SqlTypes.SqlDouble
        Get
            Return Me._diskonpc
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Diskonpc", "Diskonpc can't be NULL")
            Else
                Me._diskonpc = Value
            End If
        End Set
    End Property
    Public Property Deactivate() As SqlTypes.SqlBoolean
        Get
            Return Me._deactivate
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            Me._deactivate = Value
        End Set
    End Property
    Public Property Approval() As SqlTypes.SqlBoolean
        Get
            Return Me._approval
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            Me._approval = Value
        End Set
    End Property
    Public Property UsrUpdate() As SqlTypes.SqlString
        Get
            Return Me._usrupdate
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            Me._usrupdate = Value
        End Set
    End Property
    ''' <summary>
    ''' Sets the processed quantity of every request line in <paramref name="rows"/> (nominta,
    ''' kdbarang, qtyproses) through UpdateQtyProses; False when any of them fails.
    ''' </summary>
    Public Function UpdateQtyProses(ByVal rows As DataTable) As Boolean
        ' An empty table never enters the loop, so the result is True.
        Dim allDone As Boolean = True
        For Each row As DataRow In rows.Rows
            _nominta = ProcessNull.GetString(row("nominta"))
            _kdbarang = ProcessNull.GetString(row("kdbarang"))
            _qtyproses = ProcessNull.GetDouble(row("qtyproses"))
            ' The call comes first and And does not short-circuit, so every row is still updated
            ' after a failure; for results True, False, True the outcome is False.
            allDone = UpdateQtyProses() And allDone
        Next
        Return allDone
    End Function

    ''' <summary>
    ''' The lines of purchase request nominta.
    ''' </summary>
    Public Function SelectByNoMinta(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        ' recStatus is accepted but not used; only the current nominta is sent.
        Return ExecuteTable("spfm_PermintaanDt_SelectByNoMinta", New SqlParameter("@nominta", _nominta))
    End Function

    ''' <summary>
    ''' Closes the request lines in <paramref name="rows"/> under UsrUpdate, all in one
    ''' transaction.
    ''' </summary>
    Public Function UpdateStatusPermintaan(ByVal rows As DataTable) As Boolean
        ' Only @usrupdate comes from this instance; what each row contributes is decided by
        ' ExecuteEachRow.
        Return ExecuteEachRow("spfm_PermintaanDt_UpdateStatusPermintaan", rows, New SqlParameter("@usrupdate", _usrupdate))
    End Function

    ''' <summary>
    ''' Approves or deactivates the request lines in <paramref name="rows"/> under UsrUpdate, all
    ''' in one transaction.
    ''' </summary>
    Public Function UpdateStatusPermintaan_ApprovalDeactive(ByVal rows As DataTable) As Boolean
        ' Same call shape as UpdateStatusPermintaan, differing only in the procedure run for each
        ' row.
        Return ExecuteEachRow("spfm_PermintaanDt_UpdateStatusPermintaan_ApprovalDeactive", rows, New SqlParameter("@usrupdate", _usrupdate))
    End Function

End Class

End Namespace
