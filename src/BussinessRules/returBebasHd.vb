' Maps one header row of a return record onto SqlTypes fields and moves it to and from SQL Server
' through stored procedures named spfm_ReturBebasHd_*. Callers fill the fields through the
' properties, or through SelectOne, which reads the row for the current Nobukti. They then call
' Insert, Update or Delete. Each of these opens the inherited _mainConnection, runs one procedure
' and closes the connection again. Insert and Update send all thirteen fields, while Delete and
' SelectOne send only Nobukti. Insert, Update, Delete and SelectAll publish any exception through
' ExceptionManager instead of rethrowing, so a failure shows only as False or Nothing in the
' result.
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.Common

Imports DRAVANIX.Medinfras.Common
Imports DRAVANIX.Medinfras.Common.Helper

Namespace BussinessRules
	
	''' <summary>
	''' The private fields are the single copy of the record that every method reads or writes.
	''' SelectOne overwrites what the setters stored, and Insert or Update sends whatever was stored
	''' last.
	''' </summary>
	Public Class returBebasHd
		Inherits BRInteractionBase
        
        ''' <summary>
        ''' Every field starts as SqlTypes Null. Most setters refuse Null, but a field that was
        ''' never assigned is still Null and goes to the procedure as a database NULL.
        ''' </summary>
        Private _posting As SqlBoolean
        Private _ppn As SqlBoolean
        Private _nobukti As SqlString
        Private _kdgudang As SqlString
        Private _kdlokasi As SqlString
        Private _tipe As SqlString
        Private _buktirsp As SqlString
        Private _updater As SqlString
        Private _tgtrans As SqlDateTime
        Private _lupdate1 As SqlDateTime
        Private _fppn As SqlDouble
        Private _kdalsretur As SqlString
        Private _kdjenisretur As SqlString

		Public Sub New()
		End Sub
		
		''' <summary>
		''' Only records the connection string on the inherited ConnectionString; no connection is
		''' opened here.
		''' </summary>
		Public Sub New(ByVal strConnectionString As String)
			Me.ConnectionString = strConnectionString
		End Sub
		
		''' <summary>
		''' Returns True only when ExecuteNonQuery completes. On any exception the Catch publishes
		''' it and the function ends without a Return, so Visual Basic yields the Boolean default
		''' False.
		''' </summary>
		Public Overrides Function Insert() As Boolean
			Dim cmdToExecute As SqlCommand = New SqlCommand()
            cmdToExecute.CommandText = "spfm_ReturBebasHd_Insert"
            cmdToExecute.CommandType = CommandType.StoredProcedure
			cmdToExecute.Connection = _mainConnection
			
			Try
                ' Sizes follow the procedure's char widths: 15 for nobukti and buktirsp, 5 for
                ' kdgudang, kdlokasi and tipe, and 10 for updater, kdalsretur and kdjenisretur.
                cmdToExecute.Parameters.Add(New SqlParameter("@snobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))
                cmdToExecute.Parameters.Add(New SqlParameter("@datgtrans", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tgtrans))
                cmdToExecute.Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
                cmdToExecute.Parameters.Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
                cmdToExecute.Parameters.Add(New SqlParameter("@stipe", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _tipe))
                cmdToExecute.Parameters.Add(New SqlParameter("@sbuktirsp", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _buktirsp))
                cmdToExecute.Parameters.Add(New SqlParameter("@bppn", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _ppn))
                cmdToExecute.Parameters.Add(New SqlParameter("@ffppn", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _fppn))
                cmdToExecute.Parameters.Add(New SqlParameter("@bposting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _posting))
                cmdToExecute.Parameters.Add(New SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _lupdate1))
                cmdToExecute.Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))
                cmdToExecute.Parameters.Add(New SqlParameter("@kdalsretur", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdalsretur))
                cmdToExecute.Parameters.Add(New SqlParameter("@kdjenisretur", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdjenisretur))

				' The connection is opened only after all parameters are built, so an exception
				' while adding them happens before anything is open.
				_mainConnection.Open
				cmdToExecute.ExecuteNonQuery
				return true
				
			Catch ex As Exception
				Call ExceptionManager.Publish(ex)
			Finally
				' Finally also runs after the Return True inside Try, so the connection is closed
				' and the command disposed on success and failure alike.
				_mainConnection.Close
				cmdToExecute.Dispose
			End Try	
		End Function
		''' <summary>
		''' Sends the same thirteen parameters as Insert. Any field that was neither set nor loaded
		''' by SelectOne is sent as NULL, so the usual order is: set Nobukti, call SelectOne, change
		''' properties, then call Update.
		''' </summary>
		Public Overrides Function Update() As Boolean
			Dim cmdToExecute As SqlCommand = New SqlCommand()
            cmdToExecute.CommandText = "spfm_ReturBebasHd_Update"
            cmdToExecute.CommandType = CommandType.StoredProcedure
			cmdToExecute.Connection = _mainConnection
			
			Try
                cmdToExecute.Parameters.Add(New SqlParameter("@snobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))
                cmdToExecute.Parameters.Add(New SqlParameter("@datgtrans", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tgtrans))
                cmdToExecute.Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
                cmdToExecute.Parameters.Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
                cmdToExecute.Parameters.Add(New SqlParameter("@stipe", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _tipe))
                cmdToExecute.Parameters.Add(New SqlParameter("@sbuktirsp", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _buktirsp))
                cmdToExecute.Parameters.Add(New SqlParameter("@bppn", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _ppn))
                cmdToExecute.Parameters.Add(New SqlParameter("@ffppn", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _fppn))
                cmdToExecute.Parameters.Add(New SqlParameter("@bposting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _posting))
                cmdToExecute.Parameters.Add(New SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _lupdate1))
                cmdToExecute.Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))
                cmdToExecute.Parameters.Add(New SqlParameter("@kdalsretur", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdalsretur))
                cmdToExecute.Parameters.Add(New SqlParameter("@kdjenisretur", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdjenisretur))

				_mainConnection.Open
				cmdToExecute.ExecuteNonQuery
				Return true

			Catch ex As Exception
				Call ExceptionManager.Publish(ex)
			Finally
				_mainConnection.Close
				cmdToExecute.Dispose
			End Try
		End Function
		''' <summary>
		''' Needs only Nobukti. The row count from ExecuteNonQuery is ignored, so True means the
		''' procedure ran without error, not that a row existed; errors are published and give
		''' False.
		''' </summary>
		Public Overrides Function Delete() As Boolean
			Dim cmdToExecute As SqlCommand = New SqlCommand()
            cmdToExecute.CommandText = "spfm_ReturBebasHd_Delete"
            cmdToExecute.CommandType = CommandType.StoredProcedure
			cmdToExecute.Connection = _mainConnection
			
			Try
                cmdToExecute.Parameters.Add(New SqlParameter("@snobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))

				_mainConnection.Open
				cmdToExecute.ExecuteNonQuery
				Return true
				
			Catch ex As Exception
				Call ExceptionManager.Publish(ex)
			Finally
				_mainConnection.Close
				cmdToExecute.Dispose
			End Try	
		End Function
		''' <summary>
		''' Returns every row the procedure yields in a table named fm_hdreturbebas. When an
		''' exception is published, SelectAll is never assigned, so the caller gets Nothing.
		''' </summary>
		Public Overrides Function SelectAll() As DataTable
			Dim cmdToExecute As SqlCommand = New SqlCommand()
			Dim dataAdapter As SqlDataAdapter

            cmdToExecute.CommandText = "spfm_ReturBebasHd_SelectAll"
            cmdToExecute.CommandType = CommandType.StoredProcedure

            Dim dtResult As DataTable = New DataTable("fm_hdreturbebas")
			dataAdapter = New SqlDataAdapter(cmdToExecute)
			
			' Setting the connection after the adapter is built still works, because the adapter
			' holds this same command object.
			cmdToExecute.Connection = _mainConnection
			
			Try
				_mainConnection.Open
				dataAdapter.Fill(dtResult)
				SelectAll = dtResult
				
			Catch ex As Exception
				Call ExceptionManager.Publish(ex)
			Finally
				_mainConnection.Close
				cmdToExecute.Dispose
				' Disposing the adapter does not affect dtResult, which was already filled and
				' assigned as the result.
				dataAdapter.Dispose
			End Try	
		End Function

		''' <summary>
		''' Loads the row of the current Nobukti into the fields. Returns the table, empty when no
		''' row matches, or Nothing when an error was published.
		''' </summary>
		Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
			' The inherited ExecuteTable runs the procedure with the single key parameter. The
			' check below treats Nothing and zero rows alike and leaves every field unchanged in
			' both cases.
			Dim table As DataTable = ExecuteTable("spfm_ReturBebasHd_SelectOne", New SqlParameter("@snobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))
			If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
				' Only the first row is read. Each column is copied only when it is not DBNull, so
				' a NULL column keeps the field's earlier value instead of resetting it. For
				' example, if KdAlsRetur was set to X and the row's kdalsretur is NULL, the field
				' still holds X afterwards.
				With table.Rows(0)
					' CStr, CDate, CBool and CDbl produce plain .NET values, which convert
					' implicitly to the SqlTypes fields.
					If Not IsDBNull(.Item("nobukti")) Then _nobukti = CStr(.Item("nobukti"))
					If Not IsDBNull(.Item("tgtrans")) Then _tgtrans = CDate(.Item("tgtrans"))
					If Not IsDBNull(.Item("kdgudang")) Then _kdgudang = CStr(.Item("kdgudang"))
					If Not IsDBNull(.Item("kdlokasi")) Then _kdlokasi = CStr(.Item("kdlokasi"))
					If Not IsDBNull(.Item("tipe")) Then _tipe = CStr(.Item("tipe"))
					If Not IsDBNull(.Item("buktirsp")) Then _buktirsp = CStr(.Item("buktirsp"))
					If Not IsDBNull(.Item("ppn")) Then _ppn = CBool(.Item("ppn"))
					If Not IsDBNull(.Item("fppn")) Then _fppn = CDbl(.Item("fppn"))
					If Not IsDBNull(.Item("posting")) Then _posting = CBool(.Item("posting"))
					If Not IsDBNull(.Item("lupdate1")) Then _lupdate1 = CDate(.Item("lupdate1"))
					If Not IsDBNull(.Item("updater")) Then _updater = CStr(.Item("updater"))
					If Not IsDBNull(.Item("kdalsretur")) Then _kdalsretur = CStr(.Item("kdalsretur"))
					If Not IsDBNull(.Item("kdjenisretur")) Then _kdjenisretur = CStr(.Item("kdjenisretur"))
				End With
			End If
			Return table
		End Function

		''' <summary>
		''' Asks the inherited GenerateTransactionNo for the next number for the code "705" on
		''' tglTrans, using the shared connection. On an exception it publishes the error and
		''' returns the empty string. That converts to a non-Null SqlString, so callers cannot
		''' detect failure with IsNull.
		''' </summary>
		Public ReadOnly Property NewTransactionNumber(ByVal tglTrans As Date) As SqlString
			Get	
                Dim strNewID As String = ""
                Try
                    strNewID = GenerateTransactionNo(_mainConnection, "705", tglTrans)
                Catch ex As Exception
                    Call ExceptionManager.Publish(ex)
                End Try

                Return strNewID
			End Get
			
        End Property
        ''' <summary>
        ''' The next return number for tglTrans, the same as NewTransactionNumber.
        ''' </summary>
        Public Function GenerateNumber(ByVal tglTrans As Date) As SqlString
            Return NewTransactionNumber(tglTrans)
        End Function

        ''' <summary>
        ''' Nobukti is the only parameter of SelectOne and Delete and the first parameter of Insert
        ''' and Update. A Null value throws ArgumentOutOfRangeException, so the field is Null only
        ''' before its first assignment.
        ''' </summary>
        Public Property Nobukti() As SqlString
            Get
                Return _nobukti
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull = True Then
                    Throw New ArgumentOutOfRangeException("Nobukti", "Nobukti can't be NULL")
                Else
                    _nobukti = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' This date is independent of the tglTrans passed to NewTransactionNumber; nothing in this
        ''' class keeps the two in step.
        ''' </summary>
        Public Property Tgtrans() As SqlDateTime
            Get
                Return _tgtrans
            End Get
            Set(ByVal Value As SqlDateTime)
                If Value.IsNull = True Then
                    Throw New ArgumentOutOfRangeException("Tgtrans", "Tgtrans can't be NULL")
                Else
                    _tgtrans = Value
                End If
            End Set
        End Property
        Public Property Kdgudang() As SqlString
            Get
                Return _kdgudang
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull = True Then
                    Throw New ArgumentOutOfRangeException("Kdgudang", "Kdgudang can't be NULL")
                Else
                    _kdgudang = Value
                End If
            End Set
        End Property
        Public Property Kdlokasi() As SqlString
            Get
                Return _kdlokasi
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull = True Then
                    Throw New ArgumentOutOfRangeException("Kdlokasi", "Kdlokasi can't be NULL")
                Else
                    _kdlokasi = Value
                End If
            End Set
        End Property
        Public Property Tipe() As SqlString
            Get
                Return _tipe
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull = True Then
                    Throw New ArgumentOutOfRangeException("Tipe", "Tipe can't be NULL")
                Else
                    _tipe = Value
                End If
            End Set
        End Property
        Public Property BuktiRsp() As SqlString
            Get
                Return _buktirsp
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull = True Then
                    Throw New ArgumentOutOfRangeException("Buktirsp", "Buktirsp can't be NULL")
                Else
                    _buktirsp = Value
                End If
            End Set
        End Property
        Public Property PPn() As SqlBoolean
            Get
                Return _ppn
            End Get
            Set(ByVal Value As SqlBoolean)
                _ppn = Value
            End Set
        End Property
        ''' <summary>
        ''' Only Null is rejected. Any other double, including zero or a negative value, is stored
        ''' without a range check.
        ''' </summary>
        Public Property FPPn() As SqlDouble
            Get
                Return _fppn
            End Get
            Set(ByVal Value As SqlDouble)
                If Value.IsNull = True Then
                    Throw New ArgumentOutOfRangeException("FPPn", "FPPn cant be NULL")
                Else
                    _fppn = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Posting also accepts Null and has no check tying it to PPn or any other field.
        ''' </summary>
        Public Property Posting() As SqlBoolean
            Get
                Return _posting
            End Get
            Set(ByVal Value As SqlBoolean)
                _posting = Value
            End Set
        End Property
        ''' <summary>
        ''' Lupdate1 changes only when a caller assigns it or SelectOne loads it; Insert and Update
        ''' send it exactly as stored.
        ''' </summary>
        Public Property Lupdate1() As SqlDateTime
            Get
                Return _lupdate1
            End Get
            Set(ByVal Value As SqlDateTime)
                If Value.IsNull = True Then
                    Throw New ArgumentOutOfRangeException("Lupdate1", "Lupdate1 can't be NULL")
                Else
                    _lupdate1 = Value
                End If
            End Set
        End Property
        Public Property Updater() As SqlString
            Get
                Return _updater
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull = True Then
                    Throw New ArgumentOutOfRangeException("Updater", "Updater can't be NULL")
                Else
                    _updater = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' KdAlsRetur and KdJenisRetur accept any value, including Null, with no length check
        ''' against their 10-character parameters.
        ''' </summary>
        Public Property KdAlsRetur() As SqlString
            Get
                Return _kdalsretur
            End Get
            Set(ByVal Value As SqlString)
                _kdalsretur = Value
            End Set
        End Property
        Public Property KdJenisRetur() As SqlString
            Get
                Return _kdjenisretur
            End Get
            Set(ByVal Value As SqlString)
                _kdjenisretur = Value
            End Set
        End Property
    End Class
End Namespace
