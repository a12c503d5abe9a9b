' Maps the spfm_FormulaHD stored procedures onto SqlTypes fields filled through the properties;
' each row is keyed by a formula code and carries a description, a unit, a cost and a percent
' flag. Insert and Update send all five fields, while Delete sends only the code. Each opens the
' inherited _mainConnection, runs the procedure and closes the connection in Finally, returning
' False with the error published on failure. SelectOne reads the row for the current code back
' into the fields, while SelectAll returns every row without touching them. formulaDt's
' DeleteByKdFormula takes a code of the same Char(10) form.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes

Namespace BussinessRules
    ''' <summary>
    '''  formulaHd Table Interaction Class 
    ''' </summary>
    Public Class formulaHd
        Inherits BRInteractionBase


        ''' <summary>
        ''' The only Unicode value, sent as NVarChar(50); the code and unit go as Char(10).
        ''' </summary>
        Private _keterangan As SqlString
        Private _kdFormula As SqlString
        Private _satuankc As SqlString
        ''' <summary>
        ''' Sent as a Float of 8 bytes.
        ''' </summary>
        Private _fcost As SqlDouble
        ''' <summary>
        ''' Sent as a Bit. Unlike the other fields, its property also accepts null.
        ''' </summary>
        Private _persen As SqlBoolean

        Public Sub New()

        End Sub

        Public Sub New(ByVal strConnectionString As String)
            ConnectionString = strConnectionString
        End Sub

        ''' <summary>
        ''' Returns True once the procedure has run without an exception. Any field never set goes
        ''' as a database NULL, because the SqlTypes defaults are null.
        ''' </summary>
        Public Overrides Function Insert() As Boolean
            Dim _result As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spfm_FormulaHD_Insert"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection
            Try
                cmdToExecute.Parameters.Add(New SqlParameter("@skdFormula", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdFormula))
                cmdToExecute.Parameters.Add(New SqlParameter("@sketerangan", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _keterangan))
                cmdToExecute.Parameters.Add(New SqlParameter("@ssatuankc", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _satuankc))
                cmdToExecute.Parameters.Add(New SqlParameter("@fcost", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _fcost))
                ' Bit with precision 1; a null _persen is sent as NULL, not as False.
                cmdToExecute.Parameters.Add(New SqlParameter("@bpersen", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _persen))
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
        ''' Sends the same five values as Insert. No row count is checked, so a code that matches
        ''' nothing still returns True.
        ''' </summary>
        Public Overrides Function Update() As Boolean
            Dim _result As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spfm_FormulaHD_Update"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection
            Try
                cmdToExecute.Parameters.Add(New SqlParameter("@skdFormula", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdFormula))
                cmdToExecute.Parameters.Add(New SqlParameter("@sketerangan", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _keterangan))
                cmdToExecute.Parameters.Add(New SqlParameter("@ssatuankc", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _satuankc))
                cmdToExecute.Parameters.Add(New SqlParameter("@fcost", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _fcost))
                cmdToExecute.Parameters.Add(New SqlParameter("@bpersen", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _persen))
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
        ''' Sends only _kdFormula. Rows handled by the formulaDt procedures that carry the same code
        ''' are not touched by this method.
        ''' </summary>
        Public Overrides Function Delete() As Boolean
            Dim _result As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spfm_FormulaHD_Delete"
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
        ''' Returns the rows in a table named fm_hdformula, or Nothing after a published error,
        ''' since _result is set only after Fill.
        ''' </summary>
        Public Overrides Function SelectAll() As DataTable
            Dim _result As DataTable
            Dim _dataAdapter As SqlDataAdapter
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spfm_FormulaHD_SelectAll"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            Dim dataTableToFill As DataTable = New DataTable("fm_hdformula")
            _dataAdapter = New SqlDataAdapter(cmdToExecute)
            cmdToExecute.Connection = _mainConnection
            Try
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
        ''' Loads the row of the current KdFormula into the fields. Returns the table, empty when no
        ''' row matches, or Nothing when an error was published.
        ''' </summary>
        Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
            ' Only _kdFormula is sent, so it must be set before the call.
            Dim table As DataTable = ExecuteTable("spfm_FormulaHD_SelectOne", New SqlParameter("@skdFormula", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdFormula))
            ' Only row 0 is copied. A DBNull column leaves its field unchanged, so a NULL persen
            ' keeps whatever flag was loaded or set before.
            If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                With table.Rows(0)
                    If Not IsDBNull(.Item("kdFormula")) Then _kdFormula = CStr(.Item("kdFormula"))
                    If Not IsDBNull(.Item("keterangan")) Then _keterangan = CStr(.Item("keterangan"))
                    If Not IsDBNull(.Item("satuankc")) Then _satuankc = CStr(.Item("satuankc"))
                    If Not IsDBNull(.Item("fcost")) Then _fcost = CDbl(.Item("fcost"))
                    ' CBool gives a Boolean, which converts implicitly to SqlBoolean.
                    If Not IsDBNull(.Item("persen")) Then _persen = CBool(.Item("persen"))
                End With
            End If
            Return table
        End Function

        ''' <summary>
        ''' The setters from here through FCost throw ArgumentOutOfRangeException on a null value,
        ''' so these fields can't be returned to NULL through their properties.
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
        Public Property Keterangan() As SqlString
            Get
                Return Me._keterangan
            End Get
            Set(ByVal Value As SqlString)
                If value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Keterangan", "Keterangan can't be NULL")
                Else
                    Me._keterangan = Value
                End If
            End Set
        End Property
        Public Property SatuanKC() As SqlString
            Get
                Return Me._satuankc
            End Get
            Set(ByVal Value As SqlString)
                If value.IsNull Then
                    Throw New ArgumentOutOfRangeException("SatuanKC", "SatuanKC can't be NULL")
                Else
                    Me._satuankc = Value
                End If
            End Set
        End Property
        Public Property FCost() As SqlDouble
            Get
                Return Me._fcost
            End Get
            Set(ByVal Value As SqlDouble)
                If value.IsNull Then
                    Throw New ArgumentOutOfRangeException("FCost", "FCost can't be NULL")
                Else
                    Me._fcost = Value
                End If
            End Set
        End Property
        Public Property Persen() As SqlBoolean
            Get
                Return Me._persen
            End Get
            Set(ByVal Value As SqlBoolean)
                Me._persen = Value
            End Set
        End Property
    End Class
End Namespace
