' Keeps one record in SqlTypes fields and moves it to and from the database through the
' spfm_Gudang stored procedures. Insert, Update and Delete bind the fields as input parameters on
' the inherited connection, open it, execute and close it again. SelectAll returns every row
' without changing the fields. SelectOne runs the other way: it reads the row for the current key
' through the base ExecuteTable helper and copies its non-null columns back into the fields.
' Errors in the CRUD methods are published rather than thrown, so results come back as False or
' Nothing.
Option Explicit On
#Region "   Imports   "
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports Microsoft.VisualBasic
Imports DRAVANIX.Common
#End Region

Namespace BussinessRules
''' <summary>
''' Every setter except AmmGudang rejects null, but SelectOne writes the fields directly and so
''' bypasses those checks.
''' </summary>
Public Class gudang
    Inherits BRInteractionBase

#Region "   Private Variables   "
	''' <summary>
	''' These fields start as SqlTypes nulls and change only through a property or through
	''' SelectOne.
	''' </summary>
	Private _discontinue As SqlBoolean
	Private _telepon As SqlString
	Private _accGudang As SqlString
	Private _kdGudang As SqlString
	Private _nmGudang As SqlString
	Private _ammGudang As SqlMoney
	Private _alamat As SqlString
#End Region

	Public Sub New()
	End Sub

	Public Sub New(ByVal strConnectionString As String)
		Me.ConnectionString = strConnectionString
	End Sub

#Region "   CRUD Command   "
	''' <summary>
	''' Passes all seven fields to spfm_Gudang_Insert. A failure is published, and the function ends
	''' without a Return, which gives False.
	''' </summary>
	Public Overrides Function Insert() As Boolean
		Dim _objCmd As New SqlCommand

		'   Set type of command
		_objCmd.CommandText = "spfm_Gudang_Insert"
		_objCmd.CommandType = CommandType.StoredProcedure

		'   Assign connection from business base
		_objCmd.Connection = Me._mainConnection

		Try
			'   Add parameters
			_objCmd.Parameters.Add(New SqlParameter("@skdGudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdGudang))
			' Size caps what is sent, because SqlClient truncates input strings to Size. A
			' 60-character name, for example, reaches the procedure as its first 50 characters.
			_objCmd.Parameters.Add(New SqlParameter("@snmGudang", SqlDbType.Char, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nmGudang))
			_objCmd.Parameters.Add(New SqlParameter("@salamat", SqlDbType.NVarChar, 100, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _alamat))
			_objCmd.Parameters.Add(New SqlParameter("@stelepon", SqlDbType.Char, 20, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _telepon))
			_objCmd.Parameters.Add(New SqlParameter("@saccGudang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _accGudang))
			' Money with precision 19 and scale 4 matches SQL money, which keeps four decimal
			' places.
			_objCmd.Parameters.Add(New SqlParameter("@curammGudang", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _ammGudang))
			_objCmd.Parameters.Add(New SqlParameter("@bdiscontinue", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _discontinue))

			'   open connection
			Me._mainConnection.Open()

			'   execute query
			_objCmd.ExecuteNonQuery()
			' A Return inside Try still passes through Finally, which closes the connection and
			' disposes the command.
			Return True

		Catch ex As Exception
			'   error handler
			ExceptionManager.Publish(ex)
		Finally
			'   close connection
			Me._mainConnection.Close()
			_objCmd.Dispose()
		End Try
	End Function

	''' <summary>
	''' Sends the same seven parameters as Insert. The row count from ExecuteNonQuery is dropped, so
	''' True does not show that a row with this key existed.
	''' </summary>
	Public Overrides Function Update() As Boolean
		Dim _objCmd As New SqlCommand

		'   Set type of command
		_objCmd.CommandText = "spfm_Gudang_Update"
		_objCmd.CommandType = CommandType.StoredProcedure

		'   Assign connection from business base
		_objCmd.Connection = Me._mainConnection

		Try
			'   Add parameters
			_objCmd.Parameters.Add(New SqlParameter("@skdGudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdGudang))
			_objCmd.Parameters.Add(New SqlParameter("@snmGudang", SqlDbType.Char, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nmGudang))
			_objCmd.Parameters.Add(New SqlParameter("@salamat", SqlDbType.NVarChar, 100, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _alamat))
			_objCmd.Parameters.Add(New SqlParameter("@stelepon", SqlDbType.Char, 20, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _telepon))
			_objCmd.Parameters.Add(New SqlParameter("@saccGudang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _accGudang))
			_objCmd.Parameters.Add(New SqlParameter("@curammGudang", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _ammGudang))
			_objCmd.Parameters.Add(New SqlParameter("@bdiscontinue", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _discontinue))

			'   open connection
			Me._mainConnection.Open()

			'   execute query
			_objCmd.ExecuteNonQuery()
			Return True

		Catch ex As Exception
			'   error handler
			ExceptionManager.Publish(ex)
		Finally
			'   close connection
			Me._mainConnection.Close()
			_objCmd.Dispose()
		End Try
	End Function

	''' <summary>
	''' Needs only _kdGudang, and the other fields are ignored. As with Update, a key with no row
	''' still returns True.
	''' </summary>
	Public Overrides Function Delete() As Boolean
		Dim _objCmd As New SqlCommand

		'   Set type of command
		_objCmd.CommandText = "spfm_Gudang_Delete"
		_objCmd.CommandType = CommandType.StoredProcedure

		'   Assign connection from business base
		_objCmd.Connection = Me._mainConnection

		Try
			'   Add parameter(s)
			_objCmd.Parameters.Add(New SqlParameter("@skdGudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdGudang))

			'   open connection
			Me._mainConnection.Open()

			'   execute query
			_objCmd.ExecuteNonQuery()
			Return True

		Catch ex As Exception
			'   error handler
			ExceptionManager.Publish(ex)
		Finally
			'   close connection
			Me._mainConnection.Close()
			_objCmd.Dispose()
		End Try
	End Function

	''' <summary>
	''' Returns all rows in a table named fm_gudang and leaves the fields as they were. After a
	''' published error it returns Nothing.
	''' </summary>
	Public Overrides Function SelectAll() As DataTable
		Dim _objCmd As New SqlCommand

		'   Set type of command
		_objCmd.CommandText = "spfm_Gudang_SelectAll"
		_objCmd.CommandType = CommandType.StoredProcedure

		'   Create a dataset to contain the results after that, create a data adapter and 
		'   associate it with the query you just built. 
		Dim _dtResult As New DataTable("fm_gudang")
		Dim _objDA As New SqlDataAdapter(_objCmd)

		'   Fill the dataset using the data adapter.
		_objCmd.Connection = Me._mainConnection
		Try
			' Opening before Fill makes the adapter leave the connection open, so the Finally
			' block is what closes it.
			Me._mainConnection.Open()
			_objDA.Fill(_dtResult)
			Return _dtResult '    return the dataset

		Catch ex As Exception
			'   error handler
			ExceptionManager.Publish(ex)
		Finally
			'   close connection
			Me._mainConnection.Close()
			_objCmd.Dispose()
			_objDA.Dispose()
		End Try
	End Function

	''' <summary>
	''' Loads the row of the current KdGudang into the fields. Returns the table, empty when no row
	''' matches, or Nothing when an error was published.
	''' </summary>
	Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
		' The lookup uses _kdGudang as it stands, so KdGudang must be set first. If the key is
		' still null, a NULL key is sent.
		Dim table As DataTable = ExecuteTable("spfm_Gudang_SelectOne", New SqlParameter("@skdGudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdGudang))
		' Only the first row is copied, and an empty or missing table leaves every field
		' unchanged.
		If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
			With table.Rows(0)
				' DB-null columns are skipped, so the matching field keeps its earlier value
				' instead of becoming null. Reusing one instance for several keys can therefore
				' mix values from two rows.
				If Not IsDBNull(.Item("kdGudang")) Then _kdGudang = CStr(.Item("kdGudang"))
				If Not IsDBNull(.Item("nmGudang")) Then _nmGudang = CStr(.Item("nmGudang"))
				If Not IsDBNull(.Item("alamat")) Then _alamat = CStr(.Item("alamat"))
				If Not IsDBNull(.Item("telepon")) Then _telepon = CStr(.Item("telepon"))
				If Not IsDBNull(.Item("accGudang")) Then _accGudang = CStr(.Item("accGudang"))
				' CDec and CBool give Decimal and Boolean, which convert implicitly to the
				' SqlMoney and SqlBoolean fields.
				If Not IsDBNull(.Item("ammGudang")) Then _ammGudang = CDec(.Item("ammGudang"))
				If Not IsDBNull(.Item("discontinue")) Then _discontinue = CBool(.Item("discontinue"))
			End With
		End If
		Return table
	End Function

#End Region

    ''' <summary>
    ''' Null is refused here, but a new instance still holds a null key until this is set or
    ''' SelectOne fills it.
    ''' </summary>
    Public Property KdGudang() As SqlString
        Get
            Return _kdGudang
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("KdGudang", _
                    "KdGudang can't be NULL")
            End If
            _kdGudang = Value
        End Set
    End Property

	Public Property NmGudang() As SqlString
		Get
			Return _nmGudang
		End Get
		Set(ByVal Value As SqlString)
			If Value.IsNull Then
				Throw New ArgumentOutOfRangeException("NmGudang", _
					"NmGudang can't be NULL")
			End If
			_nmGudang = Value
		End Set
	End Property

	Public Property Alamat() As SqlString
		Get
			Return _alamat
		End Get
		Set(ByVal Value As SqlString)
			If Value.IsNull Then
				Throw New ArgumentOutOfRangeException("Alamat", _
					"Alamat can't be NULL")
			End If
			_alamat = Value
		End Set
	End Property

	Public Property Telepon() As SqlString
		Get
			Return _telepon
		End Get
		Set(ByVal Value As SqlString)
			If Value.IsNull Then
				Throw New ArgumentOutOfRangeException("Telepon", _
					"Telepon can't be NULL")
			End If
			_telepon = Value
		End Set
	End Property

	Public Property AccGudang() As SqlString
		Get
			Return _accGudang
		End Get
		Set(ByVal Value As SqlString)
			If Value.IsNull Then
				Throw New ArgumentOutOfRangeException("AccGudang", _
					"AccGudang can't be NULL")
			End If
			_accGudang = Value
		End Set
	End Property

	Public Property AmmGudang() As SqlMoney
		Get
			Return _ammGudang
		End Get
		Set(ByVal Value As SqlMoney)
			_ammGudang = Value
		End Set
	End Property

	''' <summary>
	''' The setter refuses null, yet the field stays null on a fresh instance whose loaded row has a
	''' DB-null discontinue column.
	''' </summary>
	Public Property Discontinue() As SqlBoolean
		Get
			Return _discontinue
		End Get
		Set(ByVal Value As SqlBoolean)
			If Value.IsNull Then
				Throw New ArgumentOutOfRangeException("Discontinue", _
					"Discontinue can't be NULL")
			End If
			_discontinue = Value
		End Set
	End Property

End Class
End Namespace
