' Runs the ROP stored procedures for a warehouse and period and turns their results into per-item
' usage records. Callers set the filter and audit properties first, then call one of the three
' methods, which read those fields only when building procedure parameters. The two read methods
' fill a DataTable through the base-class connection. SelectByMonthYear opens its own connection
' and, inside one transaction, writes each row it reads into usage records by update or insert.
' Errors inside each method's Try are published through ExceptionManager rather than rethrown, so
' callers see failure as Nothing or False.
#Region " Imports "
Imports System
Imports System.Data
Imports System.Data.SqlTypes

Imports System.Data.SqlClient
Imports DRAVANIX.Medinfras.Common
Imports DRAVANIX.Common
#End Region

Namespace BussinessRules
Public Class ProsesROP
    Inherits BRInteractionBase

    ''' <summary>
    ''' These filter and audit values are filled through the properties below and read only when a
    ''' method builds its parameters, so they must be set before the call.
    ''' </summary>
    Private _kdGudang As SqlTypes.SqlString
    Private _kdlokasi As SqlTypes.SqlString
    Private _yearmonth As SqlTypes.SqlString
    Private _updater As SqlTypes.SqlString
    Private _daylength As Integer
    Private _Ex As Exception
    Private _NewPONumber As String
    Private _lupdate As SqlTypes.SqlDateTime

#Region " Constructors "

    'Business Rule Constructor: default constructor
    Public Sub New()
        MyBase.New()
    End Sub

    'Business Rule Constructor: Transaction is not created by the user
    Public Sub New(ByVal strConnectionString As String)
        ConnectionString = strConnectionString
    End Sub

#End Region

    ''' <summary>
    ''' Fills a table named ROP from spfm_Proses_ROP, filtered by warehouse, period and day length.
    ''' If opening or filling fails, the exception is published and the function ends without a
    ''' Return, so the caller gets Nothing rather than an empty table.
    ''' </summary>
    Public Function SelectByKdGudang() As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_Proses_ROP"
        cmdToExecute.CommandType = CommandType.StoredProcedure

        Dim dtb As DataTable = New DataTable("ROP")
        Dim dap As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
        ' Uses the base-class connection, which is opened here and closed in Finally, so it must
        ' not already be open when this method is called.
        cmdToExecute.Connection = _mainConnection

        Try
            cmdToExecute.Parameters.Add(New SqlParameter("@kdGudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdGudang))
            cmdToExecute.Parameters.Add(New SqlParameter("@yearmonth", SqlDbType.Char, 6, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _yearmonth))
            ' In this SqlParameter overload the last argument carries the value sent to the
            ' procedure.
            cmdToExecute.Parameters.Add(New SqlParameter("@daylength", SqlDbType.Int, 2, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _daylength))

            _mainConnection.Open()
            dap.Fill(dtb)
            Return dtb
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            ' Runs after a successful Fill as well; the returned DataTable holds its rows in
            ' memory, so it stays usable once the connection is closed.
            _mainConnection.Close()
            cmdToExecute.Dispose()
            dap.Dispose()
        End Try
    End Function

    Public Function SelectByPemakaian() As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_Proses_ROP_SelectByPemakaian"
        cmdToExecute.CommandType = CommandType.StoredProcedure

        Dim dtb As DataTable = New DataTable("ROP")
        Dim dap As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
        cmdToExecute.Connection = _mainConnection

        Try
            cmdToExecute.Parameters.Add(New SqlParameter("@yearmonth", SqlDbType.Char, 6, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _yearmonth))

            _mainConnection.Open()
            dap.Fill(dtb)
            Return dtb
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
            dap.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Copies the usage figures returned by spfm_Proses_ROP_SelectByMonthYear into the usage
    ''' records, row by row, inside a single transaction. Either every row is written and True is
    ''' returned, or the transaction is rolled back and the function falls through to return False.
    ''' Despite its name it returns no data.
    ''' </summary>
    Public Function SelectByMonthYear() As Boolean
        '  Create Instance of Connection and Command Object
        Dim myConnection As SqlConnection = New SqlConnection(HisConfiguration.ConnectionString)
        Dim myCommand As SqlCommand = New SqlCommand

        ' Opening the connection and beginning the transaction sit outside the Try, so a failure
        ' here reaches the caller as an exception instead of being published.
        myConnection.Open()
        Dim sqlTrans As SqlClient.SqlTransaction = myConnection.BeginTransaction()

        '  Mark the Command as a SPROC
        With myCommand
            .CommandText = "spfm_Proses_ROP_SelectByMonthYear"
            .CommandType = CommandType.StoredProcedure

            '  Add Parameters to SPROC
            .Parameters.Add(New SqlParameter("@yearmonth", SqlDbType.Char, 6, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _yearmonth))
            .Parameters.Add(New SqlParameter("@daylength", SqlDbType.Int, 2, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _daylength))

            '  Assign connection to command object
            .Connection = myConnection
            ' SqlClient rejects a command run on a connection with a pending local transaction
            ' unless its Transaction is set, which is why every command below repeats this
            ' assignment.
            .Transaction = sqlTrans
        End With

        Try
            Dim dtbCekROP As DataTable = New DataTable("ROP")
            Dim dapCekROP As SqlDataAdapter = New SqlDataAdapter(myCommand)
            ' The adapter leaves an already open connection open, so the later commands in the
            ' loop can reuse it.
            dapCekROP.Fill(dtbCekROP)

            Dim dataROP As DataRow()
            dataROP = dtbCekROP.Select()

            ' i is one-based, and the row read on each pass is dataROP(i - 1).
            Dim i As Integer = 1
            ' Do...Loop Until runs its body before testing, so this check is what keeps an empty
            ' result from indexing row 0. With three rows, the body runs for i = 1, 2 and 3, and
            ' the loop stops when i becomes 4.
            If dataROP.Length > 0 Then
                Do
                    Dim cmdPemakaianSelectOne As New SqlCommand
                    Dim drROP As DataRow = dataROP(i - 1)
                    ' Trim strips padding from the char columns before they are wrapped as
                    ' parameters. A DBNull column cannot convert to String and throws, which rolls
                    ' back every row already written in this run.
                    Dim myKdGudang As SqlTypes.SqlString = New SqlTypes.SqlString(Trim(drROP.Item("kdgudang")))
                    Dim myKdLokasi As SqlTypes.SqlString = New SqlTypes.SqlString(Trim(drROP.Item("kdlokasi")))
                    Dim myKdBarang As SqlTypes.SqlString = New SqlTypes.SqlString(Trim(drROP.Item("kdbarang")))
                    Dim myBulan As SqlTypes.SqlString = New SqlTypes.SqlString(Trim(drROP.Item("bulan")))
                    Dim myTahun As SqlTypes.SqlString = New SqlTypes.SqlString(Trim(drROP.Item("tahun")))
                    ' Usage arrives as trimmed text and is converted by CType under the current
                    ' culture, so a non-numeric value throws and rolls back the whole batch.
                    Dim myPemakaian As SqlTypes.SqlDouble = New SqlTypes.SqlDouble(CType(Trim(drROP.Item("pemakaian")), Double))
                    ' Every row written in this run gets the same timestamp and updater, taken
                    ' from the properties.
                    Dim myLupdate As SqlTypes.SqlDateTime = _lupdate
                    Dim myUpdater As SqlTypes.SqlString = _updater

                    '----- Cek barang di pemakaian
                    With cmdPemakaianSelectOne
                        ' Looks up the existing usage record keyed by item, warehouse, location,
                        ' month and year. Any returned row means the record already exists.
                        .CommandText = "spfm_Pemakaian_SelectOne"
                        .CommandType = CommandType.StoredProcedure
                        .Connection = myConnection

                        .Parameters.Add(New SqlParameter("@kdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, myKdBarang))

                        .Parameters.Add(New SqlParameter("@kdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, myKdGudang))
                        .Parameters.Add(New SqlParameter("@kdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, myKdLokasi))
                        .Parameters.Add(New SqlParameter("@bulan", SqlDbType.Char, 2, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, myBulan))
                        .Parameters.Add(New SqlParameter("@tahun", SqlDbType.Char, 4, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, myTahun))
                        .Transaction = sqlTrans
                        Dim dapSelectOne As New SqlDataAdapter(cmdPemakaianSelectOne)
                        Dim dtbSelectOne As New DataTable
                        dapSelectOne.Fill(dtbSelectOne)
                        ' If a matching record exists, it is overwritten with the new usage;
                        ' otherwise a new record is inserted with the same keys and values.
                        If dtbSelectOne.Rows.Count > 0 Then

                            Dim cmdPemakaianUpdate As New SqlCommand
                            With cmdPemakaianUpdate
                                .CommandText = "spfm_Pemakaian_Update"
                                .CommandType = CommandType.StoredProcedure
                                .Connection = myConnection

                                .Parameters.Add(New SqlParameter("@kdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, myKdBarang))
                                .Parameters.Add(New SqlParameter("@kdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, myKdGudang))
                                .Parameters.Add(New SqlParameter("@kdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, myKdLokasi))
                                .Parameters.Add(New SqlParameter("@bulan", SqlDbType.VarChar, 2, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, myBulan))
                                .Parameters.Add(New SqlParameter("@tahun", SqlDbType.VarChar, 4, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, myTahun))

                                .Parameters.Add(New SqlParameter("@pemakaian", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, myPemakaian))
                                ' Only the timestamp parameter is marked nullable; precision 23
                                ' and scale 3 match the SQL datetime type.
                                .Parameters.Add(New SqlParameter("@dalupdate", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, myLupdate))
                                .Parameters.Add(New SqlParameter("@updater", SqlDbType.VarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, myUpdater))


                                .Transaction = sqlTrans
                                .ExecuteNonQuery()

                            End With
                            cmdPemakaianUpdate = Nothing

                        Else

                            Dim cmdInsertData As New SqlCommand
                            With cmdInsertData
                                .CommandText = "spfm_Pemakaian_Insert"
                                .CommandType = CommandType.StoredProcedure
                                .Connection = myConnection

                                .Parameters.Add(New SqlParameter("@kdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, myKdBarang))
                                .Parameters.Add(New SqlParameter("@kdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, myKdGudang))
                                .Parameters.Add(New SqlParameter("@kdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, myKdLokasi))
                                .Parameters.Add(New SqlParameter("@bulan", SqlDbType.VarChar, 2, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, myBulan))
                                .Parameters.Add(New SqlParameter("@tahun", SqlDbType.VarChar, 4, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, myTahun))
                                .Parameters.Add(New SqlParameter("@pemakaian", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, myPemakaian))
                                .Parameters.Add(New SqlParameter("@dalupdate", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, myLupdate))
                                .Parameters.Add(New SqlParameter("@updater", SqlDbType.VarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, myUpdater))


                                .Transaction = sqlTrans
                                .ExecuteNonQuery()

                            End With
                            cmdInsertData = Nothing
                        End If

                    End With
                    cmdPemakaianSelectOne = Nothing

                    i = i + 1
                Loop Until i > dataROP.Length
            End If

            'Commit Database Transaction
            sqlTrans.Commit()
            ' This line is reached only after the loop finishes without an exception, so True
            ' means every row was committed.
            Return True

        Catch ex As Exception
            ' Any failure in the loop undoes all earlier updates and inserts of this run. After
            ' publishing, the function ends with no Return and yields False.
            sqlTrans.Rollback()
            ExceptionManager.Publish(ex)
        Finally
            ' The connection is closed on both paths, and the transaction is disposed after it has
            ' already been committed or rolled back.
            myConnection.Close()
            myConnection = Nothing

            sqlTrans.Dispose()
            sqlTrans = Nothing
        End Try
    End Function

#Region " Property "

    Public ReadOnly Property NewPONumber() As String
        Get
            Return _NewPONumber
        End Get
    End Property

    Public ReadOnly Property Exception() As Exception
        Get
            Return _Ex
        End Get
    End Property

    Public Property Kdgudang() As SqlTypes.SqlString
        Get
            Return _kdGudang
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            _kdGudang = Value
        End Set
    End Property

    Public Property KdLokasi() As SqlTypes.SqlString
        Get
            Return _kdlokasi
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            _kdlokasi = Value
        End Set
    End Property

    ''' <summary>
    ''' All three methods send this as a six-character char parameter.
    ''' </summary>
    Public Property YearMonth() As SqlTypes.SqlString
        Get
            Return _yearmonth
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            _yearmonth = Value
        End Set
    End Property

    ''' <summary>
    ''' Used by SelectByKdGudang and SelectByMonthYear.
    ''' </summary>
    Public Property DayLength() As Integer
        Get
            Return _daylength
        End Get
        Set(ByVal Value As Integer)
            _daylength = Value
        End Set
    End Property

    ''' <summary>
    ''' Copied into every update and insert made by SelectByMonthYear; the read methods do not use
    ''' it.
    ''' </summary>
    Public Property Lupdate() As SqlTypes.SqlDateTime
        Get
            Return _lupdate
        End Get
        Set(ByVal Value As SqlTypes.SqlDateTime)
            _lupdate = Value
        End Set
    End Property

    Public Property Updater() As SqlTypes.SqlString
        Get
            Return _updater
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            _updater = Value
        End Set
    End Property

#End Region

End Class
End Namespace
