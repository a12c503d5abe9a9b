' Keeps a supplier's contract value for one tahun and moves it through four stored procedures.
' Each method opens _mainConnection for its own call, runs the procedure and closes the connection
' in Finally. Errors are passed to ExceptionManager, and the caller gets False or Nothing. Delete
' sends only kdsupplier and tahun, and Update sends those two along with the new value. SelectAll
' filters on kdsupplier, so that field must be set before any of these calls.
Imports DRAVANIX.Common

#Region "Custom Component Manual"
Namespace BussinessRules
	Public Class NilaiKontrakSupplier
		Inherits BRInteractionBase
		' Variables
		Private _kdsupplier As SqlTypes.SqlString
		Private _tahun As SqlTypes.SqlString
		Private _usrinsert As SqlTypes.SqlString
		Private _usrupdate As SqlTypes.SqlString
		Private _nilai As SqlTypes.Sqlmoney
		Private _tglinsert As SqlTypes.Sqldatetime
		Private _tglupdate As SqlTypes.Sqldatetime

		Public Sub New()
		End Sub

		''' <summary>
		''' Stores the string through the inherited ConnectionString. The parameterless constructor
		''' leaves this to the caller.
		''' </summary>
		Public Sub New(ByVal strConnectionString As String)
			Me.ConnectionString = strConnectionString
		End Sub

		''' <summary>
		''' Sends both user columns, so usrinsert and usrupdate should be set together for a new
		''' row. Returns True once the procedure runs, or False after a published error.
		''' </summary>
		Public Overrides Function Insert() As Boolean
			Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand

			cmdToExecute.CommandText = "spfm_NilaiKontrakSupplier_Insert"

			'mengeset SqlCommand akan menjalankan stored procedure
			cmdToExecute.CommandType = CommandType.StoredProcedure

			'Mengeset koneksi yang dipakai oleh SqlCommand
			cmdToExecute.Connection = _mainConnection

			' gunakan try-catch untuk menangkap semua eror yang mungkin terjadi
			Try
				' Menambah para meter
				'------------------ Add Parameters to SPROC ------------------
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@kdsupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdsupplier))
				' Size 4 cuts any longer tahun to its first four characters.
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@tahun", SqlDbType.Char, 4, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _tahun))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@nilai", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _nilai))
				' Char size 10 cuts user names longer than 10 characters. The precision argument
				' plays no part for a Char parameter.
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@usrinsert", SqlDbType.Char, 10, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _usrinsert))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _usrupdate))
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
		''' usrinsert is not sent here, so an update cannot change who inserted the row.
		''' </summary>
		Public Overrides Function Update() As Boolean
			Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand

			cmdToExecute.CommandText = "spfm_NilaiKontrakSupplier_Update"

			'mengeset SqlCommand akan menjalankan stored procedure
			cmdToExecute.CommandType = CommandType.StoredProcedure

			'Mengeset koneksi yang dipakai oleh SqlCommand
			cmdToExecute.Connection = _mainConnection

			' gunakan try-catch untuk menangkap semua eror yang mungkin terjadi
			Try
				'------------------ Add Parameters to SPROC ------------------
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@kdsupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdsupplier))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@tahun", SqlDbType.Char, 4, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _tahun))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@nilai", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _nilai))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _usrupdate))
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
		''' The row is picked by kdsupplier and tahun alone, and nilai and the user fields are not
		''' sent.
		''' </summary>
		Public Overrides Function Delete() As Boolean
			Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand

			cmdToExecute.CommandText = "spfm_NilaiKontrakSupplier_Delete"

			'mengeset SqlCommand akan menjalankan stored procedure
			cmdToExecute.CommandType = CommandType.StoredProcedure

			'Mengeset koneksi yang dipakai oleh SqlCommand
			cmdToExecute.Connection = _mainConnection

			' gunakan try-catch untuk menangkap semua eror yang mungkin terjadi
			Try
				'------------------ Add Parameters to SPROC ------------------
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@kdsupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdsupplier))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@tahun", SqlDbType.Char, 4, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _tahun))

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
		''' Despite its name, this passes the current kdsupplier to the procedure, so set kdsupplier
		''' before calling. Returns Nothing after a published error.
		''' </summary>
		Public Overrides Function SelectAll() As DataTable
			Dim SelectCmd As SqlClient.SqlCommand = New SqlClient.SqlCommand
			SelectCmd.CommandText = "spfm_NilaiKontrakSupplier_SelectAll"

			'mengeset SqlCommand akan menjalankan stored procedure
			SelectCmd.CommandType = CommandType.StoredProcedure

			Dim dtbResult As DataTable = New DataTable("fm_nilaiKontrakSupplier")
			Dim dapResult As New SqlClient.SqlDataAdapter(SelectCmd)

			' Attach the connection to the  SqlCommand
			SelectCmd.Connection = _mainConnection

			Try
				'----------------------- Add Parameter SPROC ----------------------
				SelectCmd.Parameters.Add(New SqlClient.SqlParameter("@kdsupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdsupplier))
				'------------------------------------------------------------------

				' Open connection and execute query.
				_mainConnection.Open()

				' The table is named fm_nilaiKontrakSupplier. Fill leaves the open connection to
				' the Finally block to close.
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


#Region " Properties "
		' Property field
		Public Property kdsupplier() As SqlTypes.SqlString
			Get
				Return _kdsupplier
			End Get
			Set(ByVal Value As SqlTypes.SqlString)
				' Each setter in this region rejects a null value with
				' ArgumentOutOfRangeException. A field that is never set keeps the SqlTypes
				' default, which is null.
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("kdsupplier", "kdsupplier can't be NULL")
				Else
					_kdsupplier = Value
				End If
			End Set
		End Property

		Public Property tahun() As SqlTypes.SqlString
			Get
				Return _tahun
			End Get
			Set(ByVal Value As SqlTypes.SqlString)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("tahun", "tahun can't be NULL")
				Else
					_tahun = Value
				End If
			End Set
		End Property

		Public Property nilai() As SqlTypes.Sqlmoney
			Get
				Return _nilai
			End Get
			Set(ByVal Value As SqlTypes.Sqlmoney)
				' A null contract value is refused, but zero is allowed.
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("nilai", "nilai can't be NULL")
				Else
					_nilai = Value
				End If
			End Set
		End Property

		Public Property usrinsert() As SqlTypes.SqlString
			Get
				Return _usrinsert
			End Get
			Set(ByVal Value As SqlTypes.SqlString)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("usrinsert", "usrinsert can't be NULL")
				Else
					_usrinsert = Value
				End If
			End Set
		End Property

		Public Property usrupdate() As SqlTypes.SqlString
			Get
				Return _usrupdate
			End Get
			Set(ByVal Value As SqlTypes.SqlString)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("usrupdate", "usrupdate can't be NULL")
				Else
					_usrupdate = Value
				End If
			End Set
		End Property

		''' <summary>
		''' None of the four procedure calls above sends tglinsert or tglupdate, so they are kept
		''' only on this object.
		''' </summary>
		Public Property tglinsert() As SqlTypes.Sqldatetime
			Get
				Return _tglinsert
			End Get
			Set(ByVal Value As SqlTypes.Sqldatetime)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("tglinsert", "tglinsert can't be NULL")
				Else
					_tglinsert = Value
				End If
			End Set
		End Property

		Public Property tglupdate() As SqlTypes.Sqldatetime
			Get
				Return _tglupdate
			End Get
			Set(ByVal Value As SqlTypes.Sqldatetime)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("tglupdate", "tglupdate can't be NULL")
				Else
					_tglupdate = Value
				End If
			End Set
		End Property


#End Region

	End Class
#End Region

End Namespace
