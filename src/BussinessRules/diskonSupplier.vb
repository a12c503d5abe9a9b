' Keeps one supplier discount record, keyed by supplier code and item code, in private SqlTypes
' fields and moves it to and from the database through stored procedures. Callers set the fields
' through the properties, then call Insert, Update, Delete or a select method, each of which
' builds its parameters from the current field values. Every hand-built method opens the inherited
' _mainConnection, runs one procedure and closes the connection in Finally. SelectOne writes the
' matched row back into the fields, so a later Update or Delete sends the loaded values. Failures
' are published through ExceptionManager and not rethrown, so a failed call returns the type's
' default: False or Nothing.
Imports System.Data
Imports System.Data.SqlClient
Imports DRAVANIX.Common
Imports DRAVANIX.Medinfras.Common.Security

Namespace BussinessRules
	Public Class diskonSupplier
		Inherits BRInteractionBase
		Private _KdSupplier As SqlTypes.SqlString
		Private _kdbarang As SqlTypes.SqlString
		Private _updater As SqlTypes.SqlString
		Private _diskon As SqlTypes.SqlDouble
		Private _jmdiscobat As SqlTypes.SqlDouble
		Private _lupdate1 As SqlTypes.SqlDateTime
		Private _Ex As SqlClient.SqlException

		Public Sub New()
		End Sub
		''' <summary>
		''' Sets the inherited ConnectionString; the parameterless constructor leaves it unset.
		''' </summary>
		Public Sub New(ByVal strConnectionString As String)
			ConnectionString = strConnectionString
		End Sub

		''' <summary>
		''' Sends all five fields as they stand; a field never assigned still holds its SqlTypes
		''' Null value.
		''' </summary>
		Public Overrides Function Insert() As Boolean
			Dim cmd As New SqlCommand
			cmd.CommandText = "spfm_DiskonSupplier_Insert"
			cmd.CommandType = CommandType.StoredProcedure
			cmd.Connection = _mainConnection

			Try
				With cmd.Parameters

					.Add(New SqlParameter("@sKdSupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _KdSupplier))
					.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdbarang))
					.Add(New SqlParameter("@fdiskon", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _diskon))
					' AddWithValue infers the parameter type from the SqlDateTime value, while
					' Update declares the same parameter explicitly as DateTime.
					.AddWithValue("@dalupdate1", _lupdate1)
					.Add(New SqlParameter("@updater", SqlDbType.VarChar, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _updater))

				End With
				' The connection is opened only for the call, and Finally closes it and disposes
				' the command even when ExecuteNonQuery throws.
				_mainConnection.Open()
				cmd.ExecuteNonQuery()
				' Reached only when the procedure runs without an exception; after the Catch the
				' function ends without a Return, so the caller gets False.
				Return True
			Catch ex As Exception
				ExceptionManager.Publish(ex)
			Finally
				_mainConnection.Close()
				cmd.Dispose()
			End Try

		End Function
		''' <summary>
		''' Uses the same five parameters as Insert, so the target row is presumably identified by
		''' the two key fields and the others carry the new values.
		''' </summary>
		Public Overrides Function Update() As Boolean
			Dim cmd As New SqlCommand
			cmd.CommandText = "spfm_DiskonSupplier_Update"
			cmd.CommandType = CommandType.StoredProcedure
			cmd.Connection = _mainConnection

			Try
				With cmd.Parameters

					.Add(New SqlParameter("@skdsupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _KdSupplier))
					.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdbarang))
					.Add(New SqlParameter("@fdiskon", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _diskon))
					.Add(New SqlParameter("@dalupdate1", SqlDbType.DateTime, 10, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _lupdate1))
					.Add(New SqlParameter("@updater", SqlDbType.VarChar, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _updater))

				End With
				_mainConnection.Open()
				cmd.ExecuteNonQuery()
				Return True
			Catch ex As Exception
				ExceptionManager.Publish(ex)
			Finally
				_mainConnection.Close()
				cmd.Dispose()
			End Try

		End Function
		''' <summary>
		''' Only the two key fields are sent; discount, date and updater play no part in a delete.
		''' </summary>
		Public Overrides Function Delete() As Boolean
			Dim cmd As New SqlCommand
			cmd.CommandText = "spfm_DiskonSupplier_Delete"
			cmd.CommandType = CommandType.StoredProcedure
			cmd.Connection = _mainConnection

			Try
				cmd.Parameters.Add(New SqlParameter("@KdSupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _KdSupplier))
				cmd.Parameters.Add(New SqlParameter("@kdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdbarang))

				_mainConnection.Open()
				cmd.ExecuteNonQuery()
				Return True
			Catch ex As Exception
				ExceptionManager.Publish(ex)
			Finally
				_mainConnection.Close()
				cmd.Dispose()
			End Try

		End Function
		''' <summary>
		''' Filters on _KdSupplier alone, so KdSupplier must be set first; the item code is ignored
		''' here.
		''' </summary>
		Public Function SelectBySupplier() As DataTable
			Dim cmd As New SqlCommand
			cmd.CommandText = "spfm_DiskonSupplier_SelectBySupplier"
			cmd.CommandType = CommandType.StoredProcedure
			Dim dt As New DataTable("fm_diskonsupplier")
			Dim da As New SqlDataAdapter(cmd)
			cmd.Connection = _mainConnection

			Try
				cmd.Parameters.Add(New SqlParameter("@kdsupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _KdSupplier))

				_mainConnection.Open()
				' The adapter uses the connection opened above and leaves it open, which is why
				' Finally closes it explicitly.
				da.Fill(dt)
				Return dt
			Catch ex As Exception
				ExceptionManager.Publish(ex)
			Finally
				_mainConnection.Close()
				cmd.Dispose()
				da.Dispose()
			End Try

		End Function

		''' <summary>
		''' Takes no parameters, so the result does not depend on any field; the returned table is
		''' named "instansi", unlike the other select methods.
		''' </summary>
		Public Overrides Function SelectAll() As DataTable
			Dim cmd As New SqlCommand
			cmd.CommandText = "spfm_DiskonSupplier_SelectAll"
			cmd.CommandType = CommandType.StoredProcedure
			Dim dt As New DataTable("instansi")
			Dim da As New SqlDataAdapter(cmd)
			cmd.Connection = _mainConnection

			Try

				_mainConnection.Open()
				da.Fill(dt)
				Return dt
			Catch ex As Exception
				ExceptionManager.Publish(ex)
			Finally
				_mainConnection.Close()
				cmd.Dispose()
				da.Dispose()
			End Try

		End Function

		''' <summary>
		''' Loads the row of the current KdSupplier and KdBarang into the fields. Returns the table,
		''' empty when no row matches, or Nothing when an error was published.
		''' </summary>
		Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
			Dim table As DataTable = ExecuteTable("spfm_DiskonSupplier_SelectOne", _
				New SqlParameter("@KdSupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _KdSupplier), _
				New SqlParameter("@kdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdbarang))
			' An error (Nothing) or an empty result leaves every field unchanged, so the fields
			' still hold whatever the caller set before.
			If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
				With table.Rows(0)
					' A DBNull column is skipped rather than copied, so it does not clear a value
					' already in the field; the cast results widen implicitly into the SqlTypes
					' fields.
					If Not IsDBNull(.Item("KdSupplier")) Then _KdSupplier = CStr(.Item("KdSupplier"))
					If Not IsDBNull(.Item("kdbarang")) Then _kdbarang = CStr(.Item("kdbarang"))
					If Not IsDBNull(.Item("diskon")) Then _diskon = CDbl(.Item("diskon"))
					If Not IsDBNull(.Item("lupdate1")) Then _lupdate1 = CDate(.Item("lupdate1"))
					If Not IsDBNull(.Item("updater")) Then _updater = CStr(.Item("updater"))
				End With
			End If
			Return table
		End Function

		''' <summary>
		''' Takes no parameters, so which rows come back is decided entirely by the procedure.
		''' </summary>
		Public Function SelectForKonfirmasiDiskon() As DataTable
			Dim cmd As New SqlCommand
			cmd.CommandText = "spfm_DiskonSupplier_KonfirmasiDiskon"
			cmd.CommandType = CommandType.StoredProcedure
			Dim dt As New DataTable("fm_diskonsupplier")
			Dim da As New SqlDataAdapter(cmd)
			cmd.Connection = _mainConnection

			Try

				_mainConnection.Open()
				da.Fill(dt)
				Return dt
			Catch ex As Exception
				ExceptionManager.Publish(ex)
			Finally
				_mainConnection.Close()
				cmd.Dispose()
				da.Dispose()
			End Try

		End Function
		Public Property KdSupplier() As SqlTypes.SqlString
			Get
				Return _KdSupplier
			End Get
			Set(ByVal Value As SqlTypes.SqlString)
				' Each key and value setter rejects SqlTypes Null with
				' ArgumentOutOfRangeException, so these fields can only reach Null by never being
				' assigned.
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("KdSupplier", "KdSupplier can't be NULL")
				End If
				_KdSupplier = Value
			End Set
		End Property
		Public Property KdBarang() As SqlTypes.SqlString
			Get
				Return _kdbarang
			End Get
			Set(ByVal Value As SqlTypes.SqlString)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("KdBarang", "KdBarang can't be NULL")
				End If
				_kdbarang = Value
			End Set
		End Property
		Public Property Diskon() As SqlTypes.SqlDouble
			Get
				Return _diskon
			End Get
			Set(ByVal Value As SqlTypes.SqlDouble)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("Diskon", "Diskon can't be NULL")
				End If
				_diskon = Value
			End Set
		End Property
		Public Property Lupdate1() As SqlTypes.SqlDateTime
			Get
				Return _lupdate1
			End Get
			Set(ByVal Value As SqlTypes.SqlDateTime)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("Lupdate1", "Lupdate1 can't be NULL")
				End If
				_lupdate1 = Value
			End Set
		End Property

		Public Property updater() As SqlTypes.SqlString
			Get
				Return _updater
			End Get
			Set(ByVal Value As SqlTypes.SqlString)

				' Unlike the other setters, updater accepts Null and passes it straight through to
				' Insert, Update and UpdateKonfirmasiDiskon.
				_updater = Value
			End Set
		End Property

		''' <summary>
		''' Confirms the discount rises in <paramref name="rows"/> (kdsupplier, kdbarang,
		''' diskonterima) under the user in updater, all in one transaction.
		''' </summary>
		Public Function UpdateKonfirmasiDiskon(ByVal rows As DataTable) As Boolean
			' The only parameter built here is @updater, taken from _updater, so set updater
			' before calling; its SQL type is inferred from the SqlString value.
			Return ExecuteEachRow("spfm_DiskonSupplier_UpdateKonfirmasiDiskon", rows, New SqlParameter("@updater", _updater))
		End Function

	End Class
End Namespace
