' Maps rows of the fm_dtpenjc table to one in-memory record, with each column held in a SqlTypes
' field and exposed through a property. Insert, Update, Delete, SelectOne and SelectByNoBukti read
' the current field values when building their stored-procedure parameters, so callers set the
' properties first. SelectOne also copies the returned row back into the fields. Each call opens
' the inherited _mainConnection and closes it in Finally. Failures are passed to
' ExceptionManager.Publish, and the function then returns False or Nothing instead of throwing.
Imports System
Imports DRAVANIX.Common
Imports DRAVANIX.SystemFrameWork
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports Microsoft.VisualBasic

Namespace BussinessRules
	Public Class PenjcDT
		Inherits BRInteractionBase

#Region " Private Class Member Declarations "
		''' <summary>
		''' A field that was never assigned holds its type's Null value, and that is what the
		''' procedures receive. Once a value is set through a property it cannot be returned to
		''' Null, because every setter rejects Null.
		''' </summary>
		Private _kdBarang, _satuan, _nobukti As SqlString
		Private _qty, _diskon, _faktor As SqlDouble
		Private _harga, _hpr As SqlMoney
		Private _counter As SqlGuid
#End Region

#Region "Class  Constructors "
		''' <summary>
		''' Leaves ConnectionString unset, so the caller must assign it on the base class before
		''' calling any database method.
		''' </summary>
		Public Sub New()
		End Sub

		''' <summary>
		''' Stores the connection string on the base class, which prepares the _mainConnection that
		''' every method below opens and closes.
		''' </summary>
		Public Sub New(ByVal strConnectionString As String)
			ConnectionString = strConnectionString
		End Sub

#End Region

#Region "Class  Method "

		''' <summary>
		''' Returns True only if ExecuteNonQuery finishes. After an exception is published,
		''' execution leaves the Try without a Return, so Visual Basic returns the Boolean default,
		''' False.
		''' </summary>
		Public Overrides Function Insert() As Boolean
			Dim cmdToExecute As SqlCommand = New SqlCommand
			cmdToExecute.CommandText = "dbo.[spfm_dtpenjc_Insert]"
			cmdToExecute.CommandType = CommandType.StoredProcedure
			cmdToExecute.Connection = _mainConnection
			Try
				' The arguments are size, direction, nullability, precision, scale, source column,
				' row version and value. Only the size and the final value matter for a direct
				' stored-procedure call. The value is the field as it is now, so it must be set
				' before this call.
				cmdToExecute.Parameters.Add(New SqlParameter("@counter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))
				' The three Char parameters have a fixed size of 10.
				cmdToExecute.Parameters.Add(New SqlParameter("@nobukti", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))
				cmdToExecute.Parameters.Add(New SqlParameter("@kdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdBarang))
				cmdToExecute.Parameters.Add(New SqlParameter("@satuan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _satuan))
				cmdToExecute.Parameters.Add(New SqlParameter("@faktor", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _faktor))
				cmdToExecute.Parameters.Add(New SqlParameter("@harga", SqlDbType.Money, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _harga))
				cmdToExecute.Parameters.Add(New SqlParameter("@qty", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qty))
				cmdToExecute.Parameters.Add(New SqlParameter("@diskon", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _diskon))

				' The connection is opened only after every parameter is built, so an error while
				' building them also lands in Catch. Finally still calls Close, which does no harm
				' on a connection that was never opened.
				_mainConnection.Open()
				cmdToExecute.ExecuteNonQuery()
				Return True
			Catch ex As Exception
				ExceptionManager.Publish(ex)
			Finally
				' Close runs on both success and failure, so the connection is never left open
				' between calls on this object.
				_mainConnection.Close()
				cmdToExecute.Dispose()
			End Try
		End Function

		''' <summary>
		''' Sends the same eight parameters, in the same order, as Insert, so the procedure receives
		''' every column of the record.
		''' </summary>
		Public Overrides Function Update() As Boolean
			Dim cmdToExecute As SqlCommand = New SqlCommand
			cmdToExecute.CommandText = "dbo.[spfm_dtpenjc_Update]"
			cmdToExecute.CommandType = CommandType.StoredProcedure
			cmdToExecute.Connection = _mainConnection
			Try
				cmdToExecute.Parameters.Add(New SqlParameter("@counter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))
				cmdToExecute.Parameters.Add(New SqlParameter("@nobukti", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))
				cmdToExecute.Parameters.Add(New SqlParameter("@kdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdBarang))
				cmdToExecute.Parameters.Add(New SqlParameter("@satuan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _satuan))
				cmdToExecute.Parameters.Add(New SqlParameter("@faktor", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _faktor))
				cmdToExecute.Parameters.Add(New SqlParameter("@harga", SqlDbType.Money, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _harga))
				cmdToExecute.Parameters.Add(New SqlParameter("@qty", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qty))
				cmdToExecute.Parameters.Add(New SqlParameter("@diskon", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _diskon))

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

		''' <summary>
		''' Only the current Counter is sent. Set it through the property, or load it with
		''' SelectOne, before calling.
		''' </summary>
		Public Overrides Function Delete() As Boolean
			Dim cmdToExecute As SqlCommand = New SqlCommand
			cmdToExecute.CommandText = "dbo.[spfm_dtpenjc_Delete]"
			cmdToExecute.CommandType = CommandType.StoredProcedure
			cmdToExecute.Connection = _mainConnection
			Try
				cmdToExecute.Parameters.Add(New SqlParameter("@counter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))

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

		''' <summary>
		''' Returns every row in a table named fm_dtpenjc. On failure it returns Nothing, so callers
		''' must check for Nothing before using the result.
		''' </summary>
		Public Overrides Function SelectAll() As DataTable
			Dim cmdToExecute As SqlCommand = New SqlCommand
			Dim adapter As SqlDataAdapter
			cmdToExecute.CommandText = "dbo.[spfm_dtpenjc_SelectAll]"
			cmdToExecute.CommandType = CommandType.StoredProcedure
			Dim myData As DataTable = New DataTable("fm_dtpenjc")
			' The adapter keeps a reference to the command object, so assigning the connection on
			' the next line still takes effect when Fill runs.
			adapter = New SqlDataAdapter(cmdToExecute)
			cmdToExecute.Connection = _mainConnection
			Try

				_mainConnection.Open()
				' Fill adds rows to the empty table, so a result with no rows is returned as an
				' empty table, not Nothing.
				adapter.Fill(myData)
				Return myData
			Catch ex As Exception
				ExceptionManager.Publish(ex)
			Finally
				_mainConnection.Close()
				cmdToExecute.Dispose()
				adapter.Dispose()
			End Try
		End Function

		''' <summary>
		''' Loads the row of the current Counter into the fields. Returns the table, empty when no
		''' row matches, or Nothing when an error was published.
		''' </summary>
		Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
			' The lookup key is the current _counter value.
			Dim table As DataTable = ExecuteTable("dbo.[spfm_dtpenjc_SelectOne]", New SqlParameter("@counter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))
			' Only the first row is copied into the fields. A column that comes back as DBNull
			' leaves its field unchanged. For example, if diskon is DBNull, _diskon keeps whatever
			' value was set before the call.
			If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
				With table.Rows(0)
					' The CType conversion yields a Guid, which widens to SqlGuid. CDbl widens to
					' SqlDouble, and CDec widens to SqlMoney on the harga line.
					If Not IsDBNull(.Item("counter")) Then _counter = CType(.Item("counter"), Guid)
					If Not IsDBNull(.Item("nobukti")) Then _nobukti = CStr(.Item("nobukti"))
					If Not IsDBNull(.Item("kdBarang")) Then _kdBarang = CStr(.Item("kdBarang"))
					If Not IsDBNull(.Item("satuan")) Then _satuan = CStr(.Item("satuan"))
					If Not IsDBNull(.Item("faktor")) Then _faktor = CDbl(.Item("faktor"))
					If Not IsDBNull(.Item("harga")) Then _harga = CDec(.Item("harga"))
					If Not IsDBNull(.Item("qty")) Then _qty = CDbl(.Item("qty"))
					If Not IsDBNull(.Item("diskon")) Then _diskon = CDbl(.Item("diskon"))
				End With
			End If
			Return table
		End Function

		''' <summary>
		''' Returns the rows whose nobukti matches the current Nobukti value, so Nobukti must be set
		''' first. Errors are handled as in SelectAll: the failure is published and the method
		''' returns Nothing.
		''' </summary>
		Public Function SelectByNoBukti() As DataTable
			Dim cmdToExecute As SqlCommand = New SqlCommand
			Dim adapter As SqlDataAdapter
			cmdToExecute.CommandText = "dbo.[spfm_dtpenjc_SelectByNoBukti]"
			cmdToExecute.CommandType = CommandType.StoredProcedure
			Dim myData As DataTable = New DataTable("fm_dtpenjc")
			adapter = New SqlDataAdapter(cmdToExecute)
			cmdToExecute.Connection = _mainConnection
			Try
				cmdToExecute.Parameters.Add(New SqlParameter("@nobukti", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))

				_mainConnection.Open()
				adapter.Fill(myData)
				Return myData
			Catch ex As Exception
				ExceptionManager.Publish(ex)
			Finally
				_mainConnection.Close()
				cmdToExecute.Dispose()
				adapter.Dispose()
			End Try
		End Function


#End Region

#Region "Class Property Declarations"
		''' <summary>
		''' Each property below follows the same rule. The getter returns the field as it is, which
		''' can be Null before the first assignment. The setter throws ArgumentOutOfRangeException
		''' for Null and otherwise stores the value unchanged.
		''' </summary>
		Public Property [Counter]() As SqlGuid
			Get
				Return (_counter)
			End Get
			Set(ByVal Value As SqlGuid)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("Counter", "Counter can't be NULL")
				End If
				_counter = Value
			End Set
		End Property
		Public Property Nobukti() As SqlString
			Get
				Return (_nobukti)
			End Get
			Set(ByVal Value As SqlString)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("Nobukti", "Nobukti can't be NULL")
				End If
				_nobukti = Value
			End Set
		End Property
		Public Property KdBarang() As SqlString
			Get
				Return (_kdBarang)
			End Get
			Set(ByVal Value As SqlString)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("KdBarang", "KdBarang can't be NULL")
				End If
				_kdBarang = Value
			End Set
		End Property
		Public Property Satuan() As SqlString
			Get
				Return (_satuan)
			End Get
			Set(ByVal Value As SqlString)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("Satuan", "Satuan can't be NULL")
				End If
				_satuan = Value
			End Set
		End Property
		Public Property Faktor() As SqlDouble
			Get
				Return (_faktor)
			End Get
			Set(ByVal Value As SqlDouble)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("Faktor", "Faktor can't be NULL")
				End If
				_faktor = Value
			End Set
		End Property
		Public Property Harga() As SqlMoney
			Get
				Return (_harga)
			End Get
			Set(ByVal Value As SqlMoney)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("Harga", "Harga can't be NULL")
				End If
				_harga = Value
			End Set
		End Property
		Public Property Qty() As SqlDouble
			Get
				Return (_qty)
			End Get
			Set(ByVal Value As SqlDouble)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("Qty", "Qty can't be NULL")
				End If
				_qty = Value
			End Set
		End Property
		Public Property Diskon() As SqlDouble
			Get
				Return (_diskon)
			End Get
			Set(ByVal Value As SqlDouble)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("Diskon", "Diskon can't be NULL")
				End If
				_diskon = Value
			End Set
		End Property
		Public Property Hpr() As SqlMoney
			Get
				Return (_hpr)
			End Get
			Set(ByVal Value As SqlMoney)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("Hpr", "Hpr can't be NULL")
				End If
				_hpr = Value
			End Set
		End Property

#End Region

	End Class
End Namespace
