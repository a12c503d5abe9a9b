' Reads and writes receipt detail lines through SQL Server stored procedures, one command per
' method call. The caller first fills the key and value properties. Each method then copies the
' fields it needs into parameters, opens the _mainConnection inherited from BRInteractionBase,
' runs the procedure and closes the connection in a Finally block. Write methods return True on
' success and select methods return a DataTable named fm_dtterima; on an exception each one
' publishes it through ExceptionManager and falls through to its default result, False or Nothing.
' Several selects also copy columns of the first returned row back into the fields, so after such
' a call the property values may come from the database rather than from the caller.
Option Strict Off
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes

Imports DRAVANIX.Common
Imports DRAVANIX.SystemFrameWork
Imports DRAVANIX.BussinessRules

Namespace BussinessRules
''' <summary>
''' Every field is a SqlTypes structure whose default value is Null, so a field that was never set
''' or loaded reaches the procedures as a database NULL.
''' </summary>
Public Class penerimaanDT
    Inherits BRInteractionBase

#Region "private member variables"
    ''' <summary>
    ''' _posting and _bonus are sent as Bit parameters; unlike most value properties, the setters of
    ''' these flags accept Null.
    ''' </summary>
    Private _posting, _bonus, _ppn As SqlBoolean

    ''' <summary>
    ''' These travel as fixed Char parameters: 10 characters for noterima, kdbarang, satuan, nopesan
    ''' and the supplier code, 20 for nobatch and 8 for expired.
    ''' </summary>
    Private _nobatch, _nopesan, _noterima, _kdbarang, _satuan, _KdSupplier, _expired As SqlString

    ''' <summary>
    ''' These are sent as Float parameters of size 8, so the quantity, the factor, the lebih value
    ''' and both percentage discounts travel as doubles rather than decimals.
    ''' </summary>
    Private _lebih, _faktor, _qtyterima, _diskonpc, _diskonpc2 As SqlDouble

    ''' <summary>
    ''' These are sent as Money parameters with precision 19 and scale 4, matching the four decimal
    ''' places a SqlMoney keeps.
    ''' </summary>
    Private _diskonrp2, _diskonrp, _harga, _harga2, _kurs As SqlMoney
    ''' <summary>
    ''' The two GUIDs play different roles. Delete and SelectOne find a line by Noterima plus
    ''' _counterterima, while Insert sends only _counter. Update and UpdateTF send both, each under
    ''' its own parameter name.
    ''' </summary>
    Private _counter, _counterterima As SqlGuid

    Private _NewTRNumber As String
    Private _Ex As System.Exception
    Private _hpr As SqlMoney
    ''' <summary>
    ''' All six are SqlBoolean despite the split As clauses. SelectForValidatePenerimaan fills them
    ''' in pairs; otherwise they change only through setters that accept Null.
    ''' </summary>
    Private _fKonfirmQtyLebih, _fKonfirmQtyLebih1, _fKonfirmHarga As SqlBoolean, _fKonfirmHarga1, _fKonfirmTender As SqlBoolean, _fKonfirmTender1 As SqlBoolean

#End Region

#Region "constructor"
    ''' <summary>
    ''' Runs only the base constructor and initialises no field of its own, so every field starts as
    ''' Null.
    ''' </summary>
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

#End Region

    ''' <summary>
    ''' Adds one receipt line through spfm_PenerimaanDt_Insert from eighteen fields; it sends
    ''' _counter but not _counterterima. It returns True once ExecuteNonQuery finishes. If adding a
    ''' parameter, opening or executing throws, the exception is published and the function ends
    ''' without a Return, which yields False.
    ''' </summary>
    Public Overrides Function Insert() As Boolean
        Dim sqlCmd As New SqlCommand

        ' Setup the command to execute the stored procedure.
        sqlCmd.CommandText = "spfm_PenerimaanDt_Insert"
        ' Use base class' connection object defined in BRBase
        sqlCmd.CommandType = CommandType.StoredProcedure
        ' The command borrows the inherited connection instead of owning one. Finally disposes
        ' only the command, and Close hands the connection back in a closed state so the next
        ' method can Open it again.
        sqlCmd.Connection = _mainConnection

        ' Setup the parameters for the stored procedure

        Try
            ' Arguments are name, type, size, direction, nullable flag, precision, scale, source
            ' column, row version and value. For a direct procedure call the source column and
            ' DataRowVersion.Proposed play no part; they matter only to DataAdapter updates.
            sqlCmd.Parameters.Add(New SqlParameter("@snoterima", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noterima))
            sqlCmd.Parameters.Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))
            sqlCmd.Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdbarang))
            sqlCmd.Parameters.Add(New SqlParameter("@ssatuan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _satuan))
            sqlCmd.Parameters.Add(New SqlParameter("@fqtyterima", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtyterima))
            sqlCmd.Parameters.Add(New SqlParameter("@ffaktor", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _faktor))
            sqlCmd.Parameters.Add(New SqlParameter("@curharga", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _harga))
            sqlCmd.Parameters.Add(New SqlParameter("@sexpired", SqlDbType.Char, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _expired))
            sqlCmd.Parameters.Add(New SqlParameter("@fdiskonpc", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _diskonpc))
            sqlCmd.Parameters.Add(New SqlParameter("@curdiskonrp", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _diskonrp))
            sqlCmd.Parameters.Add(New SqlParameter("@fdiskonpc2", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _diskonpc2))
            sqlCmd.Parameters.Add(New SqlParameter("@curdiskonrp2", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _diskonrp2))
            sqlCmd.Parameters.Add(New SqlParameter("@snobatch", SqlDbType.Char, 20, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobatch))
            sqlCmd.Parameters.Add(New SqlParameter("@bposting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _posting))
            sqlCmd.Parameters.Add(New SqlParameter("@flebih", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _lebih))
            sqlCmd.Parameters.Add(New SqlParameter("@snopesan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nopesan))
            sqlCmd.Parameters.Add(New SqlParameter("@bbonus", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _bonus))
            sqlCmd.Parameters.Add(New SqlParameter("@curharga2", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _harga2))
            ' The connection is opened only after every parameter is added, so a failure while
            ' building parameters never leaves it open. Close in Finally is then a no-op on the
            ' already closed connection. Open also throws if the connection is already open, so
            ' two calls on one instance must not overlap.
            _mainConnection.Open()
            sqlCmd.ExecuteNonQuery()
            ' Return True still passes through Finally, so the connection is closed before the
            ' caller sees the result.
            Return True
        Catch ex As Exception
            ' After publishing, control reaches End Function with no Return, giving the Boolean
            ' default False; the caller receives no exception.
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            sqlCmd.Dispose()
        End Try

    End Function

    Public Overrides Function Update() As Boolean
        Dim sqlCmd As New SqlCommand

        ' Setup the command to execute the stored procedure.
        sqlCmd.CommandText = "spfm_PenerimaanDt_Update"
        ' Use base class' connection object defined in BRBase

        sqlCmd.CommandType = CommandType.StoredProcedure
        sqlCmd.Connection = _mainConnection

        ' Setup the parameters for the stored procedure
        Try
            ' Every field is sent whether or not the caller set it, so an object that wasn't
            ' loaded first passes NULL for each unset value.
            sqlCmd.Parameters.Add(New SqlParameter("@snoterima", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noterima))
            sqlCmd.Parameters.Add(New SqlParameter("@guidcounterterima", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counterterima))
            sqlCmd.Parameters.Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))
            sqlCmd.Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdbarang))
            sqlCmd.Parameters.Add(New SqlParameter("@ssatuan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _satuan))
            sqlCmd.Parameters.Add(New SqlParameter("@fqtyterima", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtyterima))
            sqlCmd.Parameters.Add(New SqlParameter("@ffaktor", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _faktor))
            sqlCmd.Parameters.Add(New SqlParameter("@curharga", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _harga))
            sqlCmd.Parameters.Add(New SqlParameter("@sexpired", SqlDbType.Char, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _expired))
            sqlCmd.Parameters.Add(New SqlParameter("@fdiskonpc", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _diskonpc))
            sqlCmd.Parameters.Add(New SqlParameter("@curdiskonrp", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _diskonrp))
            sqlCmd.Parameters.Add(New SqlParameter("@fdiskonpc2", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _diskonpc2))
            sqlCmd.Parameters.Add(New SqlParameter("@curdiskonrp2", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _diskonrp2))
            sqlCmd.Parameters.Add(New SqlParameter("@snobatch", SqlDbType.Char, 20, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobatch))
            sqlCmd.Parameters.Add(New SqlParameter("@bposting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _posting))
            sqlCmd.Parameters.Add(New SqlParameter("@flebih", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _lebih))
            sqlCmd.Parameters.Add(New SqlParameter("@snopesan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nopesan))
            sqlCmd.Parameters.Add(New SqlParameter("@bbonus", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _bonus))
            sqlCmd.Parameters.Add(New SqlParameter("@curharga2", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _harga2))
            _mainConnection.Open()
            sqlCmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            sqlCmd.Dispose()
        End Try

    End Function

    Public Function UpdateTF() As Boolean
        Dim sqlCmd As New SqlCommand

        ' Setup the command to execute the stored procedure.
        sqlCmd.CommandText = "spfm_PenerimaanDt_UpdateTF"
        ' Use base class' connection object defined in BRBase

        sqlCmd.CommandType = CommandType.StoredProcedure
        sqlCmd.Connection = _mainConnection

        ' Setup the parameters for the stored procedure
        Try
            sqlCmd.Parameters.Add(New SqlParameter("@snoterima", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noterima))
            sqlCmd.Parameters.Add(New SqlParameter("@guidcounterterima", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counterterima))
            sqlCmd.Parameters.Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))
            sqlCmd.Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdbarang))
            sqlCmd.Parameters.Add(New SqlParameter("@ssatuan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _satuan))
            sqlCmd.Parameters.Add(New SqlParameter("@fqtyterima", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtyterima))
            sqlCmd.Parameters.Add(New SqlParameter("@ffaktor", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _faktor))
            sqlCmd.Parameters.Add(New SqlParameter("@curharga", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _harga))
            sqlCmd.Parameters.Add(New SqlParameter("@sexpired", SqlDbType.Char, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _expired))
            sqlCmd.Parameters.Add(New SqlParameter("@fdiskonpc", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _diskonpc))
            sqlCmd.Parameters.Add(New SqlParameter("@curdiskonrp", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _diskonrp))
            sqlCmd.Parameters.Add(New SqlParameter("@fdiskonpc2", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _diskonpc2))
            sqlCmd.Parameters.Add(New SqlParameter("@curdiskonrp2", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _diskonrp2))
            sqlCmd.Parameters.Add(New SqlParameter("@snobatch", SqlDbType.Char, 20, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobatch))
            sqlCmd.Parameters.Add(New SqlParameter("@bposting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _posting))
            sqlCmd.Parameters.Add(New SqlParameter("@flebih", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _lebih))
            sqlCmd.Parameters.Add(New SqlParameter("@snopesan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nopesan))
            sqlCmd.Parameters.Add(New SqlParameter("@bbonus", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _bonus))
            _mainConnection.Open()
            sqlCmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            sqlCmd.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Removes one line identified by Noterima together with CounterTerima; no other field is read.
    ''' A CounterTerima that was never set is sent as NULL.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        Dim sqlCmd As New SqlCommand

        ' Setup the command to execute the stored procedure.
        sqlCmd.CommandText = "spfm_PenerimaanDt_Delete"
        ' Use base class' connection object defined in BRBase
        sqlCmd.CommandType = CommandType.StoredProcedure
        sqlCmd.Connection = _mainConnection

        ' Setup the parameters for the stored procedure

        Try
            sqlCmd.Parameters.Add(New SqlParameter("@snoterima", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noterima))
            sqlCmd.Parameters.Add(New SqlParameter("@guidcounterterima", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counterterima))
            _mainConnection.Open()
            sqlCmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            sqlCmd.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Sends only Noterima, to spfm_PenerimaanDt_DeleteByNoTerima. Unlike Delete it doesn't narrow
    ''' by CounterTerima, so it reaches every line the procedure matches for that receipt number.
    ''' </summary>
    Public Function DeleteBynoTerima() As Boolean
        Dim sqlCmd As New SqlCommand

        ' Setup the command to execute the stored procedure.
        sqlCmd.CommandText = "spfm_PenerimaanDt_DeleteByNoTerima"
        ' Use base class' connection object defined in BRBase
        sqlCmd.CommandType = CommandType.StoredProcedure
        sqlCmd.Connection = _mainConnection

        ' Setup the parameters for the stored procedure

        Try
            sqlCmd.Parameters.Add(New SqlParameter("@snoterima", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noterima))
            _mainConnection.Open()
            sqlCmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            sqlCmd.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Looks up rows by Noterima and Kdbarang. As with every select here, it fills a fresh
    ''' DataTable named fm_dtterima. On an exception the table is dropped and the function returns
    ''' Nothing, so callers must test for Nothing before reading Rows.
    ''' </summary>
    Public Function SelectForValidationBonus() As DataTable
        Dim selectCmd As New SqlCommand()
        selectCmd.CommandText = "spfm_PenerimaanDt_SelectForValidationBonus"
        selectCmd.CommandType = CommandType.StoredProcedure
        Dim selectData As New DataTable("fm_dtterima")
        ' The adapter is bound to the command before the connection is attached. This order works
        ' because Fill reads selectCmd.Connection only when it runs.
        Dim selectAdapter As New SqlDataAdapter(selectCmd)
        selectCmd.Connection = _mainConnection
        Try
            selectCmd.Parameters.Add(New SqlParameter("@snoterima", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noterima))
            selectCmd.Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdbarang))
            ' Fill leaves an already open connection open, which is why Finally closes it
            ' explicitly rather than relying on the adapter.
            _mainConnection.Open()
            selectAdapter.Fill(selectData)
            Return selectData
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            selectCmd.Dispose()
            selectAdapter.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Narrows by Noterima, Kdbarang and the 20-character Nobatch. It returns the matching rows as
    ''' they come and loads nothing back into the fields.
    ''' </summary>
    Public Function SelectByKdBarangNoBatch() As DataTable
        Dim selectCmd As New SqlCommand()
        selectCmd.CommandText = "spfm_PenerimaanDt_SelectByKdBarangNoBatch"
        selectCmd.CommandType = CommandType.StoredProcedure
        Dim selectData As New DataTable("fm_dtterima")
        Dim selectAdapter As New SqlDataAdapter(selectCmd)
        selectCmd.Connection = _mainConnection
        Try
            selectCmd.Parameters.Add(New SqlParameter("@snoterima", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noterima))
            selectCmd.Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdbarang))
            selectCmd.Parameters.Add(New SqlParameter("@snobatch", SqlDbType.Char, 20, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobatch))
            _mainConnection.Open()
            selectAdapter.Fill(selectData)
            Return selectData
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            selectCmd.Dispose()
            selectAdapter.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Adds Expired to the three keys of SelectByKdBarangNoBatch. Expired is a string field, not a
    ''' date, and is passed as Char of size 8.
    ''' </summary>
    Public Function SelectByKdBarangNoBatchExpired() As DataTable
        Dim selectCmd As New SqlCommand()
        selectCmd.CommandText = "spfm_PenerimaanDt_SelectByKdBarangNoBatchExpired"
        selectCmd.CommandType = CommandType.StoredProcedure
        Dim selectData As New DataTable("fm_dtterima")
        Dim selectAdapter As New SqlDataAdapter(selectCmd)
        selectCmd.Connection = _mainConnection
        Try
            selectCmd.Parameters.Add(New SqlParameter("@snoterima", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noterima))
            selectCmd.Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdbarang))
            selectCmd.Parameters.Add(New SqlParameter("@snobatch", SqlDbType.Char, 20, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobatch))
            selectCmd.Parameters.Add(New SqlParameter("@sexpired", SqlDbType.Char, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _expired))
            _mainConnection.Open()
            selectAdapter.Fill(selectData)
            Return selectData
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            selectCmd.Dispose()
            selectAdapter.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Sends the same four keys as the previous method plus CounterTerima. SqlClient binds stored
    ''' procedure parameters by name, so the names must agree with the procedure while their order
    ''' in the collection doesn't matter.
    ''' </summary>
    Public Function SelectByKdBarangNoBatchExpiredWithCounter() As DataTable
        Dim selectCmd As New SqlCommand()
        selectCmd.CommandText = "spfm_PenerimaanDt_SelectByKdBarangNoBatchExpiredWithCounter"
        selectCmd.CommandType = CommandType.StoredProcedure
        Dim selectData As New DataTable("fm_dtterima")
        Dim selectAdapter As New SqlDataAdapter(selectCmd)
        selectCmd.Connection = _mainConnection
        Try
            selectCmd.Parameters.Add(New SqlParameter("@snoterima", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noterima))
            selectCmd.Parameters.Add(New SqlParameter("@guidcounterterima", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counterterima))
            selectCmd.Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdbarang))
            selectCmd.Parameters.Add(New SqlParameter("@snobatch", SqlDbType.Char, 20, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobatch))
            selectCmd.Parameters.Add(New SqlParameter("@sexpired", SqlDbType.Char, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _expired))
            _mainConnection.Open()
            selectAdapter.Fill(selectData)
            Return selectData
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            selectCmd.Dispose()
            selectAdapter.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Uses Counter, not CounterTerima, alongside Noterima, Kdbarang and Nobatch. The two GUID
    ''' fields aren't interchangeable, because each procedure receives a differently named
    ''' parameter.
    ''' </summary>
    Public Function SelectByCounterKdBarangNoBatch() As DataTable
        Dim selectCmd As New SqlCommand()
        selectCmd.CommandText = "spfm_PenerimaanDt_SelectByCounterKdBarangNoBatch"
        selectCmd.CommandType = CommandType.StoredProcedure
        Dim selectData As New DataTable("fm_dtterima")
        Dim selectAdapter As New SqlDataAdapter(selectCmd)
        selectCmd.Connection = _mainConnection
        Try
            selectCmd.Parameters.Add(New SqlParameter("@snoterima", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noterima))
            selectCmd.Parameters.Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))
            selectCmd.Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdbarang))
            selectCmd.Parameters.Add(New SqlParameter("@snobatch", SqlDbType.Char, 20, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobatch))
            _mainConnection.Open()
            selectAdapter.Fill(selectData)
            Return selectData
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            selectCmd.Dispose()
            selectAdapter.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Takes no parameters, so its result doesn't depend on any field of this object.
    ''' </summary>
    Public Function SelectForKonfirmasiPenerimaan() As DataTable
        Dim selectCmd As New SqlCommand()
        selectCmd.CommandText = "spfm_PenerimaanDt_SelectForKonfirmasiPenerimaan"
        selectCmd.CommandType = CommandType.StoredProcedure
        Dim selectData As New DataTable("fm_dtterima")
        Dim selectAdapter As New SqlDataAdapter(selectCmd)
        selectCmd.Connection = _mainConnection
        Try
            _mainConnection.Open()
            selectAdapter.Fill(selectData)
            Return selectData
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            selectCmd.Dispose()
            selectAdapter.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Also takes no parameters. The brackets around the procedure name quote the identifier and
    ''' name the same procedure as the bare name would.
    ''' </summary>
    Public Function ApprovalPemesanan() As DataTable
        Dim selectCmd As New SqlCommand()
        selectCmd.CommandText = "[spfm_aprovalpemesanan]"
        selectCmd.CommandType = CommandType.StoredProcedure
        Dim selectData As New DataTable("fm_dtterima")
        Dim selectAdapter As New SqlDataAdapter(selectCmd)
        selectCmd.Connection = _mainConnection
        Try
            _mainConnection.Open()
            selectAdapter.Fill(selectData)
            Return selectData
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            selectCmd.Dispose()
            selectAdapter.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Like ApprovalPemesanan but filtered by KdSupplier, the only method that sends that field.
    ''' Its setter doesn't reject Null, so an unset supplier goes as NULL.
    ''' </summary>
    Public Function ApprovalPemesananBySupplier() As DataTable
        Dim selectCmd As New SqlCommand()
        selectCmd.CommandText = "[spfm_aprovalpemesananBySupplier]"
        selectCmd.CommandType = CommandType.StoredProcedure
        Dim selectData As New DataTable("fm_dtterima")
        Dim selectAdapter As New SqlDataAdapter(selectCmd)
        selectCmd.Connection = _mainConnection
        Try
            selectCmd.Parameters.Add(New SqlParameter("@kdsupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _KdSupplier))
            _mainConnection.Open()
            selectAdapter.Fill(selectData)
            Return selectData
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            selectCmd.Dispose()
            selectAdapter.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Runs spfm_ReturPemb_SalinRetur with Noterima alone and returns whatever rows it yields,
    ''' loading nothing back into the fields.
    ''' </summary>
    Public Function SelectForReturPemb(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        Dim selectCmd As New SqlCommand()
        selectCmd.CommandText = "spfm_ReturPemb_SalinRetur"
        selectCmd.CommandType = CommandType.StoredProcedure
        Dim selectData As New DataTable("fm_dtterima")
        Dim selectAdapter As New SqlDataAdapter(selectCmd)
        selectCmd.Connection = _mainConnection
        Try
            selectCmd.Parameters.Add(New SqlParameter("@snoterima", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noterima))
            _mainConnection.Open()
            selectAdapter.Fill(selectData)
            Return selectData
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            selectCmd.Dispose()
            selectAdapter.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Returns the whole result of spfm_PenerimaanDt_SelectAll. No field filters it, so the table
    ''' holds every row the procedure yields.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable
        Dim selectCmd As New SqlCommand()
        selectCmd.CommandText = "spfm_PenerimaanDt_SelectAll"
        selectCmd.CommandType = CommandType.StoredProcedure
        Dim selectData As New DataTable("fm_dtterima")
        Dim selectAdapter As New SqlDataAdapter(selectCmd)
        selectCmd.Connection = _mainConnection
        Try
            _mainConnection.Open()
            selectAdapter.Fill(selectData)
            Return selectData
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            selectCmd.Dispose()
            selectAdapter.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Loads the row of the current Noterima and CounterTerima into the fields. Returns the table,
    ''' empty when no row matches, or Nothing when an error was published.
    ''' </summary>
    Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        ' ExecuteTable receives the procedure name and the two key parameters declared with the
        ' same Char(10) and UniqueIdentifier types the other methods use.
        Dim table As DataTable = ExecuteTable("spfm_PenerimaanDt_SelectOne", _
            New SqlParameter("@snoterima", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noterima), _
            New SqlParameter("@guidcounterterima", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counterterima))
        ' Only the first row is read, and any further matching row is ignored. A column holding
        ' DBNull leaves the field's earlier value in place instead of resetting it to Null, so
        ' values from a previous load can survive into the next Update.
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            With table.Rows(0)
                If Not IsDBNull(.Item("noterima")) Then _noterima = CStr(.Item("noterima"))
                ' The GUID column is cast to Guid and widened to SqlGuid on assignment. CDec, CDbl
                ' and CStr below rely on the same implicit conversions into SqlMoney, SqlDouble
                ' and SqlString.
                If Not IsDBNull(.Item("counter")) Then _counter = CType(.Item("counter"), Guid)
                If Not IsDBNull(.Item("kdbarang")) Then _kdbarang = CStr(.Item("kdbarang"))
                If Not IsDBNull(.Item("satuan")) Then _satuan = CStr(.Item("satuan"))
                If Not IsDBNull(.Item("qtyterima")) Then _qtyterima = CDbl(.Item("qtyterima"))
                If Not IsDBNull(.Item("faktor")) Then _faktor = CDbl(.Item("faktor"))
                If Not IsDBNull(.Item("harga")) Then _harga = CDec(.Item("harga"))
                If Not IsDBNull(.Item("expired")) Then _expired = CStr(.Item("expired"))
                If Not IsDBNull(.Item("diskonpc")) Then _diskonpc = CDbl(.Item("diskonpc"))
                If Not IsDBNull(.Item("diskonrp")) Then _diskonrp = CDec(.Item("diskonrp"))
                If Not IsDBNull(.Item("diskonpc2")) Then _diskonpc2 = CDbl(.Item("diskonpc2"))
                If Not IsDBNull(.Item("diskonrp2")) Then _diskonrp2 = CDec(.Item("diskonrp2"))
                If Not IsDBNull(.Item("nobatch")) Then _nobatch = CStr(.Item("nobatch"))
                ' CBool fills the SqlBoolean field directly. posting and bonus are loaded here,
                ' but no column is read for Ppn, Kurs, KdSupplier or hpr, which keep their prior
                ' values.
                If Not IsDBNull(.Item("posting")) Then _posting = CBool(.Item("posting"))
                If Not IsDBNull(.Item("lebih")) Then _lebih = CDbl(.Item("lebih"))
                If Not IsDBNull(.Item("nopesan")) Then _nopesan = CStr(.Item("nopesan"))
                If Not IsDBNull(.Item("bonus")) Then _bonus = CBool(.Item("bonus"))
                If Not IsDBNull(.Item("harga2")) Then _harga2 = CDec(.Item("harga2"))
                ' Among the loaders in this class, only this one sets CounterTerima, overwriting
                ' the key with the stored value.
                If Not IsDBNull(.Item("counterterima")) Then _counterterima = CType(.Item("counterterima"), Guid)
            End With
        End If
        Return table
    End Function

    ''' <summary>
    ''' Sends Noterima, Kdbarang and hpr to spfm_PenerimaanDt_UpdateHpr and runs it through Fill, so
    ''' its return is a table. If the procedure yields no result set the table comes back empty; on
    ''' failure the function returns Nothing.
    ''' </summary>
    Public Function UpdateHpr() As DataTable
        Dim selectCmd As New SqlCommand()
        selectCmd.CommandText = "spfm_PenerimaanDt_UpdateHpr"
        selectCmd.CommandType = CommandType.StoredProcedure
        Dim selectData As New DataTable("fm_dtterima")
        Dim selectAdapter As New SqlDataAdapter(selectCmd)
        selectCmd.Connection = _mainConnection
        Try
            selectCmd.Parameters.Add(New SqlParameter("@snoterima", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noterima))
            selectCmd.Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdbarang))
            ' hpr travels as Money with scale 4. Its setter rejects Null, but a field that was
            ' never set is still Null and goes as NULL.
            selectCmd.Parameters.Add(New SqlParameter("@shpr", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hpr))
            _mainConnection.Open()
            selectAdapter.Fill(selectData)
            Return selectData
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            selectCmd.Dispose()
            selectAdapter.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Uses the same Noterima and Kdbarang lookup as SelectForValidationBonus against another
    ''' procedure, and loads nothing back.
    ''' </summary>
    Public Function SelectForValidasiFaktor() As DataTable
        Dim selectCmd As New SqlCommand()
        selectCmd.CommandText = "spfm_PenerimaanDt_SelectForValidasiFaktor"
        selectCmd.CommandType = CommandType.StoredProcedure
        Dim selectData As New DataTable("fm_dtterima")
        Dim selectAdapter As New SqlDataAdapter(selectCmd)
        selectCmd.Connection = _mainConnection
        Try
            selectCmd.Parameters.Add(New SqlParameter("@snoterima", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noterima))
            selectCmd.Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdbarang))
            _mainConnection.Open()
            selectAdapter.Fill(selectData)
            Return selectData
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            selectCmd.Dispose()
            selectAdapter.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' The lines of receipt Noterima; the first line fills Counter and Kdbarang.
    ''' </summary>
    Public Function SelectByNoTerima(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        ' The two-argument SqlParameter infers its type from the SqlString value instead of
        ' declaring Char(10) as the Try-based methods do. ExecuteTable then runs the procedure.
        Dim table As DataTable = ExecuteTable("spfm_PenerimaanDt_SelectByNoTerima", New SqlParameter("@snoterima", _noterima))
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            With table.Rows(0)
                ' Only the first line of the receipt feeds the fields, so with several lines
                ' Counter describes the first one only. Counter keeps its old value when the
                ' column holds DBNull.
                If Not IsDBNull(.Item("counter")) Then _counter = New SqlGuid(CType(.Item("counter"), Guid))
                ' Kdbarang is assigned straight from ProcessNull.GetString, so it bypasses the
                ' property's Null check, unlike Counter above, which IsDBNull guards.
                _kdbarang = ProcessNull.GetString(.Item("kdbarang"))
            End With
        End If
        Return table
    End Function

    ''' <summary>
    ''' The line of item Kdbarang in receipt Noterima; the first row fills Satuan, Qtyterima and
    ''' Faktor.
    ''' </summary>
    Public Function SelectByKdBarang() As DataTable
        ' Both keys are passed with inferred types. The first returned row then updates Satuan,
        ' Qtyterima and Faktor and leaves every price and discount field as it was.
        Dim table As DataTable = ExecuteTable("spfm_PenerimaanDt_SelectByKdBarang", New SqlParameter("@snoterima", _noterima), New SqlParameter("@skdbarang", _kdbarang))
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            With table.Rows(0)
                _satuan = ProcessNull.GetString(.Item("satuan"))
                _qtyterima = ProcessNull.GetDouble(.Item("qtyterima"))
                _faktor = ProcessNull.GetDouble(.Item("faktor"))
            End With
        End If
        Return table
    End Function

    ''' <summary>
    ''' The quantity of item Kdbarang received in Noterima that a purchase return may take back,
    ''' into Qtyterima and Faktor.
    ''' </summary>
    Public Function SelectQtyForReturByKdBarang() As DataTable
        ' Uses the same two keys as SelectByKdBarang, but only Qtyterima and Faktor are refreshed;
        ' Satuan keeps whatever it held. So after this call Qtyterima may hold the returnable
        ' amount rather than the received one.
        Dim table As DataTable = ExecuteTable("spfm_PenerimaanDt_SelectQtyForReturByKdBarang", New SqlParameter("@snoterima", _noterima), New SqlParameter("@skdbarang", _kdbarang))
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            With table.Rows(0)
                _qtyterima = ProcessNull.GetDouble(.Item("qtyterima"))
                _faktor = ProcessNull.GetDouble(.Item("faktor"))
            End With
        End If
        Return table
    End Function

    ''' <summary>
    ''' The price, quantity and tender confirmations of receipt Noterima: the first row fills the
    ''' six fKonfirm flags (each pair is "differs" and "not yet confirmed").
    ''' </summary>
    Public Function SelectForValidatePenerimaan() As DataTable
        ' Only Noterima is sent. On an empty or failed result no flag is touched, so each of the
        ' six keeps the value it had before the call.
        Dim table As DataTable = ExecuteTable("spfm_PenerimaanDt_SelectForValidatePenerimaan", New SqlParameter("@snoterima", _noterima))
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            With table.Rows(0)
                ' Each flag comes from its own lower-case column, so a renamed column in the
                ' procedure's result would stop the matching field from loading.
                _fKonfirmHarga = ProcessNull.GetBoolean(.Item("fkonfirmharga"))
                _fKonfirmHarga1 = ProcessNull.GetBoolean(.Item("fkonfirmharga1"))
                _fKonfirmQtyLebih = ProcessNull.GetBoolean(.Item("fkonfirmqtylebih"))
                _fKonfirmQtyLebih1 = ProcessNull.GetBoolean(.Item("fkonfirmqtylebih1"))
                _fKonfirmTender = ProcessNull.GetBoolean(.Item("fkonfirmtender"))
                _fKonfirmTender1 = ProcessNull.GetBoolean(.Item("fkonfirmtender1"))
            End With
        End If
        Return table
    End Function

    ''' <summary>
    ''' Copies the order lines in <paramref name="rows"/> into receipt <paramref name="noterima"/>,
    ''' all in one transaction.
    ''' </summary>
    Public Function InsertSalinPesanan(ByVal rows As DataTable, ByVal tgl As Date, ByVal user As String, ByVal noterima As String) As Boolean
        ' The three fixed parameters are built once and passed to ExecuteEachRow together with
        ' rows, with tgl and user going as @lupdate1 and @updater. No instance field is read: the
        ' receipt number comes from the noterima argument, not from Noterima.
        Return ExecuteEachRow("spfm_PenerimaanDt_InsertSalinPesanan", rows, New SqlParameter("@noterima", noterima), New SqlParameter("@lupdate1", tgl), New SqlParameter("@updater", user))
    End Function

    ''' <summary>
    ''' Cancels the order lines in <paramref name="rows"/> (nopesan, counter, kdbarang) in one
    ''' transaction; Nopesan is left at the order of the last line.
    ''' </summary>
    Public Function UpdateStatusPesanan(ByVal rows As DataTable) As Boolean
        ' Reads nopesan from the last row at index Count - 1; with three rows that is Rows(2). An
        ' empty table leaves Nopesan unchanged. rows must not be Nothing, because .Rows is touched
        ' before any check.
        If rows.Rows.Count > 0 Then _nopesan = ProcessNull.GetString(rows.Rows(rows.Rows.Count - 1)("nopesan"))
        ' No fixed parameters are added here, so whatever the procedure needs must come from each
        ' row of the table.
        Return ExecuteEachRow("spfm_PesananDt_UpdateStatusPesanan", rows)
    End Function

#Region "class properties"

    ''' <summary>
    ''' This is the key for nearly every call. Null is refused with ArgumentOutOfRangeException, but
    ''' SelectOne writes the field directly and never passes through this check.
    ''' </summary>
    Public Property Noterima() As SqlString
        Get
            Return _noterima
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Noterima", "Noterima can't be NULL")
            Else
                _noterima = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Unlike most string properties this one has no Null check; only ApprovalPemesananBySupplier
    ''' reads it.
    ''' </summary>
    Public Property KdSupplier() As SqlString
        Get
            Return _KdSupplier
        End Get
        Set(ByVal Value As SqlString)
            _KdSupplier = Value
        End Set
    End Property

    ''' <summary>
    ''' Accepts Null. Update, UpdateTF, Delete, SelectOne and
    ''' SelectByKdBarangNoBatchExpiredWithCounter send it, and SelectOne loads it back.
    ''' </summary>
    Public Property CounterTerima() As SqlGuid
        Get
            Return _counterterima
        End Get
        Set(ByVal Value As SqlGuid)
            _counterterima = Value
        End Set
    End Property

    ''' <summary>
    ''' Accepts Null. Insert, Update, UpdateTF and SelectByCounterKdBarangNoBatch send it, and
    ''' SelectOne and SelectByNoTerima overwrite it.
    ''' </summary>
    Public Property Counter() As SqlGuid
        Get
            Return _counter
        End Get
        Set(ByVal Value As SqlGuid)
            _counter = Value
        End Set
    End Property

    ''' <summary>
    ''' Refuses Null, yet SelectByNoTerima sets the field directly from the first row without this
    ''' check.
    ''' </summary>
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

    ''' <summary>
    ''' Only Null is refused: zero and negative quantities pass the setter unchecked. SelectOne,
    ''' SelectByKdBarang and SelectQtyForReturByKdBarang can replace the value.
    ''' </summary>
    Public Property Qtyterima() As SqlDouble
        Get
            Return _qtyterima
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Qtyterima", "Qtyterima can't be NULL")
            Else
                _qtyterima = Value
            End If
        End Set
    End Property

    Public Property Faktor() As SqlDouble
        Get
            Return _faktor
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Faktor", "Faktor can't be NULL")
            Else
                _faktor = Value
            End If
        End Set
    End Property

    Public Property Harga() As SqlMoney
        Get
            Return _harga
        End Get
        Set(ByVal Value As SqlMoney)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Harga", "Harga can't be NULL")
            Else
                _harga = Value
            End If
        End Set
    End Property

    Public Property Kurs() As SqlMoney
        Get
            Return _kurs
        End Get
        Set(ByVal Value As SqlMoney)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Kurs", "Kurs can't be NULL")
            Else
                _kurs = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Held as text; the Char(8) parameters it feeds have room for eight characters.
    ''' </summary>
    Public Property Expired() As SqlString
        Get
            Return _expired
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Expired", "Expired can't be NULL")
            Else
                _expired = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Percent discounts are doubles with no range check, so values such as 150 or -5 are accepted
    ''' and sent as they are.
    ''' </summary>
    Public Property Diskonpc() As SqlDouble
        Get
            Return _diskonpc
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Diskonpc", "Diskonpc can't be NULL")
            Else
                _diskonpc = Value
            End If
        End Set
    End Property

    Public Property Diskonrp() As SqlMoney
        Get
            Return _diskonrp
        End Get
        Set(ByVal Value As SqlMoney)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Diskonrp", "Diskonrp can't be NULL")
            Else
                _diskonrp = Value
            End If
        End Set
    End Property

    Public Property Diskonpc2() As SqlDouble
        Get
            Return _diskonpc2
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Diskonpc2", "Diskonpc2 can't be NULL")
            Else
                _diskonpc2 = Value
            End If
        End Set
    End Property

    Public Property Diskonrp2() As SqlMoney
        Get
            Return _diskonrp2
        End Get
        Set(ByVal Value As SqlMoney)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Diskonrp2", "Diskonrp2 can't be NULL")
            Else
                _diskonrp2 = Value
            End If
        End Set
    End Property

    Public Property Ppn() As SqlBoolean
        Get
            Return _ppn
        End Get
        Set(ByVal Value As SqlBoolean)
            _ppn = Value
        End Set
    End Property

    Public Property Nobatch() As SqlString
        Get
            Return _nobatch
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Nobatch", "Nobatch can't be NULL")
            Else
                _nobatch = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Accepts Null and is sent as Bit by Insert, Update and UpdateTF.
    ''' </summary>
    Public Property Posting() As SqlBoolean
        Get
            Return _posting
        End Get
        Set(ByVal Value As SqlBoolean)
            _posting = Value
        End Set
    End Property

    Public Property Lebih() As SqlDouble
        Get
            Return _lebih
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Lebih", "Lebih can't be NULL")
            Else
                _lebih = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Refuses Null here, while UpdateStatusPesanan writes the field directly from a row.
    ''' </summary>
    Public Property Nopesan() As SqlString
        Get
            Return _nopesan
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Nopesan", "Nopesan can't be NULL")
            Else
                _nopesan = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Accepts Null and is sent as Bit by Insert, Update and UpdateTF.
    ''' </summary>
    Public Property Bonus() As SqlBoolean
        Get
            Return _bonus
        End Get
        Set(ByVal Value As SqlBoolean)
            _bonus = Value
        End Set
    End Property

    ''' <summary>
    ''' Refuses Null; only UpdateHpr reads it.
    ''' </summary>
    Public Property hpr() As SqlMoney
        Get
            Return _hpr
        End Get
        Set(ByVal Value As SqlMoney)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("hpr", "hpr can't be NULL")
            Else
                _hpr = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Filled by SelectForValidatePenerimaan along with the other five flags. The setter accepts
    ''' Null, and no command in this class sends the flag back.
    ''' </summary>
    Public Property fKonfirmQtyLebih() As SqlBoolean
        Get
            Return _fKonfirmQtyLebih
        End Get
        Set(ByVal Value As SqlBoolean)
            _fKonfirmQtyLebih = Value
        End Set
    End Property

    Public Property fKonfirmQtyLebih1() As SqlBoolean
        Get
            Return _fKonfirmQtyLebih1
        End Get
        Set(ByVal Value As SqlBoolean)
            _fKonfirmQtyLebih1 = Value
        End Set
    End Property

    Public Property fKonfirmHarga() As SqlBoolean
        Get
            Return _fKonfirmHarga
        End Get
        Set(ByVal Value As SqlBoolean)
            _fKonfirmHarga = Value
        End Set
    End Property

    Public Property fKonfirmHarga1() As SqlBoolean
        Get
            Return _fKonfirmHarga1
        End Get
        Set(ByVal Value As SqlBoolean)
            _fKonfirmHarga1 = Value
        End Set
    End Property

    Public Property fKonfirmTender() As SqlBoolean
        Get
            Return _fKonfirmTender
        End Get
        Set(ByVal Value As SqlBoolean)
            _fKonfirmTender = Value
        End Set
    End Property

    Public Property fKonfirmTender1() As SqlBoolean
        Get
            Return _fKonfirmTender1
        End Get
        Set(ByVal Value As SqlBoolean)
            _fKonfirmTender1 = Value
        End Set
    End Property

    Public Property Harga2() As SqlMoney
        Get
            Return _harga2
        End Get
        Set(ByVal Value As SqlMoney)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Harga2", "Harga2 can't be NULL")
            Else
                _harga2 = Value
            End If
        End Set
    End Property

#End Region

End Class
End Namespace
