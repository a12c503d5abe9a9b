' Wraps the sprj_pakaiObatDT stored procedures. It keeps one detail row, keyed by an ID and an
' item code, in private SqlTypes fields that callers fill through the properties before calling a
' write or select method. Each method that builds its own SqlCommand opens the inherited
' _mainConnection, runs one procedure and closes the connection in Finally, so the connection must
' be closed when a call begins. A database failure is not thrown to the caller; it goes to
' Common.ExceptionManager.Publish and shows only as False or Nothing. SelectOne copies a found row
' back into the fields, while SelectByNoregNotransaksi reads by two other numbers and leaves the
' fields alone.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes

Namespace BussinessRules.Gateway
	''' <summary>
	'''  pakaiObatDT Table Interaction Class 
	''' </summary>
	Public Class pakaiObatDT
        Inherits BRInteractionBase


        ''' <summary>
        ''' Together with _iDPakaiObat this forms the pair sent to Delete and SelectOne. Like every
        ''' field here, it holds the SqlTypes null value until its property is set, and that value
        ''' goes to the procedure as a database NULL.
        ''' </summary>
        Private _kDBarang As SqlString
        ''' <summary>
        ''' _noTransaksiFm and _noReg are read only by SelectByNoregNotransaksi; none of the write
        ''' methods send them.
        ''' </summary>
        Private _noTransaksiFm As SqlString
        Private _noReg As SqlString
        Private _satuan As SqlString
        ''' <summary>
        ''' Sent as a Float of 8 bytes, the width of a Double.
        ''' </summary>
        Private _qty As SqlDouble
		''' <summary>
		''' Sent with precision 18 and scale 0; it is the only value DeleteByID passes.
		''' </summary>
		Private _iDPakaiObat As SqlDecimal

		Public Sub New()

		End Sub

        ''' <summary>
        ''' Hands the string to the inherited ConnectionString before any command runs; the
        ''' parameterless constructor leaves that to the caller.
        ''' </summary>
        Public Sub New(ByVal strConnectionString As String)
            ConnectionString = strConnectionString
        End Sub

        ''' <summary>
        ''' Sends ID, item code, quantity and unit, and returns True once the procedure ran without
        ''' an exception. _result starts as False, so any failure returns False after being
        ''' published. That includes calling Open on a connection that is already open, which raises
        ''' InvalidOperationException.
        ''' </summary>
        Public Overrides Function Insert() As Boolean
            Dim _result As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "sprj_pakaiObatDT_Insert"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection
            Try
                ' In this ten-argument SqlParameter form, only the last argument carries data. The
                ' others fix type, size, precision and scale, so an unset field still goes out
                ' typed but NULL.
                cmdToExecute.Parameters.Add(New SqlParameter("@dcIDPakaiObat", SqlDbType.Decimal, 9, ParameterDirection.Input, False, 18, 0, "", DataRowVersion.Proposed, _iDPakaiObat))
                cmdToExecute.Parameters.Add(New SqlParameter("@sKDBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kDBarang))
                cmdToExecute.Parameters.Add(New SqlParameter("@fQty", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qty))
                cmdToExecute.Parameters.Add(New SqlParameter("@sSatuan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _satuan))
                ' The connection opens only after every parameter is built, and the Finally block
                ' closes it on every path, including a failed Open.
                _mainConnection.Open()
                cmdToExecute.ExecuteNonQuery()
                _result = True
            Catch ex As Exception
                Common.ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
            Return _result
        End Function

        ''' <summary>
        ''' Sends the same four values as Insert. The row count from ExecuteNonQuery is not checked,
        ''' so a call that changes no row still returns True.
        ''' </summary>
        Public Overrides Function Update() As Boolean
            Dim _result As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "sprj_pakaiObatDT_Update"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection
            Try
                cmdToExecute.Parameters.Add(New SqlParameter("@dcIDPakaiObat", SqlDbType.Decimal, 9, ParameterDirection.Input, False, 18, 0, "", DataRowVersion.Proposed, _iDPakaiObat))
                cmdToExecute.Parameters.Add(New SqlParameter("@sKDBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kDBarang))
                cmdToExecute.Parameters.Add(New SqlParameter("@fQty", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qty))
                cmdToExecute.Parameters.Add(New SqlParameter("@sSatuan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _satuan))
                _mainConnection.Open()
                cmdToExecute.ExecuteNonQuery()
                _result = True
            Catch ex As Exception
                Common.ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
            Return _result
        End Function

        ''' <summary>
        ''' Removes by the ID and item-code pair; quantity and unit play no part here.
        ''' </summary>
        Public Overrides Function Delete() As Boolean
            Dim _result As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "sprj_pakaiObatDT_Delete"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection
            Try
                cmdToExecute.Parameters.Add(New SqlParameter("@dcIDPakaiObat", SqlDbType.Decimal, 9, ParameterDirection.Input, False, 18, 0, "", DataRowVersion.Proposed, _iDPakaiObat))
                cmdToExecute.Parameters.Add(New SqlParameter("@sKDBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kDBarang))
                _mainConnection.Open()
                cmdToExecute.ExecuteNonQuery()
                _result = True
            Catch ex As Exception
                Common.ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
            Return _result
        End Function

        ''' <summary>
        ''' Passes only _iDPakaiObat, so it removes whatever rows the procedure matches on that ID,
        ''' regardless of _kDBarang.
        ''' </summary>
        Public Function DeleteByID() As Boolean
            Dim _result As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "sprj_pakaiObatDT_DeleteByID"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection
            Try
                cmdToExecute.Parameters.Add(New SqlParameter("@dcIDPakaiObat", SqlDbType.Decimal, 9, ParameterDirection.Input, False, 18, 0, "", DataRowVersion.Proposed, _iDPakaiObat))
                _mainConnection.Open()
                cmdToExecute.ExecuteNonQuery()
                _result = True
            Catch ex As Exception
                Common.ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
            Return _result
        End Function

        ''' <summary>
        ''' Returns every row in a table named rj_pakaiObatDT, or Nothing after a published error,
        ''' because _result is assigned only after Fill succeeds. The fields are not changed.
        ''' </summary>
        Public Overrides Function SelectAll() As DataTable
            Dim _result As DataTable
            Dim _dataAdapter As SqlDataAdapter
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "sprj_pakaiObatDT_SelectAll"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            Dim dataTableToFill As DataTable = New DataTable("rj_pakaiObatDT")
            ' The adapter wraps the command before the connection is attached; Fill uses whatever
            ' connection the command holds when it runs.
            _dataAdapter = New SqlDataAdapter(cmdToExecute)
            cmdToExecute.Connection = _mainConnection
            Try
                _mainConnection.Open()
                ' Fill leaves an already open connection open, so the Close in Finally is what
                ' releases it.
                _dataAdapter.Fill(dataTableToFill)
                _result = dataTableToFill
            Catch ex As Exception
                Common.ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
                _dataAdapter.Dispose()
            End Try
            Return _result
        End Function

        ''' <summary>
        ''' Loads the row of the current IDPakaiObat and KDBarang into the fields. Returns the
        ''' table, empty when no row matches, or Nothing when an error was published.
        ''' </summary>
        Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
            ' ExecuteTable from the base class runs the procedure with both key fields, so both
            ' must be set before this call.
            Dim table As DataTable = ExecuteTable("sprj_pakaiObatDT_SelectOne", _
                New SqlParameter("@dcIDPakaiObat", SqlDbType.Decimal, 9, ParameterDirection.Input, False, 18, 0, "", DataRowVersion.Proposed, _iDPakaiObat), _
                New SqlParameter("@sKDBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kDBarang))
            ' Only the first row is copied. A DBNull column leaves its field at the old value
            ' rather than nulling it; for example, a row whose Qty is NULL keeps the quantity
            ' loaded or set earlier.
            If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                With table.Rows(0)
                    ' CDec, CStr and CDbl give plain .NET values, which convert implicitly into
                    ' the SqlTypes fields.
                    If Not IsDBNull(.Item("IDPakaiObat")) Then _iDPakaiObat = CDec(.Item("IDPakaiObat"))
                    If Not IsDBNull(.Item("KDBarang")) Then _kDBarang = CStr(.Item("KDBarang"))
                    If Not IsDBNull(.Item("Qty")) Then _qty = CDbl(.Item("Qty"))
                    If Not IsDBNull(.Item("Satuan")) Then _satuan = CStr(.Item("Satuan"))
                End With
            End If
            Return table
        End Function

        ''' <summary>
        ''' Sends _noReg and _noTransaksiFm as Char(15) and returns the table without copying any
        ''' row into the fields. A return of Nothing means an error was published.
        ''' </summary>
        Public Function SelectByNoregNotransaksi() As DataTable
            Dim _result As DataTable
            Dim _dataAdapter As SqlDataAdapter
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "sprj_pakaiObatDT_SelectByNoregNotransaksi"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            Dim dataTableToFill As DataTable = New DataTable("rj_pakaiObatDT")
            _dataAdapter = New SqlDataAdapter(cmdToExecute)
            cmdToExecute.Connection = _mainConnection
            Try
                cmdToExecute.Parameters.Add(New SqlParameter("@sNoreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noReg))
                cmdToExecute.Parameters.Add(New SqlParameter("@sNotran", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noTransaksiFm))
                _mainConnection.Open()
                _dataAdapter.Fill(dataTableToFill)
                _result = dataTableToFill
            Catch ex As Exception
                Common.ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
                _dataAdapter.Dispose()
            End Try
            Return _result
        End Function
	
		''' <summary>
		''' Each setter in this class throws ArgumentOutOfRangeException on a null SqlTypes value,
		''' so a field that has been set can't be made NULL again through its property.
		''' </summary>
		Public Property IDPakaiObat() As SqlDecimal 
			Get
				Return Me._iDPakaiObat
			End Get 
			Set(value as SqlDecimal) 
				if value.IsNull then 
					throw New ArgumentOutOfRangeException("IDPakaiObat", "IDPakaiObat can't be NULL")
				Else
					Me._iDPakaiObat = value
				End If
			End Set
		End Property
		Public Property KDBarang() As SqlString
			Get
				Return Me._kDBarang
			End Get
			Set(ByVal Value As SqlString)
				If value.IsNull Then
					Throw New ArgumentOutOfRangeException("KDBarang", "KDBarang can't be NULL")
				Else
					Me._kDBarang = Value
				End If
			End Set
		End Property
		Public Property Qty() As SqlDouble
			Get
				Return Me._qty
			End Get
			Set(ByVal Value As SqlDouble)
				If value.IsNull Then
					Throw New ArgumentOutOfRangeException("Qty", "Qty can't be NULL")
				Else
					Me._qty = Value
				End If
			End Set
		End Property
        Public Property Noreg() As SqlString
            Get
                Return Me._noReg
            End Get
            Set(ByVal Value As SqlString)
                If value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Noreg", "Noreg can't be NULL")
                Else
                    Me._noReg = Value
                End If
            End Set
        End Property
        Public Property NoTransaksiFm() As SqlString
            Get
                Return Me._noTransaksiFm
            End Get
            Set(ByVal Value As SqlString)
                If value.IsNull Then
                    Throw New ArgumentOutOfRangeException("NoTransaksiFm", "NoTransaksiFm can't be NULL")
                Else
                    Me._noTransaksiFm = Value
                End If
            End Set
        End Property
        Public Property satuan() As SqlString
            Get
                Return Me._satuan
            End Get
            Set(ByVal Value As SqlString)
                If value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Satuan", "satuan can't be NULL")
                Else
                    Me._satuan = Value
                End If
            End Set
        End Property

    End Class
End Namespace
