' Maintains Tarif_Obat rows, each holding a kdLayan code, a kdItem code, a quantity and a unit,
' through the sprj_Tarif_Obat stored procedures. Callers set fields through the properties and
' then call a method. The command-building methods create a stored-procedure command from the
' current fields, open the inherited connection, run it and close it in Finally. Insert and Update
' send all four fields, Delete sends the key pair, and the DeleteBy and SelectBy methods send a
' single key. SelectOne works the other way, copying a matched row back into the fields.
' InsertCheckTarifObat passes a whole table to a helper. Errors are published, not thrown, so
' failures show up as False or Nothing.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.Common

Namespace BussinessRules
''' <summary>
''' The fields mirror the columns SelectOne reads: kdLayan, kdItem, Qty and Satuan.
''' </summary>
Public Class Tarif_Obat
    Inherits BRInteractionBase

#Region "Private Variables"
    ''' <summary>
    ''' _kdLayan and _kdItem together pick the row for Delete and SelectOne; each one alone drives a
    ''' DeleteBy method, and _kdLayan also drives SelectByKdlayan.
    ''' </summary>
    Private _kdItem As SqlTypes.SqlString
    Private _kdLayan As SqlTypes.SqlString
    Private _satuan As SqlTypes.SqlString
    Private _qty As SqlTypes.SqlDouble
    ''' <summary>
    ''' Bound only by SelectAll, as its output parameter.
    ''' </summary>
    Private _errorCode As SqlTypes.SqlInt32
#End Region

#Region "Constructor"
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Only stores the connection string on the base class; no connection is opened here.
    ''' </summary>
    Public Sub New(ByVal strConnectionString As String)
        ConnectionString = strConnectionString
    End Sub
#End Region

#Region "Method"
    Public Overrides Function Insert() As Boolean
        ' Sends all four fields to sprj_Tarif_Obat_Insert, so set each of them through its
        ' property before calling.
        Dim cmdToExecute As SqlCommand = New SqlCommand

        cmdToExecute.CommandText = "sprj_Tarif_Obat_Insert"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute.Connection = _mainConnection    ' Set database connection

        Try
            ' kdLayan is Char 15 and kdItem is Char 10 in every command in this class, so a key
            ' longer than its width is cut when sent.
            cmdToExecute.Parameters.Add(New SqlParameter("@skdLayan", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdLayan))
            cmdToExecute.Parameters.Add(New SqlParameter("@skdItem", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdItem))
            ' The quantity goes as an 8-byte float; Satuan below is limited to 5 characters.
            cmdToExecute.Parameters.Add(New SqlParameter("@fQty", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qty))
            cmdToExecute.Parameters.Add(New SqlParameter("@sSatuan", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _satuan))
            ' Open connection.
            _mainConnection.Open()

            ' Execute query.
            cmdToExecute.ExecuteNonQuery()

            ' True only reports that the procedure ran; the row count from ExecuteNonQuery isn't
            ' checked.
            Return True
        Catch ex As Exception
            ' The error is published instead of rethrown; with no Return on this path, Insert
            ' yields False.
            ExceptionManager.Publish(ex)
        Finally
            ' Runs after both the Return and the Catch, so the connection is closed before the
            ' next call opens it.
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try
    End Function

    Public Overrides Function Update() As Boolean
        ' Sends the same four values as Insert to sprj_Tarif_Obat_Update; the procedure alone
        ' decides which row they change.
        Dim cmdToExecute As SqlCommand = New SqlCommand

        cmdToExecute.CommandText = "sprj_Tarif_Obat_Update"
        ' Mark it as Stored Procedure
        cmdToExecute.CommandType = CommandType.StoredProcedure
        ' Set the Connection
        cmdToExecute.Connection = _mainConnection    ' Set database connection

        Try
            cmdToExecute.Parameters.Add(New SqlParameter("@skdLayan", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdLayan))
            cmdToExecute.Parameters.Add(New SqlParameter("@skdItem", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdItem))
            cmdToExecute.Parameters.Add(New SqlParameter("@fQty", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qty))
            cmdToExecute.Parameters.Add(New SqlParameter("@sSatuan", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _satuan))
            _mainConnection.Open()
            cmdToExecute.ExecuteNonQuery()

            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try
    End Function

    Public Overrides Function Delete() As Boolean
        ' Removes by the kdLayan and kdItem pair; Qty and Satuan aren't sent.
        Dim cmdToExecute As SqlCommand = New SqlCommand

        cmdToExecute.CommandText = "sprj_Tarif_Obat_Delete"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute.Connection = _mainConnection

        Try
            cmdToExecute.Parameters.Add(New SqlParameter("@skdLayan", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdLayan))
            cmdToExecute.Parameters.Add(New SqlParameter("@skdItem", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdItem))
            _mainConnection.Open()
            cmdToExecute.ExecuteNonQuery()

            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try
    End Function

    Public Function DeleteBykdLayan() As Boolean
        ' Sends kdLayan alone; whatever kdItem holds is not passed.
        Dim cmdToExecute As SqlCommand = New SqlCommand

        cmdToExecute.CommandText = "sprj_Tarif_Obat_DeleteBykdLayan"
        ' Mark it as Stored Procedure
        cmdToExecute.CommandType = CommandType.StoredProcedure
        ' Set the Connection
        cmdToExecute.Connection = _mainConnection

        Try
            cmdToExecute.Parameters.Add(New SqlParameter("@skdLayan", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdLayan))
            _mainConnection.Open()
            cmdToExecute.ExecuteNonQuery()

            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try
    End Function

    Public Function DeleteBykdItem() As Boolean
        ' Counterpart of DeleteBykdLayan that sends only kdItem.
        Dim cmdToExecute As SqlCommand = New SqlCommand

        cmdToExecute.CommandText = "sprj_Tarif_Obat_DeleteBykdItem"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute.Connection = _mainConnection

        Try
            cmdToExecute.Parameters.Add(New SqlParameter("@skdItem", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdItem))
            _mainConnection.Open()
            cmdToExecute.ExecuteNonQuery()

            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try
    End Function

    Public Function SelectByKdlayan() As DataTable
        ' Returns the rows for the current kdLayan: an empty table when none match, or Nothing
        ' after a published error.
        Dim cmdToExecute As SqlCommand = New SqlCommand

        cmdToExecute.CommandText = "sprj_Tarif_Obat_SelectByKdLayan"
        ' Mark it as Stored Procedure
        cmdToExecute.CommandType = CommandType.StoredProcedure
        ' Set the Connection
        Dim dt As DataTable = New DataTable("Tarif_Obat")
        Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
        cmdToExecute.Connection = _mainConnection

        Try
            cmdToExecute.Parameters.Add(New SqlParameter("@skdLayan", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdLayan))
            _mainConnection.Open()
            ' Because the connection was opened by hand, it stays open through Fill and is closed
            ' in Finally.
            adapter.Fill(dt)

            ' Fill the dataset.
            Return dt
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
            adapter.Dispose()
        End Try
    End Function

    Public Overrides Function SelectAll() As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand
        ' Schema-qualified, bracketed procedure name; the brackets make SQL Server read the name
        ' as one identifier.
        cmdToExecute.CommandText = "dbo.[sprj_Tarif_Obat_SelectAll]"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        Dim dt As DataTable = New DataTable("Tarif_Obat")
        Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
        cmdToExecute.Connection = _mainConnection

        Try
            ' Output-only direction, so _errorCode's value isn't sent to the procedure; the
            ' parameter is nullable Int with precision 10.
            cmdToExecute.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, _errorCode))
            _mainConnection.Open()
            adapter.Fill(dt)

            Return dt
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
            adapter.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Loads the row of the current KdLayan and KdItem into the fields. Returns the table, empty
    ''' when no row matches, or Nothing when an error was published.
    ''' </summary>
    Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        ' ExecuteTable runs the SelectOne procedure with the key pair, using the same widths as
        ' the other commands.
        Dim table As DataTable = ExecuteTable("sprj_Tarif_Obat_SelectOne", _
            New SqlParameter("@skdLayan", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdLayan), _
            New SqlParameter("@skdItem", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdItem))
        ' Only the first row is copied into the fields; any further rows stay in the returned
        ' table without changing them.
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            With table.Rows(0)
                ' Each column is copied only when it isn't DBNull, so a null column leaves its
                ' field as it was; CStr and CDbl results widen to SqlString and SqlDouble. For
                ' example, with _qty at 2 and Qty returned as DBNull, _qty stays 2.
                If Not IsDBNull(.Item("kdLayan")) Then _kdLayan = CStr(.Item("kdLayan"))
                If Not IsDBNull(.Item("kdItem")) Then _kdItem = CStr(.Item("kdItem"))
                If Not IsDBNull(.Item("Qty")) Then _qty = CDbl(.Item("Qty"))
                If Not IsDBNull(.Item("Satuan")) Then _satuan = CStr(.Item("Satuan"))
            End With
        End If
        ' The table is returned whether or not a row was copied, so callers detect a miss through
        ' Rows.Count.
        Return table
    End Function

#End Region

#Region "Property"
    ''' <summary>
    ''' All four setters throw on null, and SelectOne writes the fields directly but skips DBNull
    ''' columns, so neither path stores a null value.
    ''' </summary>
    Public Property KdLayan() As SqlTypes.SqlString
        Get
            Return _kdLayan
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then Throw New ArgumentOutOfRangeException("KdLayan", "KdLayan can't be NULL")
            _kdLayan = Value
        End Set
    End Property

    Public Property KdItem() As SqlTypes.SqlString
        Get
            Return _kdItem
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then Throw New ArgumentOutOfRangeException("KdItem", "KdItem can't be NULL")
            _kdItem = Value
        End Set
    End Property

    Public Property satuan() As SqlTypes.SqlString
        Get
            Return _satuan
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then Throw New ArgumentOutOfRangeException("Satuan", "Satuan can't be NULL")
            _satuan = Value
        End Set
    End Property

    Public Property Qty() As SqlTypes.SqlDouble
        Get
            Return _qty
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            If Value.IsNull Then Throw New ArgumentOutOfRangeException("Qty", "Qty can't be NULL")
            _qty = Value
        End Set
    End Property
#End Region


    ''' <summary>
    ''' Saves the service tariff rows in <paramref name="rows"/> (item, service, unit, quantity),
    ''' all in one transaction.
    ''' </summary>
    Public Function InsertCheckTarifObat(ByVal rows As DataTable) As Boolean
        ' Passes the table straight to ExecuteEachRow with the procedure name and returns its
        ' result unchanged; none of this instance's fields are used.
        Return ExecuteEachRow("sprj_Tarif_Obat_InsertCheckTarifObat", rows)
    End Function

End Class
End Namespace
