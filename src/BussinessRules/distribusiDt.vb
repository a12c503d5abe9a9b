' Holds one distribution line (item code, quantities, conversion factor, unit, expiry and prices)
' in SqlTypes fields and moves it to and from SQL Server through stored procedures. Callers set
' the key fields through the properties and then call a write or read method. Each method reads
' the fields at the moment it runs, opens the inherited _mainConnection, runs one procedure and
' closes the connection in Finally. Write methods return True on success and False once an
' exception has been published; readers return a DataTable, or Nothing after an error. SelectOne
' and HitungHargaDistribusi also copy values from the first returned row back into the fields, so
' later calls send those values.
Imports DRAVANIX.Common

Namespace BussinessRules
Public Class distribusiDt
    Inherits BRInteractionBase

    ''' <summary>
    ''' Sets nothing itself, so the connection the methods use depends entirely on what the base
    ''' class provides.
    ''' </summary>
    Public Sub New()
	End Sub
	
    Public Sub New(ByVal strConnectionString As String)
        ' Hands the string to the inherited ConnectionString property; none of the methods below
        ' take a connection of their own.
        ConnectionString = strConnectionString
	End Sub
	
    ''' <summary>
    ''' The key and line fields below become procedure parameters, so each one must hold its
    ''' intended value before Insert, Update or a select is called.
    ''' </summary>
    Private _nodistribusi As SqlTypes.SqlString
    Private _kdBarang As SqlTypes.SqlString
    Private _satuan As SqlTypes.SqlString
    Private _expired As SqlTypes.SqlString
	Private _updater As SqlTypes.SqlString
	Private _qty As SqlTypes.SqlDouble
	Private _qtyminta As SqlTypes.SqlDouble
	Private _faktor As SqlTypes.SqlDouble
	Private _update1 As SqlTypes.SqlDateTime
	Private _counter As SqlTypes.SqlGuid
	Private _Ex As Data.SqlClient.SqlException
    Private _reorder As SqlTypes.SqlBoolean
    ''' <summary>
    ''' The three price fields are filled only by HitungHargaDistribusi or through their properties;
    ''' no write procedure in this class sends them.
    ''' </summary>
    Private _harga As SqlTypes.SqlMoney
    Private _hargadsr As SqlTypes.SqlMoney
    Private _hargastock As SqlTypes.SqlMoney

    ''' <summary>
    ''' Sends every line field except Counter and the prices to spfm_DistribusiDT_Insert; the
    ''' procedure, not this method, decides how the new row is keyed.
    ''' </summary>
    Public Overrides Function Insert() As Boolean

        Dim cmd As New SqlClient.SqlCommand
        With cmd
            .CommandText = "spfm_DistribusiDT_Insert"
            .CommandType = CommandType.StoredProcedure
            .Connection = _mainConnection
            Try

                ' The positional constructor sets name, type, size, direction, nullability,
                ' precision, scale, source column, row version and value; only name, type, size
                ' and value matter for a direct stored procedure call like this one.
                .Parameters.Add(New SqlClient.SqlParameter("@snodistribusi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nodistribusi))
                .Parameters.Add(New SqlClient.SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdBarang))
                .Parameters.Add(New SqlClient.SqlParameter("@fqty", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qty))
                .Parameters.Add(New SqlClient.SqlParameter("@fqtyminta", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtyminta))
                .Parameters.Add(New SqlClient.SqlParameter("@ffaktor", SqlDbType.Float, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _faktor))
                .Parameters.Add(New SqlClient.SqlParameter("@ssatuan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _satuan))
                ' The expiry is declared as an eight-character Char, not a date type, so whatever
                ' text the caller put in _expired is passed through unchanged.
                .Parameters.Add(New SqlClient.SqlParameter("@dexpired", SqlDbType.Char, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _expired))

                ' The connection is opened only after all parameters are built, so a failure while
                ' adding them never leaves it open.
                _mainConnection.Open()
                .ExecuteNonQuery()
                ' Returning from inside Try still runs Finally, so the connection is closed and
                ' the command disposed before the caller receives True.
                Return True
            Catch ex As Exception
                ' The exception is published and not rethrown; the function then ends with no
                ' Return, so a Boolean caller receives False and must check it.
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                .Dispose()
            End Try
        End With
    End Function

  ''' <summary>
  ''' Takes exactly the same seven parameters as Insert and differs only in the procedure it runs,
  ''' so any change to the parameter list must be made in both methods.
  ''' </summary>
  Public Function InsertPermintaan() As Boolean

        Dim cmd As New SqlClient.SqlCommand
        With cmd
            .CommandText = "spfm_DistribusiDT_InsertPermintaan"
            .CommandType = CommandType.StoredProcedure
            .Connection = _mainConnection
            Try

                .Parameters.Add(New SqlClient.SqlParameter("@snodistribusi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nodistribusi))
                .Parameters.Add(New SqlClient.SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdBarang))
                .Parameters.Add(New SqlClient.SqlParameter("@fqty", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qty))
                .Parameters.Add(New SqlClient.SqlParameter("@fqtyminta", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtyminta))
                .Parameters.Add(New SqlClient.SqlParameter("@ffaktor", SqlDbType.Float, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _faktor))
                .Parameters.Add(New SqlClient.SqlParameter("@ssatuan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _satuan))
                .Parameters.Add(New SqlClient.SqlParameter("@dexpired", SqlDbType.Char, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _expired))


                _mainConnection.Open()
                .ExecuteNonQuery()
                Return True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                .Dispose()
            End Try
        End With
    End Function

    ''' <summary>
    ''' Needs both _nodistribusi and _counter, typically loaded by SelectOne first; any field left
    ''' unset is still sent with its current value.
    ''' </summary>
    Public Overrides Function Update() As Boolean

        Dim cmd As New SqlClient.SqlCommand
        With cmd
            .CommandText = "spfm_DistribusiDT_Update"
            .CommandType = CommandType.StoredProcedure
            .Connection = _mainConnection
            Try

                .Parameters.Add(New SqlClient.SqlParameter("@snodistribusi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nodistribusi))
                .Parameters.Add(New SqlClient.SqlParameter("@guidCounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))
                .Parameters.Add(New SqlClient.SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdBarang))
                .Parameters.Add(New SqlClient.SqlParameter("@fqty", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qty))
                .Parameters.Add(New SqlClient.SqlParameter("@fqtyminta", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtyminta))
                .Parameters.Add(New SqlClient.SqlParameter("@ffaktor", SqlDbType.Float, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _faktor))
                .Parameters.Add(New SqlClient.SqlParameter("@ssatuan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _satuan))
                .Parameters.Add(New SqlClient.SqlParameter("@dexpired", SqlDbType.Char, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _expired))


                _mainConnection.Open()
                .ExecuteNonQuery()
                Return True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                .Dispose()
            End Try
        End With
    End Function
     ''' <summary>
     ''' Mirrors Update parameter for parameter but calls the Permintaan procedure, so the two lists
     ''' have to be kept in step.
     ''' </summary>
     Public Function UpdatePermintaan() As Boolean

        Dim cmd As New SqlClient.SqlCommand
        With cmd
            .CommandText = "spfm_DistribusiDT_UpdatePermintaan"
            .CommandType = CommandType.StoredProcedure
            .Connection = _mainConnection
            Try

                .Parameters.Add(New SqlClient.SqlParameter("@snodistribusi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nodistribusi))
                .Parameters.Add(New SqlClient.SqlParameter("@guidCounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))
                .Parameters.Add(New SqlClient.SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdBarang))
                .Parameters.Add(New SqlClient.SqlParameter("@fqty", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qty))
                .Parameters.Add(New SqlClient.SqlParameter("@fqtyminta", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtyminta))
                .Parameters.Add(New SqlClient.SqlParameter("@ffaktor", SqlDbType.Float, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _faktor))
                .Parameters.Add(New SqlClient.SqlParameter("@ssatuan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _satuan))
                .Parameters.Add(New SqlClient.SqlParameter("@dexpired", SqlDbType.Char, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _expired))

                _mainConnection.Open()
                .ExecuteNonQuery()
                Return True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                .Dispose()
            End Try
        End With
    End Function
    ''' <summary>
    ''' Sends only the two key fields; the quantity, unit and expiry fields are ignored by this
    ''' call.
    ''' </summary>
    Public Overrides Function Delete() As Boolean

        Dim cmd As New SqlClient.SqlCommand
        With cmd
            .CommandText = "spfm_DistribusiDT_Delete"
            .CommandType = CommandType.StoredProcedure
            .Connection = _mainConnection
            Try
                .Parameters.Add(New SqlClient.SqlParameter("@snodistribusi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nodistribusi))
                .Parameters.Add(New SqlClient.SqlParameter("@guidCounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))
                _mainConnection.Open()
                .ExecuteNonQuery()
                Return True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                .Dispose()
            End Try
        End With
    End Function

    ''' <summary>
    ''' No counter is sent, so the procedure receives only the distribution number and decides from
    ''' it alone which lines to remove.
    ''' </summary>
    Public Function DeleteByNoDistribusi() As Boolean

        Dim cmd As New SqlClient.SqlCommand
        With cmd
            .CommandText = "spfm_DistribusiDT_DeleteByNoDistribusi"
            .CommandType = CommandType.StoredProcedure
            .Connection = _mainConnection
            Try
                .Parameters.Add(New SqlClient.SqlParameter("@snodistribusi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nodistribusi))

                _mainConnection.Open()
                .ExecuteNonQuery()
                Return True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                .Dispose()
            End Try
        End With
    End Function

    ''' <summary>
    ''' recStatus is accepted for signature compatibility but the query sends only _nodistribusi;
    ''' the rows come back in a table named fm_distribusidt.
    ''' </summary>
    Public Function SelectByNoDist(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable

        Dim cmd As New SqlClient.SqlCommand
        With cmd
            .CommandText = "spfm_DistribusiDT_SelectByNoDistribusi"
            .CommandType = CommandType.StoredProcedure

            Dim dt As New DataTable("fm_distribusidt")
            ' The adapter wraps this same command object, so the connection assigned on the next
            ' line is the one Fill uses.
            Dim da As New SqlClient.SqlDataAdapter(cmd)
            .Connection = _mainConnection
            Try
                .Parameters.Add(New SqlClient.SqlParameter("@snodistribusi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nodistribusi))

                _mainConnection.Open()
                ' The connection is already open, so Fill leaves it open and the Finally block is
                ' what closes it.
                da.Fill(dt)
                ' On an exception the function falls through without a Return and yields Nothing,
                ' so callers must test for it before reading rows.
                Return dt
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                .Dispose()
                da.Dispose()
            End Try
        End With
    End Function
    ''' <summary>
    ''' Runs the procedure with no parameters, so none of the fields affect the result; errors yield
    ''' Nothing as in SelectByNoDist.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable
        Dim cmd As New SqlClient.SqlCommand
        With cmd
            .CommandText = "spfm_DistribusiDT_SelectAll"
            .CommandType = CommandType.StoredProcedure

            Dim dt As New DataTable("fm_distribusidt")
            Dim da As New SqlClient.SqlDataAdapter(cmd)
            .Connection = _mainConnection
            Try
                _mainConnection.Open()
                da.Fill(dt)
                Return dt
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                .Dispose()
                da.Dispose()
            End Try
        End With
    End Function

    ''' <summary>
    ''' Loads the row of the current nodistribusi and Counter into the fields. Returns the table,
    ''' empty when no row matches, or Nothing when an error was published.
    ''' </summary>
    Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        ' Delegates command and connection handling to the inherited ExecuteTable, passing the
        ' same two key parameters that Update and Delete use.
        Dim table As DataTable = ExecuteTable("spfm_DistribusiDT_SelectOne", _
            New SqlClient.SqlParameter("@snodistribusi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nodistribusi), _
            New SqlClient.SqlParameter("@guidCounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))
        ' The fields are written only when at least one row returns; on no match or an error every
        ' field keeps its earlier value.
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            With table.Rows(0)
                ' Fields are assigned directly and not through the properties, so a null column
                ' skips the assignment instead of raising the setters'
                ' ArgumentOutOfRangeException. For example, a row with qty 12 and a null expired
                ' sets _qty to 12 and leaves _expired unchanged.
                If Not IsDBNull(.Item("nodistribusi")) Then _nodistribusi = CStr(.Item("nodistribusi"))
                If Not IsDBNull(.Item("kdBarang")) Then _kdBarang = CStr(.Item("kdBarang"))
                If Not IsDBNull(.Item("qty")) Then _qty = CDbl(.Item("qty"))
                If Not IsDBNull(.Item("qtyminta")) Then _qtyminta = CDbl(.Item("qtyminta"))
                If Not IsDBNull(.Item("faktor")) Then _faktor = CDbl(.Item("faktor"))
                If Not IsDBNull(.Item("satuan")) Then _satuan = CStr(.Item("satuan"))
                If Not IsDBNull(.Item("expired")) Then _expired = CStr(.Item("expired"))
                ' The column is cast to Guid and then widened to SqlGuid on assignment, so a later
                ' Update or Delete targets exactly this row.
                If Not IsDBNull(.Item("Counter")) Then _counter = CType(.Item("Counter"), Guid)
            End With
        End If
        Return table
    End Function

#Region " Class Property Declarations "
	Public Property nodistribusi() As SqlTypes.SqlString
		Get
			Return _nodistribusi
		End Get
		Set(ByVal Value As SqlTypes.SqlString)
			' Rejects SqlString.Null with ArgumentOutOfRangeException, so nodistribusi can become
			' null only through the field itself, never through this property.
			Dim s As SqlTypes.SqlString = Value
			If s.IsNull Then
				Throw (New ArgumentOutOfRangeException("nodistribusi", "nodistribusi can't be NULL"))
			Else
				_nodistribusi = value
			End If
		End Set
	End Property

    Public Property Counter() As SqlTypes.SqlGuid
        Get
            Return _counter
        End Get
        Set(ByVal Value As SqlTypes.SqlGuid)
            ' Unlike the key and quantity properties, Counter accepts a null value without a
            ' check.
            _counter = Value
        End Set
    End Property

    Public Property KdBarang() As SqlTypes.SqlString
        Get
            Return _kdBarang
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            Dim s As SqlTypes.SqlString = Value
            If s.IsNull Then
                ' Same null guard as nodistribusi; a non-null empty string still passes.
                Throw (New ArgumentOutOfRangeException("KdBarang", "KdBarang can't be NULL"))
            Else
                _kdBarang = value
            End If
        End Set
    End Property

    Public Property Qty() As SqlTypes.SqlDouble
        Get
            Return _qty
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            Dim s As SqlTypes.SqlDouble = Value
            If s.IsNull Then
                ' Only a SqlDouble null is refused; zero or negative quantities are accepted as
                ' they are.
                Throw (New ArgumentOutOfRangeException("Qty", "Qty can't be NULL"))
            Else
                _qty = value
            End If
        End Set
    End Property

    Public Property QtyMinta() As SqlTypes.SqlDouble
        Get
            Return _qtyminta
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            Dim s As SqlTypes.SqlDouble = Value
            If s.IsNull Then
                Throw (New ArgumentOutOfRangeException("QtyMinta", "QtyMinta can't be NULL"))
            Else
                _qtyminta = value
            End If
        End Set
    End Property

    Public Property satuan() As SqlTypes.SqlString
        Get
            Return _satuan
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            Dim s As SqlTypes.SqlString = Value
            If s.IsNull Then
                Throw (New ArgumentOutOfRangeException("satuan", "satuan can't be NULL"))
            Else
                _satuan = value
            End If
        End Set
    End Property
    Public Property faktor() As SqlTypes.SqlDouble
        Get
            Return _faktor
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            Dim s As SqlTypes.SqlDouble = Value
            If s.IsNull Then
                ' faktor is guarded like the quantities, so it can never be set to null from
                ' outside, though zero passes the check.
                Throw (New ArgumentOutOfRangeException("faktor", "faktor can't be NULL"))
            Else
                _faktor = value
            End If
        End Set
    End Property

  Public Property expired() As SqlTypes.SqlString
        Get
            Return _expired
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            ' expired has no null guard, so a null expiry can reach the Char parameter of Insert
            ' and Update.
            _expired = Value
         
        End Set
    End Property
    ''' <summary>
    ''' Reorder and the price properties store values with no validation.
    ''' </summary>
    Public Property Reorder() As SqlTypes.SqlBoolean
        Get
            Return _reorder
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            _reorder = Value
        End Set
    End Property
    Public Property Harga() As SqlTypes.SqlMoney
        Get
            Return _harga
        End Get
        Set(ByVal Value As SqlTypes.SqlMoney)
            _harga = Value
        End Set
    End Property
    Public Property HargaDsr() As SqlTypes.SqlMoney
        Get
            Return _hargadsr
        End Get
        Set(ByVal Value As SqlTypes.SqlMoney)
            _hargadsr = Value
        End Set
    End Property
    Public Property HargaStock() As SqlTypes.SqlMoney
        Get
            Return _hargastock
        End Get
        Set(ByVal Value As SqlTypes.SqlMoney)
            _hargastock = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' The prices of <paramref name="qty"/> of an item at a warehouse and location; the first row
    ''' fills Harga, HargaDsr and HargaStock.
    ''' </summary>
    Public Function HitungHargaDistribusi(ByVal kdGudang As String, ByVal kdLokasi As String, ByVal kdBarang As String, ByVal qty As Double) As DataTable
        ' These parameters use the name and value constructor, so their SQL types are inferred
        ' from the .NET values: each String becomes NVarChar and the Double qty becomes Float. For
        ' example, qty 5 is sent as @fqty with the value 5.
        Dim table As DataTable = ExecuteTable("spfm_DistribusiDT_HitungHargaDistribusi", New SqlClient.SqlParameter("@skdgudang", kdGudang), New SqlClient.SqlParameter("@skdlokasi", kdLokasi), New SqlClient.SqlParameter("@skdBarang", kdBarang), New SqlClient.SqlParameter("@fqty", qty))
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            With table.Rows(0)
                ' The decimal result is widened to SqlMoney on assignment; the prices come from
                ' the first row only and are left unchanged when the table is empty or Nothing.
                _harga = ProcessNull.GetDecimal(.Item("harga"))
                _hargadsr = ProcessNull.GetDecimal(.Item("hargadsr"))
                _hargastock = ProcessNull.GetDecimal(.Item("hargastock"))
            End With
        End If
        Return table
    End Function

    ''' <summary>
    ''' Saves the lines in <paramref name="rows"/> (kdbarang, qty, satuan) as lines of distribution
    ''' <paramref name="nodistribusi"/>, all in one transaction.
    ''' </summary>
    Public Function InsertDistribusi(ByVal rows As DataTable, ByVal nodistribusi As String) As Boolean
        ' Uses the nodistribusi argument, not the _nodistribusi field, so the field need not be
        ' set; note that this parameter is named @nodistribusi rather than @snodistribusi.
        Return ExecuteEachRow("spfm_DistribusiDT_InsertDistribusi", rows, New SqlClient.SqlParameter("@nodistribusi", nodistribusi))
    End Function

End Class
End Namespace
