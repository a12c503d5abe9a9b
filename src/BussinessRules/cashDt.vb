' Reads and writes single detail rows through stored procedures. Each row is keyed by a document
' number plus a GUID counter. Callers set the typed fields through the properties, then call
' Insert, Update or Delete. Each of those builds a fresh SqlCommand, opens the shared
' _mainConnection, runs one procedure and closes the connection again. The select methods return
' DataTables, and SelectOne and SelectByNoBukti also copy values from the first returned row back
' into the fields, which is how Counter is obtained for a later Update or Delete. Errors are
' published through ExceptionManager rather than thrown to the caller.
#Region "Imports"
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.Common
#End Region

#Region "eFashion.BussinessRules"
Namespace BussinessRules
#Region "fm_dtpembcash_cash Entity"

	''' <summary>
	''' Each instance holds one line's values as SqlTypes structures. A field that is never assigned
	''' keeps the structure default, which is Null, and reaches the procedures as a database NULL.
	''' </summary>
	Public Class cashDt
		Inherits BRInteractionBase
#Region " Property Field Declaration "
		''' <summary>
		''' Filled only by SelectOne; none of Insert, Update or Delete sends it to the database.
		''' </summary>
		Private _posting As SqlTypes.SqlBoolean
		Private _ppn As SqlTypes.SqlBoolean
		Private _nobukti As SqlTypes.SqlString
		Private _kdbarang As SqlTypes.SqlString
		Private _satuan As SqlTypes.SqlString
		Private _diskon As SqlTypes.SqlDouble
		Private _qty As SqlTypes.SqlDouble
		Private _faktor As SqlTypes.SqlDouble
		Private _harga As SqlTypes.SqlMoney
		''' <summary>
		''' Together with _nobukti this picks the single row for Update, Delete and SelectOne.
		''' Insert neither sends nor reads it, so it must be loaded by SelectOne or SelectByNoBukti,
		''' or set by the caller, before updating or deleting.
		''' </summary>
		Private _counter As SqlTypes.SqlGuid
		Private _expired As SqlTypes.SqlDateTime
#End Region

#Region " Class Interface "

		Public Sub New()

		End Sub

		''' <summary>
		''' Stores the connection string through the base class property; the parameterless
		''' constructor sets nothing.
		''' </summary>
		Public Sub New(ByVal strConnectionString As String)
			ConnectionString = strConnectionString
		End Sub

		''' <summary>
		''' Sends every field except counter and posting to the insert procedure. Returns True once
		''' ExecuteNonQuery completes. On any exception the error is published and the function
		''' reaches End Function without a Return, so it yields the Boolean default False.
		''' </summary>
		Public Overrides Function Insert() As Boolean

			Dim cmdToExecute As SqlCommand = New SqlCommand

			cmdToExecute.CommandText = "spfm_PembCashDT_Insert"

			' Set the Command Type to stored procedure
			cmdToExecute.CommandType = CommandType.StoredProcedure

			' Open connection.
			cmdToExecute.Connection = _mainConnection
			' Add Parameters to SPROC
			Try

				' Key strings go as fixed-length Char(10), so a shorter value such as a
				' six-character code arrives padded to ten by the database type.
				cmdToExecute.Parameters.Add(New SqlParameter("@snobukti", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _nobukti))
				cmdToExecute.Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdbarang))
				cmdToExecute.Parameters.Add(New SqlParameter("@ssatuan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _satuan))
				cmdToExecute.Parameters.Add(New SqlParameter("@ffaktor", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _faktor))
				' Price goes as Money with scale 4, so harga keeps up to four decimal places, for
				' example 12500.1234; quantity, factor and discount go as Float.
				cmdToExecute.Parameters.Add(New SqlParameter("@curharga", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, String.Empty, DataRowVersion.Proposed, _harga))
				cmdToExecute.Parameters.Add(New SqlParameter("@fqty", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _qty))
				cmdToExecute.Parameters.Add(New SqlParameter("@fdiskon", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _diskon))
				cmdToExecute.Parameters.Add(New SqlParameter("@bppn", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, String.Empty, DataRowVersion.Proposed, _ppn))
				cmdToExecute.Parameters.Add(New SqlParameter("@daexpired", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, String.Empty, DataRowVersion.Proposed, _expired))
				' Open comes after all parameters are added, and the Finally block closes the
				' connection in every case. This matters because SqlConnection.Open throws if the
				' shared connection is already open.
				_mainConnection.Open()
				cmdToExecute.ExecuteNonQuery()

				Return True

			Catch ex As Exception
				'Manager Exception Handling
				'Published Using the ExceptionManager
				ExceptionManager.Publish(ex)

			Finally
				' Runs whether or not Open succeeded, leaving _mainConnection closed between calls
				' so the next method on this object can open it again.
				_mainConnection.Close()
				cmdToExecute.Dispose()
			End Try

		End Function

		Public Overrides Function Update() As Boolean

			Dim cmdToExecute As SqlCommand = New SqlCommand

			cmdToExecute.CommandText = "spfm_PembCashDT_Update"

			' Set the Command Type to stored procedure
			cmdToExecute.CommandType = CommandType.StoredProcedure

			' Open connection.
			cmdToExecute.Connection = _mainConnection
			' Add Parameters to SPROC
			Try

				cmdToExecute.Parameters.Add(New SqlParameter("@snobukti", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _nobukti))
				cmdToExecute.Parameters.Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _counter))
				cmdToExecute.Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _kdbarang))
				cmdToExecute.Parameters.Add(New SqlParameter("@ssatuan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _satuan))
				cmdToExecute.Parameters.Add(New SqlParameter("@ffaktor", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _faktor))
				cmdToExecute.Parameters.Add(New SqlParameter("@curharga", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, String.Empty, DataRowVersion.Proposed, _harga))
				cmdToExecute.Parameters.Add(New SqlParameter("@fqty", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _qty))
				cmdToExecute.Parameters.Add(New SqlParameter("@fdiskon", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, String.Empty, DataRowVersion.Proposed, _diskon))
				cmdToExecute.Parameters.Add(New SqlParameter("@bppn", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, String.Empty, DataRowVersion.Proposed, _ppn))
				cmdToExecute.Parameters.Add(New SqlParameter("@daexpired", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, String.Empty, DataRowVersion.Proposed, _expired))
				_mainConnection.Open()
				cmdToExecute.ExecuteNonQuery()

				Return True

			Catch ex As Exception
				'Manager Exception Handling
				'Published Using the ExceptionManager
				ExceptionManager.Publish(ex)

			Finally
				_mainConnection.Close()
				cmdToExecute.Dispose()
			End Try

		End Function

		''' <summary>
		''' Removes the row matched by nobukti and counter. Returns True even if no row matched,
		''' because the affected-row count from ExecuteNonQuery is not checked.
		''' </summary>
		Public Overrides Function Delete() As Boolean

			Dim cmdToExecute As SqlCommand = New SqlCommand

			cmdToExecute.CommandText = "spfm_PembCashDT_Delete"

			' Set the Command Type to stored procedure
			cmdToExecute.CommandType = CommandType.StoredProcedure

			' Open connection.
			cmdToExecute.Connection = _mainConnection

			' Add Parameters to SPROC
			Try

				cmdToExecute.Parameters.Add(New SqlParameter("@snobukti", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _nobukti))
				cmdToExecute.Parameters.Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _counter))
				_mainConnection.Open()
				cmdToExecute.ExecuteNonQuery()

				Return True

			Catch ex As Exception
				'Manager Exception Handling
				'Published Using the ExceptionManager
				ExceptionManager.Publish(ex)

			Finally
				_mainConnection.Close()
				cmdToExecute.Dispose()
			End Try
		End Function

		Public Function DeleteByNoBukti() As Boolean

			Dim cmdToExecute As SqlCommand = New SqlCommand

			cmdToExecute.CommandText = "spfm_PembCash_DeleteByNoBukti"

			' Set the Command Type to stored procedure
			cmdToExecute.CommandType = CommandType.StoredProcedure

			' Open connection.
			cmdToExecute.Connection = _mainConnection

			' Add Parameters to SPROC
			Try

				cmdToExecute.Parameters.Add(New SqlParameter("@snobukti", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _nobukti))
				_mainConnection.Open()
				cmdToExecute.ExecuteNonQuery()

				Return True

			Catch ex As Exception
				'Manager Exception Handling
				'Published Using the ExceptionManager
				ExceptionManager.Publish(ex)

			Finally
				_mainConnection.Close()
				cmdToExecute.Dispose()
			End Try
		End Function

		''' <summary>
		''' Returns the select-all procedure's rows in a table named fm_dtpembcash. On error the
		''' result is Nothing, since SelectAll is assigned only after Fill succeeds. The fields are
		''' not touched.
		''' </summary>
		Public Overrides Function SelectAll() As DataTable
			Dim cmdToExecute As SqlCommand = New SqlCommand

			cmdToExecute.CommandText = "spfm_PembCashDT_SelectAll"

			' Set the Command Type to stored procedure
			cmdToExecute.CommandType = CommandType.StoredProcedure

			' Declare DataAdapter and DataTable
			Dim dt As DataTable = New DataTable("fm_dtpembcash")
			' The adapter receives the command before the command's connection is set. This order
			' works because Fill uses whatever connection the command holds when it runs.
			Dim dtAdapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)

			' Open connection.
			cmdToExecute.Connection = _mainConnection

			' Execute query
			Try
				_mainConnection.Open()

				' Fill leaves an already-open connection open, hence the explicit Close in
				' Finally.
				dtAdapter.Fill(dt)
				SelectAll = dt

			Catch ex As Exception
				'Manager Exception Handling
				'Published Using the ExceptionManager
				ExceptionManager.Publish(ex)
			Finally
				_mainConnection.Close()
				cmdToExecute.Dispose()
				dtAdapter.Dispose()
			End Try
		End Function

		''' <summary>
		''' Loads the row of the current Nobukti and Counter into the fields. Returns the table,
		''' empty when no row matches, or Nothing when an error was published.
		''' </summary>
		Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
			' ExecuteTable from the base class runs the procedure with both key parameters, built
			' as Char(10) and UniqueIdentifier like the write methods.
			Dim table As DataTable = ExecuteTable("spfm_PembCashDT_SelectOne", _
				New SqlParameter("@snobukti", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _nobukti), _
				New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _counter))
			' Only the first row is copied. A DBNull column leaves the existing field untouched,
			' so values from an earlier load or from the setters can survive this call.
			If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
				With table.Rows(0)
					If Not IsDBNull(.Item("nobukti")) Then _nobukti = CStr(.Item("nobukti"))
					If Not IsDBNull(.Item("kdbarang")) Then _kdbarang = CStr(.Item("kdbarang"))
					If Not IsDBNull(.Item("satuan")) Then _satuan = CStr(.Item("satuan"))
					If Not IsDBNull(.Item("faktor")) Then _faktor = CDbl(.Item("faktor"))
					' CDec yields a Decimal that converts implicitly to SqlMoney. CStr, CDbl,
					' CBool, CDate and the Guid cast likewise convert implicitly into their
					' SqlTypes fields.
					If Not IsDBNull(.Item("harga")) Then _harga = CDec(.Item("harga"))
					If Not IsDBNull(.Item("qty")) Then _qty = CDbl(.Item("qty"))
					If Not IsDBNull(.Item("diskon")) Then _diskon = CDbl(.Item("diskon"))
					If Not IsDBNull(.Item("ppn")) Then _ppn = CBool(.Item("ppn"))
					If Not IsDBNull(.Item("expired")) Then _expired = CDate(.Item("expired"))
					If Not IsDBNull(.Item("counter")) Then _counter = CType(.Item("counter"), Guid)
					If Not IsDBNull(.Item("posting")) Then _posting = CBool(.Item("posting"))
				End With
			End If
			Return table
		End Function

		Public Function SelectForSalinPembelian() As DataTable
			Dim cmdToExecute As SqlCommand = New SqlCommand

			cmdToExecute.CommandText = "spfm_PembCashDT_SalinPembelian"

			' Set the Command Type to stored procedure
			cmdToExecute.CommandType = CommandType.StoredProcedure

			' Declare DataAdapter and DataTable
			Dim dt As DataTable = New DataTable("fm_dtpembcash")
			Dim dtAdapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)

			' Open connection.
			cmdToExecute.Connection = _mainConnection

			' Execute query
			Try
				cmdToExecute.Parameters.Add(New SqlParameter("@snobukti", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, String.Empty, DataRowVersion.Proposed, _nobukti))
				_mainConnection.Open()

				dtAdapter.Fill(dt)
				SelectForSalinPembelian = dt

			Catch ex As Exception
				'Manager Exception Handling
				'Published Using the ExceptionManager
				ExceptionManager.Publish(ex)
			Finally
				_mainConnection.Close()
				cmdToExecute.Dispose()
				dtAdapter.Dispose()
			End Try
		End Function

#End Region

		''' <summary>
		''' The lines of cash purchase Nobukti; the first line fills Counter and Kdbarang.
		''' </summary>
		Public Function SelectByNoBukti(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
			' The parameter type here is inferred from the SqlString value rather than declared as
			' Char(10) as in the other methods.
			Dim table As DataTable = ExecuteTable("spfm_PembCashDT_SelectByNoBukti", New SqlClient.SqlParameter("@snobukti", _nobukti))
			If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
				With table.Rows(0)
					' The counter is wrapped explicitly in SqlGuid, and a DBNull column keeps the
					' previous counter. Kdbarang is overwritten with the ProcessNull.GetString
					' result either way. With several lines returned, only the first line's values
					' are loaded.
					If Not IsDBNull(.Item("counter")) Then _counter = New SqlTypes.SqlGuid(CType(.Item("counter"), Guid))
					_kdbarang = ProcessNull.GetString(.Item("kdbarang"))
				End With
			End If
			Return table
		End Function

#Region " Class Property Declarations "
		Public Property Nobukti() As SqlTypes.SqlString
			Get
				Return _nobukti
			End Get
			Set(ByVal Value As SqlTypes.SqlString)
				' Required fields reject SqlNull with ArgumentOutOfRangeException. In VB,
				' assigning Nothing to a SqlTypes property gives the Null default, so Nobukti =
				' Nothing throws here.
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("Nobukti", "Nobukti can't be NULL")
				Else
					_nobukti = Value
				End If
			End Set
		End Property

		''' <summary>
		''' Counter, Ppn, Expired and Posting accept Null, so these can be cleared and then sent as
		''' NULL by Update.
		''' </summary>
		Public Property Counter() As SqlTypes.SqlGuid
			Get
				Return _counter
			End Get
			Set(ByVal Value As SqlTypes.SqlGuid)
				_counter = Value
			End Set
		End Property

		Public Property Kdbarang() As SqlTypes.SqlString
			Get
				Return _kdbarang
			End Get
			Set(ByVal Value As SqlTypes.SqlString)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("Kdbarang", "Kdbarang can't be NULL")
				Else
					_kdbarang = Value
				End If
			End Set
		End Property

		Public Property Satuan() As SqlTypes.SqlString
			Get
				Return _satuan
			End Get
			Set(ByVal Value As SqlTypes.SqlString)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("Satuan", "Satuan can't be NULL")
				Else
					_satuan = Value
				End If
			End Set
		End Property

		Public Property Faktor() As SqlTypes.SqlDouble
			Get
				Return _faktor
			End Get
			Set(ByVal Value As SqlTypes.SqlDouble)
				' Only Null is refused; zero and negative factors pass the check unchanged.
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("Faktor", "Faktor can't be NULL")
				Else
					_faktor = Value
				End If
			End Set
		End Property

		Public Property Harga() As SqlTypes.SqlMoney
			Get
				Return _harga
			End Get
			Set(ByVal Value As SqlTypes.SqlMoney)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("Harga", "Harga can't be NULL")
				Else
					_harga = Value
				End If
			End Set
		End Property

		Public Property Qty() As SqlTypes.SqlDouble
			Get
				Return _qty
			End Get
			Set(ByVal Value As SqlTypes.SqlDouble)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("Qty", "Qty can't be NULL")
				Else
					_qty = Value
				End If
			End Set
		End Property

		Public Property Diskon() As SqlTypes.SqlDouble
			Get
				Return _diskon
			End Get
			Set(ByVal Value As SqlTypes.SqlDouble)
				' Only Null is refused; any discount value, including zero or negative, is stored
				' as given.
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("Diskon", "Diskon can't be NULL")
				Else
					_diskon = Value
				End If
			End Set
		End Property

		Public Property Ppn() As SqlTypes.SqlBoolean
			Get
				Return _ppn
			End Get
			Set(ByVal Value As SqlTypes.SqlBoolean)
				_ppn = Value
			End Set
		End Property

		Public Property Expired() As SqlTypes.SqlDateTime
			Get
				Return _expired
			End Get
			Set(ByVal Value As SqlTypes.SqlDateTime)
				' A Null value here is sent to the insert and update procedures as NULL for
				' @daexpired.
				_expired = Value
			End Set
		End Property

		Public Property Posting() As SqlTypes.SqlBoolean
			Get
				Return _posting
			End Get
			Set(ByVal Value As SqlTypes.SqlBoolean)
				' Changes only this object; no write method passes posting to the database.
				_posting = Value
			End Set
		End Property
#End Region

	End Class
#End Region

End Namespace
#End Region
