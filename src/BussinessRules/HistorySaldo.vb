' Stores monthly stock balance rows through SQL Server stored procedures, one row per item code,
' warehouse code, location code, year and month. Callers set the properties and then call Insert,
' Update, Delete or a select method. Each of these opens the inherited main connection, runs one
' procedure and closes the connection again. Exceptions are published through ExceptionManager
' rather than thrown, so callers get False or Nothing back instead. Insert stores the new row key
' in the counter field, and Update and Delete use that key to find the row. ProsesHistorySaldo
' works on its own: it reads movement figures for the period in YearMonth on a separate connection
' and, inside one transaction, updates or inserts a balance row for each result.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.Common

Namespace BussinessRules
''' <summary>
''' Every method takes its inputs from the fields below. An instance reused for several rows
''' therefore keeps the values from the previous call unless each property is set again.
''' </summary>
Public Class HistorySaldo
    Inherits BRInteractionBase

    Private _YearMonthMax As SqlString
    Private _YearMonthMin As SqlString
    ''' <summary>
    ''' Holds a period as a four-digit year followed by a two-digit month. ProsesHistorySaldo splits
    ''' it after trimming, so 202403 gives year 2024 and month 03.
    ''' </summary>
    Private _YearMonth As SqlString
    Private _Updater As SqlString
    Private _Lupdate As SqlDateTime
    ''' <summary>
    ''' Row key. Insert fills it from the procedure's output parameter, and Update and Delete send
    ''' it back to find the row. It must be set by Insert or by the caller before either of those is
    ''' called.
    ''' </summary>
    Private _Counter As SqlDecimal
    Private _QtyAwal As SqlDouble
    Private _QtyMasuk As SqlDouble
    Private _QtyKeluar As SqlDouble
    ''' <summary>
    ''' Insert and Update send this value exactly as set. Only ProsesHistorySaldo computes a closing
    ''' quantity itself.
    ''' </summary>
    Private _QtyAkhir As SqlDouble
    Private _Tahun As SqlString
    Private _Bulan As SqlString
    Private _KdBarang As SqlString
    Private _KdGudang As SqlString
    Private _KdLokasi As SqlString
    ''' <summary>
    ''' These money fields are sent as Money parameters with precision 19 and scale 4.
    ''' </summary>
    Private _Hpr As SqlMoney
    Private _HprPpn As SqlMoney
    Private _Hna As SqlMoney
    Private _DayLength As Integer

    ''' <summary>
    ''' Sends every key and figure field plus the updater, then copies the counter returned by the
    ''' procedure into _Counter. It returns True only if the procedure ran without an exception. On
    ''' failure the exception is published, the Finally block still closes the connection, _Counter
    ''' keeps its old value and False is returned.
    ''' </summary>
    Public Overrides Function Insert() As Boolean
        Dim _result As Boolean

        Dim _command As SqlCommand = New SqlCommand
        _command.CommandText = "spfm_HistorySaldo_Insert"
        _command.CommandType = CommandType.StoredProcedure
        _command.Connection = _mainConnection

        Try
            With _command.Parameters
                ' Each Char parameter has a fixed size: year 4, month 2, item code 10, warehouse
                ' and location 5. The size limits how much of each value is sent.
                .Add(New SqlParameter("@tahun", SqlDbType.Char, 4, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _Tahun))
                .Add(New SqlParameter("@bulan", SqlDbType.Char, 2, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _Bulan))
                .Add(New SqlParameter("@kdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _KdBarang))
                .Add(New SqlParameter("@kdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _KdGudang))
                .Add(New SqlParameter("@kdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _KdLokasi))
                .Add(New SqlParameter("@qtyawal", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _QtyAwal))
                .Add(New SqlParameter("@qtymasuk", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _QtyMasuk))
                .Add(New SqlParameter("@qtykeluar", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _QtyKeluar))
                .Add(New SqlParameter("@qtyakhir", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _QtyAkhir))
                .Add(New SqlParameter("@hpr", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _Hpr))
                .Add(New SqlParameter("@hprppn", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _HprPpn))
                .Add(New SqlParameter("@hna", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _Hna))
                ' The updater is the only input declared nullable here, so a Null Updater is
                ' accepted as a parameter value.
                .Add(New SqlParameter("@updater", SqlDbType.VarChar, 15, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _Updater))
                ' This parameter is output only, so the current _Counter value is not used as
                ' input. The procedure's assigned key comes back through it.
                .Add(New SqlParameter("@counter", SqlDbType.Decimal, 9, ParameterDirection.Output, False, 18, 0, "", DataRowVersion.Proposed, _Counter))
            End With
            _mainConnection.Open()
            _command.ExecuteNonQuery()
            ' Output parameter values exist only after ExecuteNonQuery returns, so this read has
            ' to come after the execution.
            _Counter = CType(_command.Parameters("@counter").SqlValue, SqlDecimal)
            _result = True
        Catch _ex As Exception
            ExceptionManager.Publish(_ex)
        Finally
            ' Runs on success and on failure alike, and calling Close on a connection that is
            ' already closed does nothing. Disposing the command afterwards is independent of the
            ' connection.
            _mainConnection.Close()
            _command.Dispose()
        End Try
        Return _result
    End Function

    ''' <summary>
    ''' Finds the row by _Counter alone. Year, month, item, warehouse and location are not sent, so
    ''' this method cannot change them. The affected-row count is not checked, so True is returned
    ''' even when no row matches the counter.
    ''' </summary>
    Public Overrides Function Update() As Boolean
        Dim _result As Boolean

        Dim _command As SqlCommand = New SqlCommand
        _command.CommandText = "spfm_HistorySaldo_Update"
        _command.CommandType = CommandType.StoredProcedure
        _command.Connection = _mainConnection

        Try
            With _command.Parameters
                .Add(New SqlParameter("@qtyawal", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _QtyAwal))
                .Add(New SqlParameter("@qtymasuk", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _QtyMasuk))
                .Add(New SqlParameter("@qtykeluar", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _QtyKeluar))
                .Add(New SqlParameter("@qtyakhir", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _QtyAkhir))
                .Add(New SqlParameter("@hpr", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _Hpr))
                .Add(New SqlParameter("@hprppn", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _HprPpn))
                .Add(New SqlParameter("@hna", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _Hna))
                .Add(New SqlParameter("@updater", SqlDbType.VarChar, 15, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _Updater))
                ' Here the counter is an input that selects the row, unlike in Insert where the
                ' procedure produces it.
                .Add(New SqlParameter("@counter", SqlDbType.Decimal, 9, ParameterDirection.Input, True, 18, 0, "", DataRowVersion.Proposed, _Counter))
            End With
            _mainConnection.Open()
            _command.ExecuteNonQuery()
            _result = True
        Catch _ex As Exception
            ExceptionManager.Publish(_ex)
        Finally
            _mainConnection.Close()
            _command.Dispose()
        End Try
        Return _result
    End Function

    ''' <summary>
    ''' Deletes by counter only. As in Update, True means the procedure ran, not that a row was
    ''' actually removed.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        Dim _result As Boolean

        Dim _command As SqlCommand = New SqlCommand
        _command.CommandText = "spfm_HistorySaldo_Delete"
        _command.CommandType = CommandType.StoredProcedure
        _command.Connection = _mainConnection

        Try
            _command.Parameters.Add(New SqlParameter("@counter", SqlDbType.Decimal, 9, ParameterDirection.Input, False, 18, 0, "", DataRowVersion.Proposed, _Counter))
            _mainConnection.Open()
            _command.ExecuteNonQuery()
            _result = True
        Catch _ex As Exception
            ExceptionManager.Publish(_ex)
        Finally
            _mainConnection.Close()
            _command.Dispose()
        End Try
        Return _result
    End Function

    ''' <summary>
    ''' Fills a table named HistorySaldo with all rows the procedure returns. The function result is
    ''' assigned only after Fill succeeds, so on an error the method returns Nothing, not an empty
    ''' table.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable
        Dim _dataTable As DataTable
        Dim _command As SqlCommand = New SqlCommand
        _command.CommandText = "spfm_HistorySaldo_SelectAll"
        _command.CommandType = CommandType.StoredProcedure
        _dataTable = New DataTable("HistorySaldo")
        ' The connection is attached to the command after the adapter is built. This works because
        ' the adapter uses the command's connection when Fill runs.
        Dim _sqlDataAdapter As SqlDataAdapter = New SqlDataAdapter(_command)
        _command.Connection = _mainConnection

        Try
            _mainConnection.Open()
            _sqlDataAdapter.Fill(_dataTable)
            SelectAll = _dataTable
        Catch _ex As Exception
            ExceptionManager.Publish(_ex)
        Finally
            _mainConnection.Close()
            _command.Dispose()
            _sqlDataAdapter.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Filters by _Tahun and _Bulan, so both must be set before the call. As with SelectAll, the
    ''' result is Nothing if the query fails.
    ''' </summary>
    Public Function SelectByTahunBulan() As DataTable
        Dim _dataTable As DataTable
        Dim _command As SqlCommand = New SqlCommand
        _command.CommandText = "spfm_HistorySaldo_SelectByTahunBulan"
        _command.CommandType = CommandType.StoredProcedure
        _command.Parameters.Add(New SqlParameter("@tahun", SqlDbType.Char, 4, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _Tahun))
        _command.Parameters.Add(New SqlParameter("@bulan", SqlDbType.Char, 2, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _Bulan))
        _dataTable = New DataTable("HistorySaldo")
        Dim _sqlDataAdapter As SqlDataAdapter = New SqlDataAdapter(_command)
        _command.Connection = _mainConnection

        Try
            _mainConnection.Open()
            _sqlDataAdapter.Fill(_dataTable)
            SelectByTahunBulan = _dataTable
        Catch _ex As Exception
            ExceptionManager.Publish(_ex)
        Finally
            _mainConnection.Close()
            _command.Dispose()
            _sqlDataAdapter.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds balances for the period in YearMonth. A procedure returns one row per warehouse,
    ''' location and item with opening balance, quantity in, quantity out and prices. For each row
    ''' the method looks for an existing balance row with the same keys and period and updates it if
    ''' found, otherwise inserts a new one. All reads and writes share one connection and one
    ''' transaction. Either every row is committed and True is returned, or any exception rolls all
    ''' of them back and False is returned.
    ''' </summary>
    Public Function ProsesHistorySaldo() As Boolean
        ' Opens its own connection from the configured connection string, separate from the
        ' inherited main connection, so this transaction does not involve that connection.
        Dim _setoran = New SqlConnection(DRAVANIX.Common.HisConfiguration.ConnectionString)
        Dim _sqlDA As SqlDataAdapter
        Dim _command As SqlCommand = New SqlCommand
        With _command
            .CommandText = "spfm_HistorySaldo_GetInfoHistory"
            .CommandType = CommandType.StoredProcedure
            ' A timeout of zero makes the command wait with no limit, so a long-running period
            ' query is never cut off.
            .CommandTimeout = 0
            .Connection = _setoran
            .Parameters.Add(New SqlParameter("@periode", SqlDbType.Char, 6, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _YearMonth))
        End With

        Dim _dtb = New DataTable("History")
        Dim _dataRows() As DataRow
        _sqlDA = New SqlDataAdapter(_command)

        Dim _sqlTrans As SqlTransaction
        ' The connection is opened and the transaction started before the Try. SqlClient requires
        ' every command on a connection with a pending local transaction to be enlisted in it,
        ' which is why each command below sets Transaction.
        _setoran.Open()
        _sqlTrans = _setoran.BeginTransaction
        _command.Transaction = _sqlTrans

        Try
            _sqlDA.Fill(_dtb)
            ' Select with no filter returns every row of the filled table as an array.
            _dataRows = _dtb.Select

            If _dataRows.Length > 0 Then
                Dim i As Int32
                ' The loop counts from 1 and indexes with i - 1, so each row is visited exactly
                ' once.
                For i = 1 To _dataRows.Length
                    Dim r As DataRow
                    ' These locals hide the class fields of the same names, so a run leaves the
                    ' instance's properties unchanged. _Updater is not hidden and is read from the
                    ' field, so Updater must be set before calling.
                    Dim _QtyAwal, _QtyAkhir, _QtyMasuk, _QtyKeluar As Double
                    Dim _KdGudang, _KdLokasi, _KdBarang, _Bulan, _Tahun As String
                    Dim _Hpr, _HprPpn, _Hna As Double

                    r = _dataRows(i - 1)
                    _KdGudang = ProcessNull.GetString(r("kdgudang"))
                    _KdLokasi = ProcessNull.GetString(r("kdlokasi"))
                    _KdBarang = ProcessNull.GetString(r("kdbarang"))

                    ' With YearMonth set to 202403, Trim leaves 202403, Right gives month 03 and
                    ' Left gives year 2024. The period is the same for every row. If YearMonth is
                    ' Null, reading Value throws, which rolls the run back.
                    _Bulan = Right(Trim(_YearMonth.Value), 2)
                    _Tahun = Left(Trim(_YearMonth.Value), 4)

                    _QtyAwal = ProcessNull.GetDouble(r("saldoawal"))
                    _QtyMasuk = ProcessNull.GetDouble(r("qtyin"))
                    _QtyKeluar = ProcessNull.GetDouble(r("qtyout"))
                    ' The closing balance is opening plus in minus out. For example, 10 + 5 - 3
                    ' gives 12.
                    _QtyAkhir = _QtyAwal + _QtyMasuk - _QtyKeluar

                    _Hpr = ProcessNull.GetDouble(r("hpr"))
                    _HprPpn = ProcessNull.GetDouble(r("hprppn"))
                    _Hna = ProcessNull.GetDouble(r("hna"))

                    Dim _ada As Boolean = False

                    ' Runs inside the same transaction, so it also sees rows inserted earlier in
                    ' this run. If the same keys appear twice in the source rows, the second
                    ' occurrence updates the row the first one inserted.
                    Dim _comm_get As New SqlCommand
                    With _comm_get
                        .CommandText = "spfm_HistorySaldo_SelectByGudangLokasiBarangTahunBulan"
                        .CommandType = CommandType.StoredProcedure
                        .Parameters.Add(New SqlParameter("@kdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _KdGudang))
                        .Parameters.Add(New SqlParameter("@kdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _KdLokasi))
                        .Parameters.Add(New SqlParameter("@kdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _KdBarang))
                        .Parameters.Add(New SqlParameter("@bulan", SqlDbType.VarChar, 2, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _Bulan))
                        .Parameters.Add(New SqlParameter("@tahun", SqlDbType.VarChar, 4, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _Tahun))
                        .Connection = _setoran
                        .Transaction = _sqlTrans
                    End With

                    Dim _sdap1 As New SqlDataAdapter(_comm_get)
                    Dim nData_1 As New DataTable
                    _sdap1.Fill(nData_1)

                    ' Any matching row counts as existing. Only the first row's counter is used by
                    ' the update below.
                    _ada = nData_1.Rows.Count > 0
                    If _ada Then
                        'update
                        Dim _comm As New SqlCommand
                        With _comm
                            .CommandText = "spfm_HistorySaldo_Update"
                            .CommandType = CommandType.StoredProcedure
                            .Connection = _setoran
                            .Transaction = _sqlTrans

                            ' The key of the existing row, read from the lookup result, selects
                            ' which row the update procedure changes.
                            .Parameters.Add(New SqlParameter("@counter", SqlDbType.Decimal, 9, ParameterDirection.Input, False, 18, 0, "", DataRowVersion.Proposed, DRAVANIX.Common.ProcessNull.GetDecimal(nData_1.Rows(0).Item("counter"))))
                            .Parameters.Add(New SqlParameter("@kdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _KdBarang))
                            .Parameters.Add(New SqlParameter("@kdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _KdGudang))
                            .Parameters.Add(New SqlParameter("@kdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _KdLokasi))
                            .Parameters.Add(New SqlParameter("@bulan", SqlDbType.Char, 2, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _Bulan))
                            .Parameters.Add(New SqlParameter("@tahun", SqlDbType.Char, 4, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _Tahun))
                            .Parameters.Add(New SqlParameter("@qtyawal", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _QtyAwal))
                            .Parameters.Add(New SqlParameter("@qtymasuk", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _QtyMasuk))
                            .Parameters.Add(New SqlParameter("@qtykeluar", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _QtyKeluar))
                            .Parameters.Add(New SqlParameter("@qtyakhir", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _QtyAkhir))
                            .Parameters.Add(New SqlParameter("@hpr", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _Hpr))
                            .Parameters.Add(New SqlParameter("@hprppn", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _HprPpn))
                            .Parameters.Add(New SqlParameter("@hna", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _Hna))
                            .Parameters.Add(New SqlParameter("@updater", SqlDbType.VarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _Updater))
                            .ExecuteNonQuery()
                        End With
                    Else
                        Dim _comm As New SqlCommand
                        With _comm
                            .CommandText = "spfm_HistorySaldo_Insert"
                            .CommandType = CommandType.StoredProcedure
                            .Connection = _setoran
                            .Transaction = _sqlTrans
                            ' The counter is declared as an output with a starting value of zero.
                            ' The new key it returns is not read back here.
                            .Parameters.Add(New SqlParameter("@counter", SqlDbType.Decimal, 9, ParameterDirection.Output, True, 18, 0, "", DataRowVersion.Proposed, 0D))
                            .Parameters.Add(New SqlParameter("@kdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _KdBarang))
                            .Parameters.Add(New SqlParameter("@kdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _KdGudang))
                            .Parameters.Add(New SqlParameter("@kdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _KdLokasi))
                            .Parameters.Add(New SqlParameter("@bulan", SqlDbType.Char, 2, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _Bulan))
                            .Parameters.Add(New SqlParameter("@tahun", SqlDbType.Char, 4, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _Tahun))
                            .Parameters.Add(New SqlParameter("@qtyawal", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _QtyAwal))
                            .Parameters.Add(New SqlParameter("@qtymasuk", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _QtyMasuk))
                            .Parameters.Add(New SqlParameter("@qtykeluar", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _QtyKeluar))
                            .Parameters.Add(New SqlParameter("@qtyakhir", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _QtyAkhir))
                            .Parameters.Add(New SqlParameter("@hpr", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _Hpr))
                            .Parameters.Add(New SqlParameter("@hprppn", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _HprPpn))
                            .Parameters.Add(New SqlParameter("@hna", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _Hna))
                            .Parameters.Add(New SqlParameter("@updater", SqlDbType.VarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _Updater))
                            .ExecuteNonQuery()
                        End With
                    End If
                Next
            End If

            ' Commits only after every row has been written. If the period query returns no rows,
            ' an empty transaction is committed and True is returned.
            _sqlTrans.Commit()
            ProsesHistorySaldo = True
        Catch _err As Exception
            ' Rollback undoes every update and insert made in this run. The function result was
            ' never assigned on this path, so False is returned.
            _sqlTrans.Rollback()
            ExceptionManager.Publish(_err)
        Finally
            ' Always runs, so the transaction is disposed and the separate connection closed
            ' whether the run committed or rolled back.
            _sqlTrans.Dispose()
            _sqlTrans = Nothing
            _setoran.Close()
        End Try
    End Function

    Public Property YearMonthMax() As SqlString
        Get
            Return _YearMonthMax
        End Get
        Set(ByVal Value As SqlString)
            _YearMonthMax = Value
        End Set
    End Property

    Public Property YearMonthMin() As SqlString
        Get
            Return _YearMonthMin
        End Get
        Set(ByVal Value As SqlString)
            _YearMonthMin = Value
        End Set
    End Property

    ''' <summary>
    ''' The input period for ProsesHistorySaldo, in the year-then-month form described at its field.
    ''' It is trimmed before being split, so trailing padding does not matter.
    ''' </summary>
    Public Property YearMonth() As SqlString
        Get
            Return _YearMonth
        End Get
        Set(ByVal Value As SqlString)
            _YearMonth = Value
        End Set
    End Property

    Public Property DayLength() As Integer
        Get
            Return _DayLength
        End Get
        Set(ByVal Value As Integer)
            _DayLength = Value
        End Set
    End Property

    ''' <summary>
    ''' Used by Insert and SelectByTahunBulan as a four-character year.
    ''' </summary>
    Public Property Tahun() As SqlString
        Get
            Return _Tahun
        End Get
        Set(ByVal Value As SqlString)
            _Tahun = Value
        End Set
    End Property

    ''' <summary>
    ''' Used by Insert and SelectByTahunBulan as a two-character month, such as 03, which is the
    ''' same form ProsesHistorySaldo derives.
    ''' </summary>
    Public Property Bulan() As SqlString
        Get
            Return _Bulan
        End Get
        Set(ByVal Value As SqlString)
            _Bulan = Value
        End Set
    End Property

    Public Property KdBarang() As SqlString
        Get
            Return _KdBarang
        End Get
        Set(ByVal Value As SqlString)
            _KdBarang = Value
        End Set
    End Property

    Public Property KdGudang() As SqlString
        Get
            Return _KdGudang
        End Get
        Set(ByVal Value As SqlString)
            _KdGudang = Value
        End Set
    End Property

    Public Property KdLokasi() As SqlString
        Get
            Return _KdLokasi
        End Get
        Set(ByVal Value As SqlString)
            _KdLokasi = Value
        End Set
    End Property

    Public Property QtyAwal() As SqlDouble
        Get
            Return _QtyAwal
        End Get
        Set(ByVal Value As SqlDouble)
            _QtyAwal = Value
        End Set
    End Property

    Public Property QtyMasuk() As SqlDouble
        Get
            Return _QtyMasuk
        End Get
        Set(ByVal Value As SqlDouble)
            _QtyMasuk = Value
        End Set
    End Property

    Public Property QtyKeluar() As SqlDouble
        Get
            Return _QtyKeluar
        End Get
        Set(ByVal Value As SqlDouble)
            _QtyKeluar = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored exactly as given by Insert and Update. Nothing here checks it against opening plus in
    ''' minus out.
    ''' </summary>
    Public Property QtyAkhir() As SqlDouble
        Get
            Return _QtyAkhir
        End Get
        Set(ByVal Value As SqlDouble)
            _QtyAkhir = Value
        End Set
    End Property

    Public Property Hpr() As SqlMoney
        Get
            Return _Hpr
        End Get
        Set(ByVal Value As SqlMoney)
            _Hpr = Value
        End Set
    End Property

    Public Property HprPpn() As SqlMoney
        Get
            Return _HprPpn
        End Get
        Set(ByVal Value As SqlMoney)
            _HprPpn = Value
        End Set
    End Property

    Public Property Hna() As SqlMoney
        Get
            Return _Hna
        End Get
        Set(ByVal Value As SqlMoney)
            _Hna = Value
        End Set
    End Property

    ''' <summary>
    ''' Sent by Insert and Update as a nullable parameter. It is also read directly by
    ''' ProsesHistorySaldo for every row it writes.
    ''' </summary>
    Public Property Updater() As SqlString
        Get
            Return _Updater
        End Get
        Set(ByVal Value As SqlString)
            _Updater = Value
        End Set
    End Property

    Public Property Lupdate() As SqlDateTime
        Get
            Return _Lupdate
        End Get
        Set(ByVal Value As SqlDateTime)
            _Lupdate = Value
        End Set
    End Property

End Class

End Namespace
