' Runs four stored procedures for a prescription queue. All four are filtered or keyed by the
' prescription date in _tglresep, and the two updates also send the prescription number. Update
' and UpdateMatriks send identical parameters and differ only in the procedure they call; the same
' holds for SelectAll and SelectAllMatriks. Each call opens the inherited connection and closes it
' in Finally. A published error yields False for the updates and Nothing for the selects.
Imports System
Imports DRAVANIX.Common
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.SqlClient

Namespace BussinessRules


	Public Class AntrianResep
		Inherits BRInteractionBase

#Region "Private Instance Field Members"

		Private _AsalPasien As SqlString
		Private _noreg As SqlString
		Private _noresep As SqlString
		Private _norm As SqlString
		Private _nmPasien As SqlString
		Private _nmDokter As SqlString
		Private _tglresep As SqlDateTime

#End Region

#Region "Constructor"

		Public Sub New()

		End Sub

		Public Sub New(ByVal strConnectionString As String)
			Me.ConnectionString = strConnectionString
		End Sub


#End Region

#Region "Public Instance Methods"


		Public Overrides Function Update() As Boolean
			Dim cmd As New SqlCommand
			With cmd
				.CommandText = "spfm_AntrianResep_Update"
				.CommandType = CommandType.StoredProcedure
				.Connection = _mainConnection
				Try
					.Parameters.Add(New SqlParameter("@tglresep", _tglresep))
					' The prescription number goes as Char with size 35, so a longer value is cut
					' to 35 characters by the parameter. The source-column and row-version
					' arguments only matter to a data adapter; here only the value is used.
					.Parameters.Add(New SqlParameter("@noresep", SqlDbType.Char, 35, ParameterDirection.Input, _
							  False, 0, 0, "", DataRowVersion.Proposed, _noresep))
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
		''' Same two parameters as Update, sent to a different procedure. True means only that no
		''' exception was raised, since the affected-row count is not read.
		''' </summary>
		Public Function UpdateMatriks() As Boolean
			Dim cmd As New SqlCommand
			With cmd
				.CommandText = "spfm_AntrianResep_Update_Matriks"
				.CommandType = CommandType.StoredProcedure
				.Connection = _mainConnection
				Try
					.Parameters.Add(New SqlParameter("@tglresep", _tglresep))
					.Parameters.Add(New SqlParameter("@noresep", SqlDbType.Char, 35, ParameterDirection.Input, _
							  False, 0, 0, "", DataRowVersion.Proposed, _noresep))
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
		''' Unlike a parameterless select-all, this one sends _tglresep. If Tglresep was never set,
		''' the field is still SqlDateTime's null value, and NULL is sent.
		''' </summary>
		Public Overrides Function SelectAll() As DataTable
			Dim cmd As New SqlCommand
			cmd.CommandText = "spfm_AntrianResep_SelectAll"
			cmd.CommandType = CommandType.StoredProcedure
			Dim table As New DataTable("fm_hdresep")
			Dim adapter As New SqlDataAdapter(cmd)
			With cmd
				.Connection = _mainConnection
				Try
					.Parameters.Add(New SqlParameter("@tglresep", _tglresep))
					_mainConnection.Open()
					adapter.Fill(table)
					Return table
				Catch ex As Exception
					ExceptionManager.Publish(ex)
				Finally
					_mainConnection.Close()
					.Dispose()
					adapter.Dispose()
				End Try
			End With
		End Function

		Public Function SelectAllMatriks() As DataTable
			Dim cmd As New SqlCommand
			cmd.CommandText = "spfm_AntrianResep_SelectAll_matriks"
			cmd.CommandType = CommandType.StoredProcedure
			Dim table As New DataTable("fm_hdresep")
			Dim adapter As New SqlDataAdapter(cmd)
			With cmd
				.Connection = _mainConnection
				Try
					.Parameters.Add(New SqlParameter("@tglresep", _tglresep))
					_mainConnection.Open()
					adapter.Fill(table)
					Return table
				Catch ex As Exception
					ExceptionManager.Publish(ex)
				Finally
					_mainConnection.Close()
					.Dispose()
					adapter.Dispose()
				End Try
			End With
		End Function


#End Region

#Region "Public Instance Properties"
		Public Property noreg() As SqlString
			Get
				Return _noreg
			End Get
			Set(ByVal Value As SqlString)
				' Assigning a Null value throws instead of storing it. The fields start out Null,
				' so this check guards assignment only, not the state before the first set.
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("noreg", _
					  "Registration No can't be NULL")

				End If
				_noreg = Value
			End Set
		End Property
		Public Property noresep() As SqlString
			Get
				Return _noresep
			End Get
			Set(ByVal Value As SqlString)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("noresep", _
					  "No Resep can't be NULL")

				End If
				_noresep = Value
			End Set
		End Property
		Public Property norm() As SqlString
			Get
				Return _norm
			End Get
			Set(ByVal Value As SqlString)
				_norm = Value
			End Set
		End Property
		''' <summary>
		''' All four methods send this value, so it needs to be set before any of them is called.
		''' </summary>
		Public Property Tglresep() As SqlDateTime
			Get
				Return _tglresep
			End Get
			Set(ByVal Value As SqlDateTime)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("Tglresep", _
					  "Tglresep can't be NULL")

				End If
				_tglresep = Value
			End Set
		End Property


		Public Property nmPasien() As SqlString
			Get
				Return _nmPasien
			End Get
			Set(ByVal Value As SqlString)
				_nmPasien = Value
			End Set
		End Property
		Public Property nmDokter() As SqlString
			Get
				Return _nmDokter
			End Get
			Set(ByVal Value As SqlString)
				_nmDokter = Value
			End Set
		End Property
		Public Property AsalPasien() As SqlString
			Get
				Return _AsalPasien
			End Get
			Set(ByVal Value As SqlString)
				_AsalPasien = Value
			End Set
		End Property


#End Region

	End Class
End Namespace
