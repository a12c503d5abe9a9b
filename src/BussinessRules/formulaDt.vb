' Maps the spfm_FormulaDT stored procedures onto three SqlTypes fields set through the properties;
' each row is identified by a formula code and an item code and carries a quantity. Each write
' method opens the inherited _mainConnection, runs one procedure and closes the connection in
' Finally, reporting the outcome only as a Boolean. Exceptions go to
' Common.ExceptionManager.Publish instead of reaching the caller. Deletes come in three widths:
' one pair of codes, all rows of one formula code, or all rows of one item code. SelectOne copies
' a found row into the fields, while SelectAll and SelectByKdFormula only return tables.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes

Namespace BussinessRules
	''' <summary>
	'''  formulaDt Table Interaction Class 
	''' </summary>
	Public Class formulaDt
        Inherits BRInteractionBase


        ''' <summary>
        ''' _kdBarang and _kdFormula together pick one row, and each alone drives one of the wider
        ''' deletes. Both stay the SqlTypes null value, sent as NULL, until their properties are
        ''' set.
        ''' </summary>
        Private _kdBarang As SqlString
        Private _kdFormula As SqlString
        ''' <summary>
        ''' The only non-key value, sent as a Float of 8 bytes.
        ''' </summary>
        Private _qtypakai As SqlDouble


        Public Sub New()

        End Sub

        Public Sub New(ByVal strConnectionString As String)
            ConnectionString = strConnectionString
        End Sub

        ''' <summary>
        ''' Sends formula code, item code and quantity, and returns True only if the procedure ran
        ''' without an exception. If the database rejects the row, for example as a duplicate pair,
        ''' the error is published and the result is False.
        ''' </summary>
        Public Overrides Function Insert() As Boolean
            Dim _result As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spfm_FormulaDT_Insert"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection
            Try
                ' Declared Char(10), the same width given to these codes in every call here except
                ' SelectByKdFormula.
                cmdToExecute.Parameters.Add(New SqlParameter("@skdFormula", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdFormula))
                cmdToExecute.Parameters.Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdBarang))
                cmdToExecute.Parameters.Add(New SqlParameter("@fqtypakai", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtypakai))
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
        ''' Sends the same three values as Insert. The affected-row count is not checked, so a pair
        ''' that matches nothing still yields True.
        ''' </summary>
        Public Overrides Function Update() As Boolean
            Dim _result As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spfm_FormulaDT_Update"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection
            Try
                cmdToExecute.Parameters.Add(New SqlParameter("@skdFormula", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdFormula))
                cmdToExecute.Parameters.Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdBarang))
                cmdToExecute.Parameters.Add(New SqlParameter("@fqtypakai", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtypakai))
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
        ''' Removes by both codes; _qtypakai is not sent.
        ''' </summary>
        Public Overrides Function Delete() As Boolean
            Dim _result As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spfm_FormulaDT_Delete"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection
            Try
                cmdToExecute.Parameters.Add(New SqlParameter("@skdFormula", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdFormula))
                cmdToExecute.Parameters.Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdBarang))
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
        ''' Sends only _kdFormula, so it removes every row the procedure matches on the formula code
        ''' alone, regardless of _kdBarang.
        ''' </summary>
        Public Function DeleteByKdFormula() As Boolean
            Dim _result As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spfm_FormulaDT_DeleteByKdFormula"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection
            Try
                cmdToExecute.Parameters.Add(New SqlParameter("@skdFormula", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdFormula))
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
        ''' The counterpart of DeleteByKdFormula: only _kdBarang is sent, so matching rows under any
        ''' formula code are removed.
        ''' </summary>
        Public Function DeleteByKdBarang() As Boolean
            Dim _result As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spfm_FormulaDT_DeleteByKdBarang"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection
            Try
                cmdToExecute.Parameters.Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdBarang))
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
        ''' Fills a table named fm_dtformula. It returns Nothing when Fill fails, because _result is
        ''' assigned only after Fill completes.
        ''' </summary>
        Public Overrides Function SelectAll() As DataTable
            Dim _result As DataTable
            Dim _dataAdapter As SqlDataAdapter
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spfm_FormulaDT_SelectAll"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            Dim dataTableToFill As DataTable = New DataTable("fm_dtformula")
            _dataAdapter = New SqlDataAdapter(cmdToExecute)
            cmdToExecute.Connection = _mainConnection
            Try
                _mainConnection.Open()
                ' Fill leaves an already open connection open, hence the Close in Finally.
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
        ''' Loads the row of the current KdFormula and KdBarang into the fields. Returns the table,
        ''' empty when no row matches, or Nothing when an error was published.
        ''' </summary>
        Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
            ' Both codes are sent, so both must be set first; an unset one goes as NULL.
            Dim table As DataTable = ExecuteTable("spfm_FormulaDT_SelectOne", _
                New SqlParameter("@skdFormula", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdFormula), _
                New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdBarang))
            ' Only row 0 is copied. A DBNull column keeps the field's previous value, so a NULL
            ' qtypakai leaves an earlier quantity in place.
            If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                With table.Rows(0)
                    If Not IsDBNull(.Item("kdFormula")) Then _kdFormula = CStr(.Item("kdFormula"))
                    If Not IsDBNull(.Item("kdBarang")) Then _kdBarang = CStr(.Item("kdBarang"))
                    If Not IsDBNull(.Item("qtypakai")) Then _qtypakai = CDbl(.Item("qtypakai"))
                End With
            End If
            Return table
        End Function

        ''' <summary>
        ''' Every setter in this class throws ArgumentOutOfRangeException on a null value, so a
        ''' field can't be reset to NULL through its property.
        ''' </summary>
        Public Property KdFormula() As SqlString
            Get
                Return Me._kdFormula
            End Get
            Set(ByVal Value As SqlString)
                If value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdFormula", "KdFormula can't be NULL")
                Else
                    Me._kdFormula = Value
                End If
            End Set
        End Property
        Public Property KdBarang() As SqlString
            Get
                Return Me._kdBarang
            End Get
            Set(ByVal Value As SqlString)
                If value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdBarang", "KdBarang can't be NULL")
                Else
                    Me._kdBarang = Value
                End If
            End Set
        End Property
        Public Property Qtypakai() As SqlDouble
            Get
                Return Me._qtypakai
            End Get
            Set(ByVal Value As SqlDouble)
                If value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Qtypakai", "Qtypakai can't be NULL")
                Else
                    Me._qtypakai = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' The raw materials of formula KdFormula.
        ''' </summary>
        Public Function SelectByKdFormula(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
            ' This SqlParameter overload takes its type and size from the value, so the code goes
            ' as NVarChar sized to the string rather than the Char(10) used elsewhere. Like
            ' SelectAll, it leaves the fields untouched.
            Return ExecuteTable("spfm_FormulaDT_SelectByKdFormula", New SqlParameter("@skdFormula", _kdFormula))
        End Function

    End Class
End Namespace
