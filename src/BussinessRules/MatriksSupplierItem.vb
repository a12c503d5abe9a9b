' Maps one supplier-item price record, keyed by supplier code, item code and alternate unit, onto
' a set of stored procedures. Callers set the properties, then call Insert, Delete or SelectOne.
' Each of these opens the inherited main connection, runs one procedure and closes the connection
' again. On error they publish the exception and report failure as False or Nothing. SelectOne
' also copies the first matching row back into the fields. The batch methods walk a DataTable row
' by row inside one transaction and reuse the same fields as scratch, so afterwards the properties
' hold the values of the last row read.
Imports System.Text
Imports System.Data.SqlClient
Imports DRAVANIX.Common

Namespace BussinessRules
Public Class MatriksSupplierItem
    Inherits BRInteractionBase

    ''' <summary>
    ''' Together with _KdSupplier and _SatuanAlt this forms the key that every procedure here is
    ''' called with; the batch methods overwrite all three for each row.
    ''' </summary>
    Private _KdBarang As String
    Private _KdSupplier As String
    Private _SatuanAlt As String
    ''' <summary>
    ''' Sent by Insert and InsertCheckList but never taken from a batch row, so a value set before
    ''' InsertCheckList stamps every inserted row with the same user.
    ''' </summary>
    Private _UsrUpdate As String
    Private _Harga As Decimal
    Private _Diskon As Decimal
    Private _fPPN As Boolean

    ''' <summary>
    ''' Assigned only in InsertCheckList's handler.
    ''' </summary>
    Dim _Ex As System.Data.SqlClient.SqlException

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' The parameterless base constructor still runs implicitly before ConnectionString is
    ''' assigned.
    ''' </summary>
    Public Sub New(ByVal strConnectionString As String)
        ConnectionString = strConnectionString
    End Sub

    ''' <summary>
    ''' Returns True only when ExecuteNonQuery completes. Any error is published and the default
    ''' False is returned, and Finally closes the connection either way.
    ''' </summary>
    Public Overrides Function Insert() As Boolean
        Dim _result As Boolean
        Dim _command As New SqlCommand

        With _command
            .CommandText = "spfm_MatriksSupplierItem_insert"
            .CommandType = CommandType.StoredProcedure
            .Connection = _mainConnection
        End With

        Try
            ' Parameter values come straight from the properties, so all seven should be set
            ' before calling.
            _command.Parameters.Add("@KdSupplier", _KdSupplier)
            _command.Parameters.Add("@KdBarang", _KdBarang)
            _command.Parameters.Add("@SatuanAlt", _SatuanAlt)
            _command.Parameters.Add("@Harga", _Harga)
            _command.Parameters.Add("@Diskon", _Diskon)
            _command.Parameters.Add("@fPPN", _fPPN)
            _command.Parameters.Add("@UsrUpdate", _UsrUpdate)

            ' The connection is opened only after the parameters are built, and Finally still
            ' calls Close whether or not the open succeeded.
            _mainConnection.Open()

            _command.ExecuteNonQuery()

            _result = True
        Catch ex As Exception
            ExceptionManager.Publish(ex)

        Finally
            _mainConnection.Close()
            _command.Dispose()
        End Try
        Return _result
    End Function

    ''' <summary>
    ''' Deletes by the three key fields alone, ignoring price, discount and tax flag. It follows the
    ''' same True/False contract as Insert.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        Dim _result As Boolean
        Dim _command As New SqlCommand

        With _command
            .CommandText = "spfm_MatriksSupplierItem_Delete"
            .CommandType = CommandType.StoredProcedure
            .Connection = _mainConnection
        End With

        Try
            _command.Parameters.Add("@KdSupplier", _KdSupplier)
            _command.Parameters.Add("@KdBarang", _KdBarang)
            _command.Parameters.Add("@SatuanAlt", _SatuanAlt)

            _mainConnection.Open()

            _command.ExecuteNonQuery()

            _result = True
        Catch ex As Exception
            ExceptionManager.Publish(ex)

        Finally
            _mainConnection.Close()
            _command.Dispose()
        End Try

        Return _result
    End Function

    ''' <summary>
    ''' recStatus is not used by this body. Returns the filled table, which may have zero rows, or
    ''' Nothing if the query or copying a column fails.
    ''' </summary>
    Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As System.Data.DataTable
        Dim _result As DataTable
        Dim _command As New SqlClient.SqlCommand
        With _command
            .CommandText = "spfm_MatriksSupplierItem_selectByKdSupplierKdBarangSatuanAlt"
            .CommandType = CommandType.StoredProcedure
        End With
        Dim _tableName As String = "spfm_MatriksSupplierItem_selectByKdSupplierKdBarangSatuanAlt"
        Dim _table As New DataTable(_tableName)
        Dim _da As New SqlClient.SqlDataAdapter(_command)

        ' The adapter was built from this command, so assigning the connection afterwards still
        ' applies when Fill runs.
        _command.Connection = _mainConnection
        Try
            _command.Parameters.Add("@KdSupplier", _KdSupplier)
            _command.Parameters.Add("@KdBarang", _KdBarang)
            _command.Parameters.Add("@SatuanAlt", _SatuanAlt)

            _mainConnection.Open()
            _da.Fill(_table)

            ' Only the first row is copied into the fields. With no match the fields keep whatever
            ' the caller set, so a miss shows in the returned table's row count, not in the
            ' properties.
            If _table.Rows.Count > 0 Then
                ' Each Item value is converted implicitly to the field's type. A DBNull in any
                ' column throws, the error is published, and Nothing is returned because _result
                ' is assigned only after these lines.
                _KdSupplier = _table.Rows(0).Item("KdSupplier")
                _KdBarang = _table.Rows(0).Item("KdBarang")
                _SatuanAlt = _table.Rows(0).Item("SatuanAlt")
                _Harga = _table.Rows(0).Item("Harga")
                _Diskon = _table.Rows(0).Item("Diskon")
                _fPPN = _table.Rows(0).Item("fPPN")
                _UsrUpdate = _table.Rows(0).Item("UsrUpdate")
            End If
            _result = _table
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            _command.Dispose()
            _da.Dispose()
        End Try
        Return _result
    End Function

    ''' <summary>
    ''' Lists the rows for the current KdBarang without changing any field; returns Nothing on
    ''' error.
    ''' </summary>
    Public Function SelectByKdBarang() As DataTable
        Dim _result As DataTable
        Dim _command As New SqlClient.SqlCommand
        With _command
            .CommandText = "spfm_MatriksSupplierItem_selectByKdBarang"
            .CommandType = CommandType.StoredProcedure
        End With
        Dim _tableName As String = "spfm_MatriksSupplierItem_selectByKdBarang"
        Dim _table As New DataTable(_tableName)
        Dim _da As New SqlClient.SqlDataAdapter(_command)

        _command.Connection = _mainConnection
        Try
            _command.Parameters.Add("@KdBarang", _KdBarang)
            _mainConnection.Open()
            _da.Fill(_table)
            _result = _table
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            _command.Dispose()
            _da.Dispose()
        End Try
        Return _result
    End Function

    ''' <summary>
    ''' Lists the rows for the current KdSupplier without changing any field; returns Nothing on
    ''' error.
    ''' </summary>
    Public Function SelectBySupplier() As DataTable
        Dim _result As DataTable
        Dim _command As New SqlClient.SqlCommand
        With _command
            .CommandText = "spfm_MatriksSupplierItem_selectByKdSupplier"
            .CommandType = CommandType.StoredProcedure
        End With
        Dim _tableName As String = "spfm_MatriksSupplierItem_selectByKdSupplier"
        Dim _table As New DataTable(_tableName)
        Dim _da As New SqlClient.SqlDataAdapter(_command)

        _command.Connection = _mainConnection
        Try
            _command.Parameters.Add("@kdsupplier", _KdSupplier)
            _mainConnection.Open()
            _da.Fill(_table)
            _result = _table
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            _command.Dispose()
            _da.Dispose()
        End Try
        Return _result
    End Function

    ''' <summary>
    ''' Runs the insert procedure once per row inside the inherited transaction, sending only
    ''' supplier, item and unit. Either all rows commit or none do. For example, with three rows and
    ''' a failure on the second, the first insert is rolled back and False is returned.
    ''' </summary>
    Public Function InsertCheck(ByVal detilRow As DataTable) As Boolean
        Dim _result As Boolean
        ' The connection must be open before Begintrans, and each command below is given
        ' _transaction. Without that, ADO.NET rejects a command on a connection that has a pending
        ' local transaction.
        _mainConnection.Open()

        Begintrans()
        Try
            Dim intDtl As Int32 = 0
            ' An empty table skips the loop, commits an empty transaction and returns True.
            Do While detilRow.Rows.Count > intDtl
                Dim commandDtl As New SqlClient.SqlCommand
                With commandDtl
                    .CommandText = "spfm_MatriksSupplierItem_insert"
                    .CommandType = CommandType.StoredProcedure
                    .Connection = _mainConnection
                    .Transaction = _transaction
                End With
                ' Columns are read by name, so detilRow needs KdBarang, kdsupplier and satuanAlt
                ' columns. A missing column throws and rolls back the whole batch.
                _KdBarang = detilRow.Rows(intDtl).Item("KdBarang")
                _KdSupplier = detilRow.Rows(intDtl).Item("kdsupplier")
                _SatuanAlt = detilRow.Rows(intDtl).Item("satuanAlt")

                commandDtl.Parameters.Add("@KdBarang", _KdBarang)
                commandDtl.Parameters.Add("@kdsupplier", _KdSupplier)
                commandDtl.Parameters.Add("@SatuanAlt", _SatuanAlt)
                commandDtl.ExecuteNonQuery()

                commandDtl = Nothing

                intDtl += 1
            Loop

            CommitTrans()

            _result = True
        Catch ex As Exception
            RollBackTrans()
            ExceptionManager.Publish(ex)

        Finally

            _mainConnection.Close()
            _transaction.Dispose()
        End Try

        Return _result
    End Function

    ''' <summary>
    ''' Like InsertCheck, but sends every price field from each row plus the single _UsrUpdate. It
    ''' uses its own connection and transaction built from ConnectionString instead of the inherited
    ''' ones. A Nothing or empty table returns False without touching the database.
    ''' </summary>
    Public Function InsertCheckList(ByVal detilRow As DataTable) As Boolean
        Dim _result As Boolean
        Dim transSQL As SqlTransaction
        Dim connSql As New SqlConnection(ConnectionString)

        If detilRow Is Nothing Then Return False
        If detilRow.Rows.Count = 0 Then Return False

        Dim sqlComm As SqlClient.SqlCommand
        Dim Param As SqlClient.SqlParameterCollection
        Dim strSQL As New StringBuilder
        Dim dtTable As DataTable

        With strSQL
            .Append("spfm_MatriksSupplierItem_Insert")
        End With

        ' Opened outside the Try, so a failure to connect propagates to the caller instead of
        ' returning False.
        connSql.Open()

        Try
            ' Every command joins transSQL, so the rows commit or roll back as a unit.
            transSQL = connSql.BeginTransaction
            dtTable = detilRow

            Dim intDtl As Int32 = 0
            Dim intDT As Boolean = True

            Do While dtTable.Rows.Count > intDtl
                If intDT = True Then
                    sqlComm = New SqlClient.SqlCommand
                    With sqlComm
                        .CommandText = strSQL.ToString
                        .CommandType = CommandType.StoredProcedure
                        .Connection = connSql
                        .Transaction = transSQL
                    End With
                    _KdSupplier = dtTable.Rows(intDtl).Item("kdsupplier")
                    _KdBarang = dtTable.Rows(intDtl).Item("KdBarang")
                    _SatuanAlt = dtTable.Rows(intDtl).Item("SatuanAlt")
                    ' Harga, Diskon and fPPN are converted to Decimal and Boolean. A DBNull or
                    ' unconvertible value throws and rolls back every row already inserted.
                    _Harga = dtTable.Rows(intDtl).Item("Harga")
                    _Diskon = dtTable.Rows(intDtl).Item("Diskon")
                    _fPPN = dtTable.Rows(intDtl).Item("fPPN")

                    With sqlComm
                        Param = .Parameters
                        Param.Add("@KdSupplier", _KdSupplier)
                        Param.Add("@KdBarang", _KdBarang)
                        Param.Add("@SatuanAlt", _SatuanAlt)
                        Param.Add("@Harga", _Harga)
                        Param.Add("@Diskon", _Diskon)
                        Param.Add("@fPPN", _fPPN)
                        Param.Add("@UsrUpdate", _UsrUpdate)
                    End With

                    sqlComm.ExecuteNonQuery()
                End If

                intDtl += 1
            Loop
            dtTable = Nothing
            transSQL.Commit()
            _result = True
        Catch ex As Exception
            transSQL.Rollback()
            ' Errors here are published; a SqlException is also kept in _Ex, and any other
            ' exception leaves _Ex as Nothing. The caller sees False.
            _Ex = TryCast(ex, SqlException)
            ExceptionManager.Publish(ex)

        Finally
            ' The caller's DataTable is disposed here on success and on failure alike, so callers
            ' should not count on using it after this call.
            If Not detilRow Is Nothing Then detilRow.Dispose()
            detilRow = Nothing
            If Not connSql Is Nothing Then
                If connSql.State = ConnectionState.Open Then
                    connSql.Close()
                End If
            End If

            connSql.Dispose()
            connSql = Nothing
        End Try
        Return _result
    End Function


    ''' <summary>
    ''' Mirrors InsertCheck with the delete procedure: one delete per row in a single inherited
    ''' transaction, all or nothing. An empty table commits nothing and returns True.
    ''' </summary>
    Public Function DeleteCheck(ByVal detilRow As DataTable) As Boolean
        Dim _result As Boolean
        _mainConnection.Open()

        Begintrans()
        Try
            Dim intDtl As Int32 = 0
            Do While detilRow.Rows.Count > intDtl
                Dim commandDtl As New SqlClient.SqlCommand
                With commandDtl
                    .CommandText = "spfm_MatriksSupplierItem_Delete"
                    .CommandType = CommandType.StoredProcedure
                    .Connection = _mainConnection
                    .Transaction = _transaction
                End With
                ' Rows need KdBarang, kdsupplier and SatuanAlt columns. When the loop ends, the
                ' fields hold the last row's key.
                _KdBarang = detilRow.Rows(intDtl).Item("KdBarang")
                _KdSupplier = detilRow.Rows(intDtl).Item("kdsupplier")
                _SatuanAlt = detilRow.Rows(intDtl).Item("SatuanAlt")

                commandDtl.Parameters.Add("@KdBarang", _KdBarang)
                commandDtl.Parameters.Add("@kdsupplier", _KdSupplier)
                commandDtl.Parameters.Add("@SatuanAlt", _SatuanAlt)
                commandDtl.ExecuteNonQuery()

                commandDtl = Nothing

                intDtl += 1
            Loop

            CommitTrans()

            _result = True
        Catch ex As Exception
            RollBackTrans()
            ExceptionManager.Publish(ex)

        Finally

            _mainConnection.Close()
            _transaction.Dispose()
        End Try

        Return _result
    End Function

#Region "property"

    ''' <summary>
    ''' The properties are plain pass-throughs with no validation, and the data methods read them
    ''' exactly as stored.
    ''' </summary>
    Public Property KdBarang() As String
        Get
            Return _KdBarang
        End Get
        Set(ByVal Value As String)
            _KdBarang = Value
        End Set
    End Property
    Public Property KdSupplier() As String
        Get
            Return _KdSupplier
        End Get
        Set(ByVal Value As String)
            _KdSupplier = Value
        End Set
    End Property
    Public Property SatuanAlt() As String
        Get
            Return _SatuanAlt
        End Get
        Set(ByVal Value As String)
            _SatuanAlt = Value
        End Set
    End Property
    Public Property Harga() As Decimal
        Get
            Return _Harga
        End Get
        Set(ByVal Value As Decimal)
            _Harga = Value
        End Set
    End Property
    Public Property Diskon() As Decimal
        Get
            Return _Diskon
        End Get
        Set(ByVal Value As Decimal)
            _Diskon = Value
        End Set
    End Property
    Public Property fPPN() As Boolean
        Get
            Return _fPPN
        End Get
        Set(ByVal Value As Boolean)
            _fPPN = Value
        End Set
    End Property
    Public Property UsrUpdate() As String
        Get
            Return _UsrUpdate
        End Get
        Set(ByVal Value As String)
            _UsrUpdate = Value
        End Set
    End Property


#End Region

End Class
End Namespace
