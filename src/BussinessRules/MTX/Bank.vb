' Keeps one bank's card-fee setting in SqlTypes fields and moves it to and from stored procedures:
' bank code, account code, card type, fee amount and fee account code. Each method builds its own
' SqlCommand on the inherited _mainConnection, opens the connection just for that call and closes
' it in Finally. Since the instance has one connection, make one call at a time. Insert puts the
' procedure's output into Counter, and Update and Delete then use that Counter as the row key.
' Errors are passed to ExceptionManager rather than thrown, so callers get False or Nothing
' instead.
Imports DRAVANIX.Common

Namespace BussinessRules.MTX
	Public Class Bank
		Inherits BRInteractionBase
		' Variable
		Private _kdCoaCCFee As SqlTypes.SqlString
		Private _kdCoa As SqlTypes.SqlString
		Private _kdBank As SqlTypes.SqlString
		Private _TipeKartu As SqlTypes.SqlString
		Private _CCFee As SqlTypes.SqlMoney
		Private _Counter As SqlTypes.SqlDecimal
		Private _CounterHeader As SqlTypes.SqlDecimal

		Public Sub New()
		End Sub

		''' <summary>
		''' Stores the string through the inherited ConnectionString. With the parameterless
		''' constructor, the caller must set it before any database call.
		''' </summary>
		Public Sub New(ByVal strConnectionString As String)
			Me.ConnectionString = strConnectionString
		End Sub

		''' <summary>
		''' Sends every field except CounterHeader and returns True once the procedure has run.
		''' After a published exception, control leaves the Try without a Return, so the function
		''' gives its default, False.
		''' </summary>
		Public Overrides Function Insert() As Boolean
			Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand

			cmdToExecute.CommandText = "dbo.[spglmtx_Bank_Insert]"

			'mengeset SqlCommand akan menjalankan stored procedure
			cmdToExecute.CommandType = CommandType.StoredProcedure

			'Mengeset koneksi yang dipakai oleh SqlCommand
			cmdToExecute.Connection = _mainConnection

			' gunakan try-catch untuk menangkap semua eror yang mungkin terjadi
			Try
				' Menambah para meter
				'------------------ Add Parameters to SPROC ------------------
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@counter", SqlDbType.Decimal, 9, ParameterDirection.Output, True, 18, 0, "", DataRowVersion.Proposed, _Counter))
				' Size 10 on a Char parameter cuts a longer value to 10 characters before it is
				' sent. Shorter codes are sent as they are.
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@kdBank", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdBank))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@kdCoa", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdCoa))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@TpKartu", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _TipeKartu))
				' Money uses precision 19 and scale 4, so a fee of 2.5 is stored as 2.5000.
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@CCFee", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _CCFee))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@kdCoaCCFee", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdCoaCCFee))

				'------------------------------------------------------------

				'membuka koneksi
				_mainConnection.Open()

				'menjalankan SqlCommand
				cmdToExecute.ExecuteNonQuery()
				' Output parameters only hold their value after ExecuteNonQuery. If the procedure
				' leaves @counter unset, Counter becomes a null SqlDecimal, which the Counter
				' setter would refuse.
				_Counter = CType(cmdToExecute.Parameters("@counter").SqlValue, SqlTypes.SqlDecimal)

				Return True
			Catch ex As Exception
				ExceptionManager.Publish(ex)
			Finally
				' menutup koneksi
				_mainConnection.Close()
				cmdToExecute.Dispose()
			End Try

		End Function

		Public Overrides Function Update() As Boolean
			Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand

			cmdToExecute.CommandText = "dbo.[spglmtx_Bank_Update]"

			'mengeset SqlCommand akan menjalankan stored procedure
			cmdToExecute.CommandType = CommandType.StoredProcedure

			'Mengeset koneksi yang dipakai oleh SqlCommand
			cmdToExecute.Connection = _mainConnection

			' gunakan try-catch untuk menangkap semua eror yang mungkin terjadi
			Try
				'------------------ Add Parameters to SPROC ------------------
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@counter", SqlDbType.Decimal, 9, ParameterDirection.Input, True, 18, 0, "", DataRowVersion.Proposed, _Counter))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@kdBank", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdBank))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@kdCoa", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdCoa))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@TpKartu", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _TipeKartu))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@CCFee", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _CCFee))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@kdCoaCCFee", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdCoaCCFee))
				'------------------------------------------------------------

				'membuka koneksi
				_mainConnection.Open()

				'menjalankan SqlCommand
				cmdToExecute.ExecuteNonQuery()

				Return True
			Catch ex As Exception
				ExceptionManager.Publish(ex)
			Finally
				' menutup koneksi
				_mainConnection.Close()
				cmdToExecute.Dispose()
			End Try
		End Function

		''' <summary>
		''' Only Counter is sent, so the other fields do not matter for the delete.
		''' </summary>
		Public Overrides Function Delete() As Boolean
			Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand

			cmdToExecute.CommandText = "dbo.[spglmtx_Bank_Delete]"

			'mengeset SqlCommand akan menjalankan stored procedure
			cmdToExecute.CommandType = CommandType.StoredProcedure

			'Mengeset koneksi yang dipakai oleh SqlCommand
			cmdToExecute.Connection = _mainConnection

			' gunakan try-catch untuk menangkap semua eror yang mungkin terjadi
			Try
				'------------------ Add Parameters to SPROC ------------------
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@counter", SqlDbType.Decimal, 9, ParameterDirection.Input, True, 18, 0, "", DataRowVersion.Proposed, _Counter))

				'------------------------------------------------------------

				'membuka koneksi
				_mainConnection.Open()

				'menjalankan SqlCommand
				cmdToExecute.ExecuteNonQuery()

				Return True
			Catch ex As Exception
				ExceptionManager.Publish(ex)
			Finally
				' menutup koneksi
				_mainConnection.Close()
				cmdToExecute.Dispose()
			End Try

		End Function

		''' <summary>
		''' Takes no parameters and returns every row the procedure yields in a table named
		''' glmtx_Bank. After a published error it returns Nothing.
		''' </summary>
		Public Overrides Function SelectAll() As DataTable
			Dim SelectCmd As SqlClient.SqlCommand = New SqlClient.SqlCommand
			SelectCmd.CommandText = "dbo.[spglmtx_Bank_SelectAll]"

			'mengeset SqlCommand akan menjalankan stored procedure
			SelectCmd.CommandType = CommandType.StoredProcedure

			Dim dtbResult As DataTable = New DataTable("glmtx_Bank")
			' The adapter only keeps the command reference, so attaching the connection afterwards
			' still applies to Fill.
			Dim dapResult As New SqlClient.SqlDataAdapter(SelectCmd)

			' Attach the connection to the  SqlCommand
			SelectCmd.Connection = _mainConnection

			Try
				' Open connection and execute query.
				_mainConnection.Open()

				' Fill leaves an already open connection open. The Finally block closes it.
				dapResult.Fill(dtbResult)
				Return dtbResult
			Catch ex As Exception
				ExceptionManager.Publish(ex)
			Finally
				_mainConnection.Close()
				SelectCmd.Dispose()
				dapResult.Dispose()
			End Try
		End Function

		''' <summary>
		''' Only _kdBank is sent, so TipeKartu has no effect on this lookup. KdBank must be set
		''' first, or a null is passed.
		''' </summary>
		Public Function SelectByKdBank() As DataTable
			Dim SelectCmd As SqlClient.SqlCommand = New SqlClient.SqlCommand
			SelectCmd.CommandText = "dbo.[spglmtx_Bank_SelectByKdBank]"

			'mengeset SqlCommand akan menjalankan stored procedure
			SelectCmd.CommandType = CommandType.StoredProcedure

			Dim dtbResult As DataTable = New DataTable("glmtx_Bank")
			Dim dapResult As New SqlClient.SqlDataAdapter(SelectCmd)

			' Attach the connection to the  SqlCommand
			SelectCmd.Connection = _mainConnection

			Try
				'----------------------- Add Parameter SPROC ----------------------
				SelectCmd.Parameters.Add(New SqlClient.SqlParameter("@kdBank", SqlDbType.Char, 10, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _kdBank))
				'------------------------------------------------------------------

				' Open connection and execute query.
				_mainConnection.Open()

				dapResult.Fill(dtbResult)
				Return dtbResult
			Catch ex As Exception
				ExceptionManager.Publish(ex)
			Finally
				_mainConnection.Close()
				SelectCmd.Dispose()
				dapResult.Dispose()
			End Try
		End Function

		''' <summary>
		''' The fee row of KdBank and TipeKartu (set both first); the first row found fills CCFee.
		''' Returns Nothing after a published error.
		''' </summary>
		Public Function SelectByKdBankTpKartu() As DataTable
			Dim SelectCmd As SqlClient.SqlCommand = New SqlClient.SqlCommand
			SelectCmd.CommandText = "dbo.[spglmtx_Bank_SelectByKdBankTpKartu]"
			SelectCmd.CommandType = CommandType.StoredProcedure

			Dim dtbResult As DataTable = New DataTable("glmtx_Bank")
			Dim dapResult As New SqlClient.SqlDataAdapter(SelectCmd)
			SelectCmd.Connection = _mainConnection

			Try
				' Both codes come from the fields, so set KdBank and TipeKartu before calling.
				SelectCmd.Parameters.Add(New SqlClient.SqlParameter("@kdBank", SqlDbType.Char, 10, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _kdBank))
				SelectCmd.Parameters.Add(New SqlClient.SqlParameter("@tpkartu", SqlDbType.Char, 10, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _TipeKartu))

				_mainConnection.Open()
				dapResult.Fill(dtbResult)
				' With no rows, CCFee keeps whatever value it had before the call.
				If dtbResult.Rows.Count > 0 Then
					' CDec throws on a DBNull fee. That error is published, and the method then
					' returns Nothing even though Fill succeeded.
					_CCFee = New SqlTypes.SqlMoney(CDec(dtbResult.Rows(0).Item("CCFee")))
				End If
				Return dtbResult
			Catch ex As Exception
				ExceptionManager.Publish(ex)
			Finally
				_mainConnection.Close()
				SelectCmd.Dispose()
				dapResult.Dispose()
			End Try
		End Function

		''' <summary>
		''' Runs the same procedure as SelectByKdBankTpKartu, but takes the codes as arguments and
		''' leaves every field untouched. It returns the first row's fee as text.
		''' </summary>
		Public Function GetFeeKartu(ByVal kdbank As String, ByVal tpkartu As String) As String
			Dim SelectCmd As SqlClient.SqlCommand = New SqlClient.SqlCommand
			Dim SelectDa As SqlClient.SqlDataAdapter
			SelectCmd.CommandText = "dbo.[spglmtx_Bank_SelectByKdBankTpKartu]"

			'mengeset SqlCommand akan menjalankan stored procedure
			SelectCmd.CommandType = CommandType.StoredProcedure

			Dim dtbResult As DataTable = New DataTable("glmtx_Bank")
			SelectDa = New SqlClient.SqlDataAdapter(SelectCmd)

			' Nothing for a Decimal is 0, so when no row matches the result is "0".
			Dim rs As Decimal = Nothing

			' Attach the connection to the  SqlCommand
			SelectCmd.Connection = _mainConnection

			Try
				'----------------------- Add Parameter SPROC ----------------------
				SelectCmd.Parameters.Add(New SqlClient.SqlParameter("@kdBank", SqlDbType.Char, 10, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, New SqlTypes.SqlString(kdbank)))
				SelectCmd.Parameters.Add(New SqlClient.SqlParameter("@tpkartu", SqlDbType.Char, 10, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, New SqlTypes.SqlString(tpkartu)))

				'------------------------------------------------------------------

				' Open connection and execute query.
				_mainConnection.Open()

				SelectDa.Fill(dtbResult)

				If dtbResult.Rows.Count > 0 Then
					' Only the first row is read. A DBNull fee here fails the conversion, and the
					' method returns Nothing after publishing.
					rs = dtbResult.Rows(0).Item("CCFee")
				End If

				' On error control passes to the Catch, so a String result of Nothing means the
				' lookup failed, while "0" means no matching row.
				Return rs.ToString.Trim
			Catch ex As Exception
				ExceptionManager.Publish(ex)
			Finally
				_mainConnection.Close()
				SelectCmd.Dispose()
				SelectDa.Dispose()
			End Try
		End Function

#Region " Properties "
		' Property field
		Public Property Counter() As SqlTypes.SqlDecimal
			Get
				Return _Counter
			End Get
			Set(ByVal Value As SqlTypes.SqlDecimal)
				' Every setter in this region except CCFee's rejects a null with
				' ArgumentOutOfRangeException. Null values therefore reach these fields only when
				' they are never set, or through Insert's output.
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("Counter", "Counter can't be NULL")
				Else
					_Counter = Value
				End If
			End Set
		End Property

		Public Property CounterHeader() As SqlTypes.SqlDecimal
			Get
				Return _CounterHeader
			End Get
			Set(ByVal Value As SqlTypes.SqlDecimal)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("CounterHeader", "CounterHeader can't be NULL")
				Else
					_CounterHeader = Value
				End If
			End Set
		End Property

		Public Property KdBank() As SqlTypes.SqlString
			Get
				Return _kdBank
			End Get
			Set(ByVal Value As SqlTypes.SqlString)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("KdBank", "KdBank can't be NULL")
				Else
					_kdBank = Value
				End If
			End Set
		End Property

		Public Property KdCoa() As SqlTypes.SqlString
			Get
				Return _kdCoa
			End Get
			Set(ByVal Value As SqlTypes.SqlString)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("KdCoa", "KdCoa can't be NULL")
				Else
					_kdCoa = Value
				End If
			End Set
		End Property

		Public Property TipeKartu() As SqlTypes.SqlString
			Get
				Return _TipeKartu
			End Get
			Set(ByVal Value As SqlTypes.SqlString)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("TipeKartu", "TipeKartu can't be NULL")
				Else
					_TipeKartu = Value
				End If
			End Set
		End Property

		Public Property CCFee() As SqlTypes.SqlMoney
			Get
				Return _CCFee
			End Get
			Set(ByVal Value As SqlTypes.SqlMoney)
				' Unlike the other setters, this one accepts a null SqlMoney, which Insert and
				' Update then send to @CCFee.
				_CCFee = Value
			End Set
		End Property

		Public Property KdCoaCCFee() As SqlTypes.SqlString
			Get
				Return _kdCoaCCFee
			End Get
			Set(ByVal Value As SqlTypes.SqlString)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("KdCoaCCFee", "KdCoaCCFee can't be NULL")
				Else
					_kdCoaCCFee = Value
				End If
			End Set
		End Property
#End Region

	End Class
End Namespace
