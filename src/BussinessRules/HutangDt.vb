' Maps one row onto typed SQL fields and sends those fields to the database through named stored
' procedures for insert, update, status update, delete and select-all. Callers first set the
' properties, which fill the private fields, then call one command method. Each method reads the
' fields its procedure needs, builds a fresh SqlCommand on the inherited _mainConnection, opens
' the connection, runs the command and closes the connection again. Errors are passed to
' ExceptionManager.Publish and not rethrown, so callers learn of a failure only through a False or
' Nothing result.
#Region " Imports "
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports DRAVANIX.Common

#End Region

Namespace BussinessRules
	''' <summary>
	''' Holds the state for one row between property assignment and the command call. An instance
	''' can be reused for several calls, since each method rebuilds its own command from the current
	''' field values.
	''' </summary>
	Public Class HutangDt
		Inherits BRInteractionBase

#Region " Class Member Declarations "
		''' <summary>
		''' An unassigned SqlString field keeps its default, which is SqlString.Null, so a command
		''' sent before the matching property is set passes a database NULL for that parameter.
		''' </summary>
		Private _nobayarut, _novoucher, _nofaktur As SqlString
        Private _counter As SqlGuid

		''' <summary>
		''' Sent with precision 19 and scale 4, matching the SQL money type, so a value such as
		''' 1250.5 reaches the procedure as 1250.5000.
		''' </summary>
		Private _jumlah As SqlMoney
        ''' <summary>
        ''' Read only by UpdateStatusTukarFaktur, where it is sent as a bit parameter. The setter
        ''' allows Null.
        ''' </summary>
        Private _bayar As SqlBoolean

        Private _Ex As Exception
#End Region


#Region " Class Methods "
		Public Sub New()
		End Sub

        ''' <summary>
        ''' Stores the connection string through the inherited ConnectionString property. With the
        ''' parameterless constructor, the caller sets it before any command method runs.
        ''' </summary>
        Public Sub New(ByVal strConnectionString As String)
            ConnectionString = strConnectionString
        End Sub

		''' <summary>
		''' Sends the three key strings and the amount, but not Counter, to the insert procedure.
		''' Returns True once ExecuteNonQuery completes without an exception. If anything throws,
		''' the exception is published and execution falls out of the Try to End Function, so the
		''' Boolean default, False, is returned.
		''' </summary>
		Public Overrides Function Insert() As Boolean
			Dim cmdToExecute As SqlCommand = New SqlCommand

			cmdToExecute.CommandText = "spfm_HutangDt_Insert"	' create stored procedure command

			' Mark the Command as a SPROC
			cmdToExecute.CommandType = CommandType.StoredProcedure

			cmdToExecute.Connection = _mainConnection

            Try
                ' Add Parameters to SPROC
                cmdToExecute.Parameters.Add(New SqlParameter("@snobayarut", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nobayarut))
                cmdToExecute.Parameters.Add(New SqlParameter("@snovoucher", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _novoucher))
                cmdToExecute.Parameters.Add(New SqlParameter("@snofaktur", SqlDbType.Char, 20, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nofaktur))
                cmdToExecute.Parameters.Add(New SqlParameter("@fjumlah", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _jumlah))

                ' Opening here means _mainConnection must be closed on entry. Opening an
                ' already-open connection throws, and the Catch turns that into a False result.
                _mainConnection.Open()
                cmdToExecute.ExecuteNonQuery()

                ' The Finally block still runs before this value reaches the caller, so the
                ' connection is closed even on success.
                Return True
            Catch ex As Exception
                ' something went wrong, and you wanna know why?
                ExceptionManager.Publish(ex)
            Finally
                ' Make sure the connection is ALWAYS closed
                _mainConnection.Close()
                ' Disposing the command leaves the connection object in place for the next call on
                ' this instance.
                cmdToExecute.Dispose()
            End Try
		End Function

		Public Overrides Function Update() As Boolean
			Dim cmdToExecute As SqlCommand = New SqlCommand

			cmdToExecute.CommandText = "spfm_HutangDt_Update"	' create stored procedure command

			' Mark the Command as a SPROC
			cmdToExecute.CommandType = CommandType.StoredProcedure

			cmdToExecute.Connection = _mainConnection

            Try
                ' Add Parameters to SPROC
                cmdToExecute.Parameters.Add(New SqlParameter("@snobayarut", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nobayarut))
                cmdToExecute.Parameters.Add(New SqlParameter("@snovoucher", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _novoucher))
                cmdToExecute.Parameters.Add(New SqlParameter("@snofaktur", SqlDbType.Char, 20, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nofaktur))
                cmdToExecute.Parameters.Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _counter))
                cmdToExecute.Parameters.Add(New SqlParameter("@fjumlah", SqlDbType.Money, 8, ParameterDirection.Input, False, CType(19, Byte), CType(4, Byte), "", DataRowVersion.Proposed, _jumlah))

                _mainConnection.Open()
                cmdToExecute.ExecuteNonQuery()

                Return True
            Catch ex As Exception
                ' something went wrong, and you wanna know why?
                ExceptionManager.Publish(ex)
            Finally
                ' Make sure the connection is ALWAYS closed
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
		End Function

        ''' <summary>
        ''' Sends only the two leading keys plus Bayar. NoFaktur, Counter and Jumlah are ignored, so
        ''' they need not be set for this call.
        ''' </summary>
        Public Function UpdateStatusTukarFaktur() As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand

            cmdToExecute.CommandText = "spfm_HutangDT_UpdateTukarFaktur" ' create stored procedure command

            ' Mark the Command as a SPROC
            cmdToExecute.CommandType = CommandType.StoredProcedure

            cmdToExecute.Connection = _mainConnection

            Try
                ' Add Parameters to SPROC
                cmdToExecute.Parameters.Add(New SqlParameter("@snobayarut", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nobayarut))
                cmdToExecute.Parameters.Add(New SqlParameter("@snovoucher", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _novoucher))
                cmdToExecute.Parameters.Add(New SqlParameter("@bayar", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _bayar))

                _mainConnection.Open()
                cmdToExecute.ExecuteNonQuery()

                Return True
            Catch ex As Exception
                ' something went wrong, and you wanna know why?
                ExceptionManager.Publish(ex)
            Finally
                ' Make sure the connection is ALWAYS closed
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
        End Function


		''' <summary>
		''' Identifies the row by the three strings and Counter. Jumlah is not sent.
		''' </summary>
		Public Overrides Function Delete() As Boolean
			Dim cmdToExecute As SqlCommand = New SqlCommand

			cmdToExecute.CommandText = "spfm_HutangDt_Delete"	' create stored procedure command

			' Mark the Command as a SPROC
			cmdToExecute.CommandType = CommandType.StoredProcedure

			cmdToExecute.Connection = _mainConnection

            Try
                ' Add Parameters to SPROC
                cmdToExecute.Parameters.Add(New SqlParameter("@snobayarut", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nobayarut))
                cmdToExecute.Parameters.Add(New SqlParameter("@snovoucher", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _novoucher))
                cmdToExecute.Parameters.Add(New SqlParameter("@snofaktur", SqlDbType.Char, 20, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nofaktur))
                cmdToExecute.Parameters.Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _counter))

                _mainConnection.Open()
                cmdToExecute.ExecuteNonQuery()

                Return True
            Catch ex As Exception
                ' something went wrong, and you wanna know why?
                ExceptionManager.Publish(ex)
            Finally
                ' Make sure the connection is ALWAYS closed
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
		End Function

        ''' <summary>
        ''' Sends only NoBayarUt, so this is the one command method that needs just that property
        ''' set.
        ''' </summary>
        Public Function DeleteBynoBayarUt() As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand

            cmdToExecute.CommandText = "spfm_HutangDt_DeleteByNoBayarUt"	' create stored procedure command

            ' Mark the Command as a SPROC
            cmdToExecute.CommandType = CommandType.StoredProcedure

            cmdToExecute.Connection = _mainConnection

            Try
                ' Add Parameters to SPROC
                cmdToExecute.Parameters.Add(New SqlParameter("@snobayarut", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nobayarut))

                _mainConnection.Open()
                cmdToExecute.ExecuteNonQuery()

                Return True
            Catch ex As Exception
                ' something went wrong, and you wanna know why?
                ExceptionManager.Publish(ex)
            Finally
                ' Make sure the connection is ALWAYS closed
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
        End Function

		''' <summary>
		''' Takes no parameters and ignores every field. The table is filled from the procedure's
		''' result set and returned. On an exception the error is published and Nothing is returned,
		''' so callers must check for Nothing before reading rows.
		''' </summary>
		Public Overrides Function SelectAll() As DataTable
			Dim cmdToExecute As SqlCommand = New SqlCommand

			cmdToExecute.CommandText = "spfm_HutangDT_SelectAll"	' create stored procedure command

			' Mark the Command as a SPROC
			cmdToExecute.CommandType = CommandType.StoredProcedure

			' This name becomes the TableName of the returned table, which matters if the caller
			' adds it to a DataSet or binds by table name.
			Dim resultTable As DataTable = New DataTable("fm_dtlnshutang")
			Dim sqlDataAdapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)

			cmdToExecute.Connection = _mainConnection
			Try
				' Because the connection is opened before Fill, Fill leaves it open, and only the
				' Finally block closes it.
				_mainConnection.Open()
				sqlDataAdapter.Fill(resultTable)
				Return resultTable
			Catch ex As Exception
				' something went wrong, and you wanna know why?
				ExceptionManager.Publish(ex)
				Return Nothing
			Finally
				' Make sure the connection is ALWAYS closed
				_mainConnection.Close()
				cmdToExecute.Dispose()
				' The adapter was built around the command, so both are disposed here, after the
				' table has been filled or the error published.
				sqlDataAdapter.Dispose()
			End Try
		End Function

#End Region

#Region " Class Property Declarations "
		Public Property NoBayarUt() As SqlString
			Get
				Return _nobayarut
			End Get
			Set(ByVal Value As SqlString)
				' Setting Null throws at once, before any database call, so a null key is caught
				' at assignment instead of by the procedure.
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("NoBayarUt", "NoBayarUt can't be NULL")
				Else
					_nobayarut = Value
				End If
			End Set
		End Property

		Public Property NoVoucher() As SqlString
			Get
				Return _novoucher
			End Get
			Set(ByVal Value As SqlString)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("NoVoucher", "NoVoucher can't be NULL")
				Else
					_novoucher = Value
				End If
			End Set
		End Property

		Public Property NoFaktur() As SqlString
			Get
				Return _nofaktur
			End Get
			Set(ByVal Value As SqlString)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("NoFaktur", "NoFaktur can't be NULL")
				Else
					_nofaktur = Value
				End If
			End Set
		End Property

        Public Property Counter() As SqlGuid
            Get
                Return _counter
            End Get
            Set(ByVal Value As SqlGuid)
                _counter = Value
            End Set
        End Property

        ''' <summary>
        ''' Rejects SqlMoney.Null with the same exception type the string properties use. Zero and
        ''' negative amounts pass through unchecked.
        ''' </summary>
        Public Property Jumlah() As SqlMoney
            Get
                Return _jumlah
            End Get
            Set(ByVal Value As SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Jumlah", "Jumlah can't be NULL")
                Else
                    _jumlah = Value
                End If
            End Set
        End Property

        Public Property Bayar() As SqlBoolean
            Get
                Return _bayar
            End Get
            Set(ByVal Value As SqlBoolean)
                _bayar = Value
            End Set
        End Property

#End Region

	End Class
End Namespace
