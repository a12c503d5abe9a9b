' Holds one line of a prescription return in SqlTypes fields and moves it to and from SQL Server
' through the spfm_ReturResepDt stored procedures. Callers set the fields through the properties,
' most of which refuse null, then call Insert, Update or Delete, which send those fields as
' procedure parameters; SelectOne reads a line back into the same fields. Every command method
' opens the inherited _mainConnection itself and closes it in Finally, so an instance's calls must
' not overlap. Write methods publish errors and return False, while SelectByNoBukti and SelectAll
' publish and rethrow. InsertSalinRetur takes a whole table of lines instead of the fields.
Imports System.Data.SqlClient
Imports DRAVANIX.Common

Namespace BussinessRules

    ''' <summary>
    ''' Overrides Insert, Update, Delete, SelectAll and SelectOne from BRInteractionBase, and relies
    ''' on its inherited ExecuteTable and ExecuteEachRow helpers and on _mainConnection, none of
    ''' which is declared in this class.
    ''' </summary>
    Public Class returResepDT
        Inherits BRInteractionBase
        ''' <summary>
        ''' String fields travel as fixed char parameters: length 15 for _nobukti and _buktirsp, 10
        ''' for _kdbarang and _satuan, and 5 for the kemas and kduang codes.
        ''' </summary>
        Private _nobukti As SqlTypes.SqlString
        Private _kdbarang As SqlTypes.SqlString
        Private _satuan As SqlTypes.SqlString
        Private _buktirsp As SqlTypes.SqlString
        Private _kemasR As SqlTypes.SqlString
        Private _kemasO As SqlTypes.SqlString
        Private _kduangR As SqlTypes.SqlString
        ''' <summary>
        ''' _counter together with _nobukti picks out a single line for Update, Delete and
        ''' SelectOne; Insert does not send it, and SelectOne refreshes it from the counter column.
        ''' </summary>
        Private _counter As SqlTypes.SqlGuid
        ''' <summary>
        ''' Quantities, embalace amounts, _uangR and both discounts go to the procedures as SQL
        ''' float; _hargajual, _jumlah and _selisih go as money with scale 4.
        ''' </summary>
        Private _qtysatuan As SqlTypes.SqlDouble
        Private _qtykemasR As SqlTypes.SqlDouble
        Private _qtykemasO As SqlTypes.SqlDouble
        Private _embalaceR As SqlTypes.SqlDouble
        Private _embalaceO As SqlTypes.SqlDouble
        Private _uangR As SqlTypes.SqlDouble
        Private _diskonpc As SqlTypes.SqlDouble
        Private _diskonrp As SqlTypes.SqlDouble
        Private _hargajual As SqlTypes.SqlMoney
        Private _jumlah As SqlTypes.SqlMoney
        Private _selisih As SqlTypes.SqlMoney
        ''' <summary>
        ''' _expired, _posting and _counter are the only fields whose properties accept null, so
        ''' only these can reach the procedures as SQL NULL through the setters.
        ''' </summary>
        Private _expired As SqlTypes.SqlDateTime
        Private _posting As SqlTypes.SqlBoolean
        Private _Ex As Exception

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Passes the string to the inherited ConnectionString property; the parameterless
        ''' constructor above leaves it unset.
        ''' </summary>
        Public Sub New(ByVal strConnectionString As String)
            Me.ConnectionString = strConnectionString
        End Sub

        ''' <summary>
        ''' Sends every field except _counter to the insert procedure. It returns True after the
        ''' procedure runs; on any exception, including a failed Open, the error is published and
        ''' execution falls out of the Try, so the function returns False, the default Boolean
        ''' value.
        ''' </summary>
        Public Overrides Function Insert() As Boolean
            Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
            cmdToExecute.CommandText = "spfm_ReturResepDt_Insert"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection
            'For setting Sp' parameter

            Try
                ' Source column and row version in this constructor only matter when a data
                ' adapter maps parameters to DataRow columns, which none of these commands does;
                ' the value is always the field itself.
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@snobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdbarang))
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@fqtysatuan", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtysatuan))
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@ssatuan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _satuan))
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@curhargajual", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargajual))
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@curselisih", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _selisih))
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@fdiskonpc", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _diskonpc))
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@fdiskonrp", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _diskonrp))
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@daexpired", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _expired))
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sbuktirsp", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _buktirsp))
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@bposting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _posting))

                ' For a stored procedure command SqlClient binds parameters by name, so the
                ' grouping and order here need not match the procedure's declaration.
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@fqtykemasr", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtykemasR))
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@fembalacer", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _embalaceR))
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@skemasr", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kemasR))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@fqtykemaso", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtykemasO))
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@fembalaceo", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _embalaceO))
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@skemaso", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kemasO))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@fuangr", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _uangR))
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@skduangr", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kduangR))
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@curjumlah", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _jumlah))

                ' The connection is opened only after all parameters are built, so it stays open
                ' just for the one ExecuteNonQuery; if it is already open, Open throws and the
                ' insert reports False.
                _mainConnection.Open()
                cmdToExecute.ExecuteNonQuery()


                Return True
            Catch ex As Exception
                ' Nothing is rethrown after publishing, so the caller sees only the False result
                ' and must look to the published error for the reason.
                ExceptionManager.Publish(ex)
            Finally
                ' Close runs on both paths; closing a connection that never opened does not throw,
                ' so a failed Open still reaches the Dispose below.
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
        End Function
        Public Overrides Function Update() As Boolean
            Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
            cmdToExecute.CommandText = "spfm_ReturResepDt_Update"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection
            'For setting Sp' parameter

            Try
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@snobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))
                ' Counter accepts null, so an unset counter would be sent here as SQL NULL rather
                ' than rejected.
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdbarang))
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@fqtysatuan", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtysatuan))
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@ssatuan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _satuan))
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@curhargajual", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargajual))
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@curselisih", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _selisih))
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@fdiskonpc", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _diskonpc))
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@fdiskonrp", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _diskonrp))
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@daexpired", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _expired))
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sbuktirsp", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _buktirsp))
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@bposting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _posting))
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@fqtykemasr", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtykemasR))
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@fembalacer", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _embalaceR))
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@skemasr", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kemasR))
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@fqtykemaso", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtykemasO))
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@fembalaceo", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _embalaceO))
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@skemaso", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kemasO))
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@fuangr", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _uangR))
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@skduangr", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kduangR))
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@curjumlah", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _jumlah))

                _mainConnection.Open()
                cmdToExecute.ExecuteNonQuery()


                Return True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try

        End Function
        ''' <summary>
        ''' Passes only the _nobukti and _counter pair, so both must be set before the call; it
        ''' returns True after the procedure runs and False after a published error.
        ''' </summary>
        Public Overrides Function Delete() As Boolean
            Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
            cmdToExecute.CommandText = "spfm_ReturResepDt_Delete"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection
            'For setting Sp' parameter

            Try
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@snobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))

                _mainConnection.Open()
                cmdToExecute.ExecuteNonQuery()
                Return True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
        End Function
        Public Function DeleteByNoBukti() As Boolean
            Dim cmdToExecute As New SqlCommand
            cmdToExecute.CommandText = "spfm_ReturResepDt_DeleteByNoBukti"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection

            Try
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@snobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))

                _mainConnection.Open()
                cmdToExecute.ExecuteNonQuery()
                Return True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
        End Function
        ''' <summary>
        ''' Fills a new table named fm_dtreturrsp with whatever the procedure returns for _nobukti.
        ''' Unlike the write methods it rethrows after publishing, so a caller gets either a table,
        ''' possibly with no rows, or an exception, never Nothing.
        ''' </summary>
        Public Function SelectByNoBukti() As DataTable
            Dim cmdToExecute As New SqlCommand
            Dim adapter As SqlDataAdapter
            cmdToExecute.CommandText = "spfm_ReturResepDt_SelectByNoBukti"
            cmdToExecute.CommandType = CommandType.StoredProcedure

            Dim dtbResult As New DataTable("fm_dtreturrsp")
            ' The adapter keeps a reference to the command object, so assigning the connection on
            ' the next line still applies to its Fill.
            adapter = New SqlDataAdapter(cmdToExecute)
            cmdToExecute.Connection = _mainConnection

            Try
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@snobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))

                ' Fill opens and closes a closed connection on its own; opening it here first
                ' makes Fill leave it open, and Finally closes it.
                _mainConnection.Open()
                adapter.Fill(dtbResult)
                ' Assigning to the function name sets the return value; the method then ends after
                ' Finally runs.
                SelectByNoBukti = dtbResult

            Catch ex As Exception
                ExceptionManager.Publish(ex)
                ' Throw with no operand rethrows the same exception with its original stack trace.
                Throw
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
                ' The returned DataTable holds its rows independently, so disposing the adapter
                ' and command here does not empty it.
                adapter.Dispose()
            End Try
        End Function
        ''' <summary>
        ''' Takes no parameters, so no field has to be set first; otherwise it follows
        ''' SelectByNoBukti step for step, including the rethrow after publishing.
        ''' </summary>
        Public Overrides Function SelectAll() As DataTable
            Dim cmdToExecute As New SqlCommand
            Dim adapter As SqlDataAdapter
            cmdToExecute.CommandText = "spfm_ReturResepDt_SelectAll"
            cmdToExecute.CommandType = CommandType.StoredProcedure

            Dim dtbResult As New DataTable("fm_dtreturrsp")
            adapter = New SqlDataAdapter(cmdToExecute)
            cmdToExecute.Connection = _mainConnection

            Try
                _mainConnection.Open()
                adapter.Fill(dtbResult)
                SelectAll = dtbResult

            Catch ex As Exception
                ExceptionManager.Publish(ex)
                Throw
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
                adapter.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Loads the row of the current Nobukti and Counter into the fields. Returns the table,
        ''' empty when no row matches, or Nothing when an error was published.
        ''' </summary>
        Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
            ' ExecuteTable is inherited and takes the procedure name and its parameters; the
            ' _nobukti and _counter pair selects the line, so both must be set before calling.
            Dim table As DataTable = ExecuteTable("spfm_ReturResepDt_SelectOne", _
                New SqlClient.SqlParameter("@snobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti), _
                New SqlClient.SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))
            ' Only the first row is copied into the fields; any further rows stay in the returned
            ' table untouched.
            If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                With table.Rows(0)
                    ' Each column is copied only when not DBNull, so a null column leaves the
                    ' field with whatever value it already held instead of clearing it; a column
                    ' name the result lacks makes Item throw.
                    If Not IsDBNull(.Item("nobukti")) Then _nobukti = CStr(.Item("nobukti"))
                    If Not IsDBNull(.Item("kdbarang")) Then _kdbarang = CStr(.Item("kdbarang"))
                    If Not IsDBNull(.Item("qtysatuan")) Then _qtysatuan = CDbl(.Item("qtysatuan"))
                    If Not IsDBNull(.Item("satuan")) Then _satuan = CStr(.Item("satuan"))
                    ' CDec yields a Decimal, which converts implicitly to the SqlMoney field; the
                    ' same holds for selisih and jumlah below.
                    If Not IsDBNull(.Item("hargajual")) Then _hargajual = CDec(.Item("hargajual"))
                    If Not IsDBNull(.Item("selisih")) Then _selisih = CDec(.Item("selisih"))
                    If Not IsDBNull(.Item("diskonpc")) Then _diskonpc = CDbl(.Item("diskonpc"))
                    If Not IsDBNull(.Item("diskonrp")) Then _diskonrp = CDbl(.Item("diskonrp"))
                    If Not IsDBNull(.Item("expired")) Then _expired = CDate(.Item("expired"))
                    If Not IsDBNull(.Item("buktirsp")) Then _buktirsp = CStr(.Item("buktirsp"))
                    If Not IsDBNull(.Item("posting")) Then _posting = CBool(.Item("posting"))
                    If Not IsDBNull(.Item("qtykemasr")) Then _qtykemasR = CDbl(.Item("qtykemasr"))
                    If Not IsDBNull(.Item("embalacer")) Then _embalaceR = CDbl(.Item("embalacer"))
                    If Not IsDBNull(.Item("kemasr")) Then _kemasR = CStr(.Item("kemasr"))
                    If Not IsDBNull(.Item("qtykemaso")) Then _qtykemasO = CDbl(.Item("qtykemaso"))
                    If Not IsDBNull(.Item("embalaceo")) Then _embalaceO = CDbl(.Item("embalaceo"))
                    If Not IsDBNull(.Item("kemaso")) Then _kemasO = CStr(.Item("kemaso"))
                    If Not IsDBNull(.Item("uangr")) Then _uangR = CDbl(.Item("uangr"))
                    If Not IsDBNull(.Item("kduangr")) Then _kduangR = CStr(.Item("kduangr"))
                    If Not IsDBNull(.Item("jumlah")) Then _jumlah = CDec(.Item("jumlah"))
                    ' The boxed value is unboxed to Guid and then widened to SqlGuid; a column
                    ' holding another type makes CType throw an invalid cast.
                    If Not IsDBNull(.Item("counter")) Then _counter = CType(.Item("counter"), Guid)
                End With
            End If
            ' When the table is empty no field has been touched, so the instance keeps the values
            ' it had before the call.
            Return table
        End Function

        ''' <summary>
        ''' Setters that reject null throw ArgumentOutOfRangeException with the property name as the
        ''' parameter name, so a null is stopped before any command is built.
        ''' </summary>
        Public Property Nobukti() As SqlTypes.SqlString
            Get
                Return _nobukti
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If (Value.IsNull) Then
                    Throw New ArgumentOutOfRangeException("Nobukti", "Nobukti can't be NULL")
                Else
                    _nobukti = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Unlike Nobukti, Counter takes any value, null included, with no check.
        ''' </summary>
        Public Property Counter() As SqlTypes.SqlGuid
            Get
                Return _counter
            End Get
            Set(ByVal Value As SqlTypes.SqlGuid)

                _counter = Value

            End Set
        End Property
        Public Property Kdbarang() As SqlTypes.SqlString
            Get
                Return _kdbarang
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If (Value.IsNull) Then
                    Throw New ArgumentOutOfRangeException("Kdbarang", "Kdbarang can't be NULL")
                Else
                    _kdbarang = Value
                End If
            End Set
        End Property
        Public Property Satuan() As SqlTypes.SqlString
            Get
                Return _satuan
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If (Value.IsNull) Then
                    Throw New ArgumentOutOfRangeException("Satuan", "Satuan can't be NULL")
                Else
                    _satuan = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Numeric setters reject only null; zero and negative values are stored as given, with no
        ''' range check in this class.
        ''' </summary>
        Public Property QtySatuan() As SqlTypes.SqlDouble
            Get
                Return _qtysatuan
            End Get
            Set(ByVal Value As SqlTypes.SqlDouble)
                If (Value.IsNull) Then
                    Throw New ArgumentOutOfRangeException("QtySatuan", "QtySatuan can't be NULL")
                Else
                    _qtysatuan = Value
                End If
            End Set
        End Property
        Public Property HargaJual() As SqlTypes.SqlMoney
            Get
                Return _hargajual
            End Get
            Set(ByVal Value As SqlTypes.SqlMoney)
                If (Value.IsNull) Then
                    Throw New ArgumentOutOfRangeException("HargaJual", "HargaJual can't be NULL")
                Else
                    _hargajual = Value
                End If
            End Set
        End Property
        Public Property Selisih() As SqlTypes.SqlMoney
            Get
                Return _selisih
            End Get
            Set(ByVal Value As SqlTypes.SqlMoney)
                If (Value.IsNull) Then
                    Throw New ArgumentOutOfRangeException("Selisih", "Selisih can't be NULL")
                Else
                    _selisih = Value
                End If
            End Set
        End Property
        Public Property DiskonPc() As SqlTypes.SqlDouble
            Get
                Return _diskonpc
            End Get
            Set(ByVal Value As SqlTypes.SqlDouble)
                If (Value.IsNull) Then
                    Throw New ArgumentOutOfRangeException("DiskonPc", "DiskonPc can't be NULL")
                Else
                    _diskonpc = Value
                End If
            End Set
        End Property
        Public Property DiskonRp() As SqlTypes.SqlDouble
            Get
                Return _diskonrp
            End Get
            Set(ByVal Value As SqlTypes.SqlDouble)
                If (Value.IsNull) Then
                    Throw New ArgumentOutOfRangeException("DiskonRp", "DiskonRp can't be NULL")
                Else
                    _diskonrp = Value
                End If
            End Set
        End Property
        Public Property Expired() As SqlTypes.SqlDateTime
            Get
                Return _expired
            End Get
            Set(ByVal Value As SqlTypes.SqlDateTime)

                _expired = Value

            End Set
        End Property
        Public Property BuktiRsp() As SqlTypes.SqlString
            Get
                Return _buktirsp
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If (Value.IsNull) Then
                    Throw New ArgumentOutOfRangeException("BuktiRsp", "BuktiRsp can't be NULL")
                Else
                    _buktirsp = Value
                End If
            End Set
        End Property
        Public Property Posting() As SqlTypes.SqlBoolean
            Get
                Return _posting
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)

                _posting = Value

            End Set
        End Property

        ''' <summary>
        ''' The kemas values exist twice, one set ending in R and one ending in O, each with its own
        ''' quantity, embalace and code; they are stored and sent independently, and nothing here
        ''' ties one set to the other.
        ''' </summary>
        Public Property QtyKemasR() As SqlTypes.SqlDouble
            Get
                Return _qtykemasR
            End Get
            Set(ByVal Value As SqlTypes.SqlDouble)
                If (Value.IsNull) Then
                    Throw New ArgumentOutOfRangeException("QtyKemasR", "QtyKemasR can't be NULL")
                Else
                    _qtykemasR = Value
                End If
            End Set
        End Property
        Public Property EmbalaceR() As SqlTypes.SqlDouble
            Get
                Return _embalaceR
            End Get
            Set(ByVal Value As SqlTypes.SqlDouble)
                If (Value.IsNull) Then
                    Throw New ArgumentOutOfRangeException("EmbalaceR", "EmbalaceR can't be NULL")
                Else
                    _embalaceR = Value
                End If
            End Set
        End Property
        Public Property KemasR() As SqlTypes.SqlString
            Get
                Return _kemasR
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If (Value.IsNull) Then
                    Throw New ArgumentOutOfRangeException("KemasR", "KemasR can't be NULL")
                Else
                    _kemasR = Value
                End If
            End Set
        End Property

        Public Property QtyKemasO() As SqlTypes.SqlDouble
            Get
                Return _qtykemasO
            End Get
            Set(ByVal Value As SqlTypes.SqlDouble)
                If (Value.IsNull) Then
                    Throw New ArgumentOutOfRangeException("QtyKemasO", "QtyKemasO can't be NULL")
                Else
                    _qtykemasO = Value
                End If
            End Set
        End Property
        Public Property EmbalaceO() As SqlTypes.SqlDouble
            Get
                Return _embalaceO
            End Get
            Set(ByVal Value As SqlTypes.SqlDouble)
                If (Value.IsNull) Then
                    Throw New ArgumentOutOfRangeException("EmbalaceO", "EmbalaceO can't be NULL")
                Else
                    _embalaceO = Value
                End If
            End Set
        End Property
        Public Property KemasO() As SqlTypes.SqlString
            Get
                Return _kemasO
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If (Value.IsNull) Then
                    Throw New ArgumentOutOfRangeException("KemasO", "KemasO can't be NULL")
                Else
                    _kemasO = Value
                End If
            End Set
        End Property
        Public Property UangR() As SqlTypes.SqlDouble
            Get
                Return _uangR
            End Get
            Set(ByVal Value As SqlTypes.SqlDouble)
                If (Value.IsNull) Then
                    Throw New ArgumentOutOfRangeException("UangR", "UangR can't be NULL")
                Else
                    _uangR = Value
                End If
            End Set
        End Property
        Public Property KdUangR() As SqlTypes.SqlString
            Get
                Return _kduangR
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If (Value.IsNull) Then
                    Throw New ArgumentOutOfRangeException("KdUangR", "KdUangR can't be NULL")
                Else
                    _kduangR = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' No method in this class computes Jumlah from quantity, price or discount, so the caller
        ''' must supply a value consistent with the other fields.
        ''' </summary>
        Public Property Jumlah() As SqlTypes.SqlMoney
            Get
                Return _jumlah
            End Get
            Set(ByVal Value As SqlTypes.SqlMoney)
                If (Value.IsNull) Then
                    Throw New ArgumentOutOfRangeException("Jumlah", "Jumlah can't be NULL")
                Else
                    _jumlah = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Saves the prescription lines in <paramref name="rows"/> as lines of return
        ''' <paramref name="nobukti"/>, all in one transaction.
        ''' </summary>
        Public Function InsertSalinRetur(ByVal rows As DataTable, ByVal tgl As Date, ByVal user As String, ByVal nobukti As String) As Boolean
            ' The lines go under the return line's own columns, as Insert writes them: the copy
            ' grid's qty, harga and noresep are qtysatuan, hargajual and buktirsp here.
            Dim lines As DataTable = rows.Copy()
            ' Renaming works on the copy made above, so the caller's table keeps its qty, harga
            ' and noresep columns. If one of them is missing, Columns returns Nothing and setting
            ' ColumnName throws; if a target name already exists, the rename raises a
            ' duplicate-name error.
            lines.Columns("qty").ColumnName = "qtysatuan"
            lines.Columns("harga").ColumnName = "hargajual"
            lines.Columns("noresep").ColumnName = "buktirsp"
            ' Uses none of the instance fields, so no property needs to be set first. The three
            ' fixed parameters carry the target nobukti, the tgl date and the user name, each
            ' typed from its .NET value by this SqlParameter constructor, and the method returns
            ' whatever ExecuteEachRow reports.
            Return ExecuteEachRow("spfm_ReturResepDt_InsertSalinRetur", lines, New SqlClient.SqlParameter("@nobukti", nobukti), New SqlClient.SqlParameter("@lupdate1", tgl), New SqlClient.SqlParameter("@updater", user))
        End Function

    End Class
End Namespace
