' Reads and writes detail rows for the RawatDarurat returResep data through stored procedures that
' share one connection inherited from BRInteractionBase. A caller fills the properties and then
' calls Insert, Update, Delete or DeleteByNoBukti, or sets Nobukti and calls SelectByNoBukti, or
' calls SelectAll. Each of these methods copies the current field values into parameters of a
' fresh SqlCommand, opens _mainConnection, runs the procedure and closes the connection in
' Finally. Errors go to ExceptionManager.Publish instead of being rethrown, so callers find out
' about failure only from the False or Nothing return value.
Imports DRAVANIX.Common

Namespace BussinessRules.RawatDarurat
#Region "returResepDT"
''' <summary>
''' Holds one detail row in the private fields and exposes it through properties; base-class members
''' such as _mainConnection and ConnectionString supply the database access.
''' </summary>
Public Class returResepDT
    Inherits BRInteractionBase

    ''' <summary>
    ''' Together with _counter, this value identifies the row for Update and Delete; it is the only
    ''' key that DeleteByNoBukti and SelectByNoBukti use.
    ''' </summary>
    Private _nobukti As SqlTypes.SqlString
    Private _kdbarang As SqlTypes.SqlString
    Private _satuan As SqlTypes.SqlString
    Private _buktirsp As SqlTypes.SqlString
    Private _kemasR As SqlTypes.SqlString
    Private _kemasO As SqlTypes.SqlString
    Private _kduangR As SqlTypes.SqlString
    ''' <summary>
    ''' Insert never sends this value, so any row identifier comes from the database side; Update
    ''' and Delete send it to pick the single row inside a nobukti.
    ''' </summary>
    Private _counter As SqlTypes.SqlGuid
    ''' <summary>
    ''' Every SqlTypes field starts as the structure's default, which is Null, so a field that no
    ''' setter has touched goes to the procedure as a database NULL.
    ''' </summary>
    Private _qtysatuan As SqlTypes.SqlDouble
    Private _qtykemasR As SqlTypes.SqlDouble
    Private _qtykemasO As SqlTypes.SqlDouble
    Private _embalaceR As SqlTypes.SqlDouble
    Private _embalaceO As SqlTypes.SqlDouble
    Private _uangR As SqlTypes.SqlDouble
    Private _diskonpc As SqlTypes.SqlDouble
    Private _diskonrp As SqlTypes.SqlDouble
    ''' <summary>
    ''' The three SqlMoney fields go to Money parameters declared with precision 19 and scale 4,
    ''' which is the range of the SQL money type.
    ''' </summary>
    Private _hargajual As SqlTypes.SqlMoney
    Private _jumlah As SqlTypes.SqlMoney
    Private _selisih As SqlTypes.SqlMoney
    ''' <summary>
    ''' Like _counter and _posting, its property accepts Null, so this field can be sent as a NULL
    ''' datetime even after assignment.
    ''' </summary>
    Private _expired As SqlTypes.SqlDateTime
    Private _posting As SqlTypes.SqlBoolean
    Private _Ex As Exception

    ''' <summary>
    ''' The parameterless constructor sets no connection string, so the caller must set
    ''' ConnectionString before any database method runs.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Only the connection string is stored here; the database methods use _mainConnection from the
    ''' base class.
    ''' </summary>
    Public Sub New(ByVal strConnectionString As String)
        Me.ConnectionString = strConnectionString
    End Sub

    ''' <summary>
    ''' Sends every detail column except _counter. It returns True once ExecuteNonQuery finishes;
    ''' after a published exception execution falls off the end, and VB returns the Boolean default
    ''' False.
    ''' </summary>
    Public Overrides Function [Insert]() As Boolean
        Dim objCommand As New SqlClient.SqlCommand

        objCommand.CommandText = "spfm_ReturResepRdDt_Insert"
        objCommand.CommandType = CommandType.StoredProcedure
        ' The command borrows the shared connection rather than owning it, so disposing the
        ' command in Finally leaves the connection object usable for the next call.
        objCommand.Connection = _mainConnection

        Try
            ' Each parameter uses the constructor overload that takes an explicit value, so the
            ' source column and DataRowVersion.Proposed arguments have no effect here; the value
            ' passed is the field's current content.
            objCommand.Parameters.Add(New SqlClient.SqlParameter("@snobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))
            objCommand.Parameters.Add(New SqlClient.SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdbarang))
            ' Float parameters use size 8 with precision 38; only the value and type matter for an
            ' input double, and a Null SqlDouble arrives as NULL.
            objCommand.Parameters.Add(New SqlClient.SqlParameter("@fqtysatuan", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtysatuan))
            objCommand.Parameters.Add(New SqlClient.SqlParameter("@ssatuan", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _satuan))
            ' The selling price and the amounts in _selisih and _jumlah are passed as stored; this
            ' class computes none of them, so the caller has to keep them consistent.
            objCommand.Parameters.Add(New SqlClient.SqlParameter("@curhargajual", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargajual))
            objCommand.Parameters.Add(New SqlClient.SqlParameter("@curselisih", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _selisih))
            objCommand.Parameters.Add(New SqlClient.SqlParameter("@fdiskonpc", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _diskonpc))
            objCommand.Parameters.Add(New SqlClient.SqlParameter("@fdiskonrp", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _diskonrp))
            ' The DateTime parameter has precision 23 and scale 3, the layout of SQL datetime; a
            ' Null _expired is sent as NULL.
            objCommand.Parameters.Add(New SqlClient.SqlParameter("@daexpired", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _expired))
            objCommand.Parameters.Add(New SqlClient.SqlParameter("@sbuktirsp", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _buktirsp))
            ' A Bit parameter carries the posting flag, and a Null SqlBoolean becomes a NULL bit.
            objCommand.Parameters.Add(New SqlClient.SqlParameter("@bposting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _posting))
            objCommand.Parameters.Add(New SqlClient.SqlParameter("@fqtykemasr", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtykemasR))
            objCommand.Parameters.Add(New SqlClient.SqlParameter("@fembalacer", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _embalaceR))
            objCommand.Parameters.Add(New SqlClient.SqlParameter("@skemasr", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kemasR))
            objCommand.Parameters.Add(New SqlClient.SqlParameter("@fqtykemaso", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtykemasO))
            objCommand.Parameters.Add(New SqlClient.SqlParameter("@fembalaceo", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _embalaceO))
            objCommand.Parameters.Add(New SqlClient.SqlParameter("@skemaso", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kemasO))
            objCommand.Parameters.Add(New SqlClient.SqlParameter("@fuangr", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _uangR))
            objCommand.Parameters.Add(New SqlClient.SqlParameter("@skduangr", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kduangR))
            objCommand.Parameters.Add(New SqlClient.SqlParameter("@curjumlah", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _jumlah))


            ' The connection opens only after every parameter is added, so an error while building
            ' parameters never leaves a connection open. If the connection is already open, Open
            ' throws, and the Catch publishes that error.
            _mainConnection.Open()
            objCommand.ExecuteNonQuery()
            ' Finally still runs after this Return, so the connection is closed before the caller
            ' gets True.
            Return True

        Catch ex As Exception
            ' The exception is not rethrown. The function then ends without a Return and yields
            ' False, the only sign of failure the caller sees.
            ExceptionManager.Publish(ex)
        Finally
            ' This Close runs on success and on failure, which keeps the shared connection closed
            ' between calls so that the next method's Open can succeed.
            _mainConnection.Close()
            objCommand.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Finds the row by nobukti and counter and sends the other columns. The four values QtyKemasR,
    ''' KemasR, QtyKemasO and KemasO are not among the parameters, so setting them before Update
    ''' changes nothing in this call.
    ''' </summary>
    Public Overrides Function Update() As Boolean
        Dim objCommand As New SqlClient.SqlCommand

        objCommand.CommandText = "spfm_ReturResepRdDt_Update"
        objCommand.CommandType = CommandType.StoredProcedure
        objCommand.Connection = _mainConnection

        Try
            objCommand.Parameters.Add(New SqlClient.SqlParameter("@snobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))
            ' The UniqueIdentifier parameter carries _counter. If Counter was never set, it is
            ' Null and the procedure receives a NULL counter.
            objCommand.Parameters.Add(New SqlClient.SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))
            objCommand.Parameters.Add(New SqlClient.SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdbarang))
            objCommand.Parameters.Add(New SqlClient.SqlParameter("@fqtysatuan", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtysatuan))
            objCommand.Parameters.Add(New SqlClient.SqlParameter("@ssatuan", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _satuan))
            objCommand.Parameters.Add(New SqlClient.SqlParameter("@curhargajual", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargajual))
            objCommand.Parameters.Add(New SqlClient.SqlParameter("@curselisih", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _selisih))
            objCommand.Parameters.Add(New SqlClient.SqlParameter("@fdiskonpc", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _diskonpc))
            objCommand.Parameters.Add(New SqlClient.SqlParameter("@fdiskonrp", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _diskonrp))
            objCommand.Parameters.Add(New SqlClient.SqlParameter("@daexpired", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _expired))
            objCommand.Parameters.Add(New SqlClient.SqlParameter("@sbuktirsp", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _buktirsp))
            objCommand.Parameters.Add(New SqlClient.SqlParameter("@bposting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _posting))
            ' The order here differs from Insert (no qtykemasr, kemasr, qtykemaso or kemaso),
            ' which is harmless because stored-procedure parameters are matched by name, not by
            ' position.
            objCommand.Parameters.Add(New SqlClient.SqlParameter("@fembalacer", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _embalaceR))
            objCommand.Parameters.Add(New SqlClient.SqlParameter("@fembalaceo", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _embalaceO))
            objCommand.Parameters.Add(New SqlClient.SqlParameter("@fuangr", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _uangR))
            objCommand.Parameters.Add(New SqlClient.SqlParameter("@skduangr", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kduangR))
            objCommand.Parameters.Add(New SqlClient.SqlParameter("@curjumlah", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _jumlah))
            ' Returns True when the procedure runs without error, whatever number of rows it
            ' affects; a counter that matches no row still gives True.
            _mainConnection.Open()
            objCommand.ExecuteNonQuery()
            Return True

        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            objCommand.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Removes a single detail row chosen by nobukti and counter. It returns True on success and
    ''' False after a published error, like the other writers.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        Dim objCommand As New SqlClient.SqlCommand

        objCommand.CommandText = "spfm_ReturResepRdDt_Delete"
        objCommand.CommandType = CommandType.StoredProcedure
        objCommand.Connection = _mainConnection

        Try
            objCommand.Parameters.Add(New SqlClient.SqlParameter("@snobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))
            ' Only the two key fields are sent, so none of the other properties need to be set
            ' before Delete.
            objCommand.Parameters.Add(New SqlClient.SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))
            _mainConnection.Open()
            objCommand.ExecuteNonQuery()
            Return True

        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            objCommand.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Sends only nobukti, so the procedure can act on every detail row under that number; the
    ''' counter is ignored. Delete is the method for removing one row.
    ''' </summary>
    Public Function DeleteByNoBukti() As Boolean
        Dim objCommand As New SqlClient.SqlCommand

        objCommand.CommandText = "spfm_ReturResepRdDt_DeleteByNoBukti"
        objCommand.CommandType = CommandType.StoredProcedure
        objCommand.Connection = _mainConnection

        Try
            ' Nobukti rejects Null in its setter, but if it was never assigned, _nobukti is still
            ' Null and goes to the procedure as NULL.
            objCommand.Parameters.Add(New SqlClient.SqlParameter("@snobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))
            _mainConnection.Open()
            objCommand.ExecuteNonQuery()
            Return True

        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            objCommand.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Returns the rows for the current _nobukti in a new DataTable named fm_dtreturrsprd. After a
    ''' published exception the function ends without a Return and yields Nothing, so callers must
    ''' check for Nothing before using the table.
    ''' </summary>
    Public Function SelectByNoBukti() As DataTable
        Dim objCommand As New SqlClient.SqlCommand

        objCommand.CommandText = "spfm_ReturResepRdDt_SelectByNoBukti"
        objCommand.CommandType = CommandType.StoredProcedure
        Dim objTable As New DataTable("fm_dtreturrsprd")
        ' The adapter wraps the command created above. The connection is assigned to the command
        ' afterwards, and the adapter still sees it because both refer to the same command object.
        Dim objAdapter As New SqlClient.SqlDataAdapter(objCommand)
        objCommand.Connection = _mainConnection

        Try
            objCommand.Parameters.Add(New SqlClient.SqlParameter("@snobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))
            _mainConnection.Open()
            ' The connection was opened explicitly, so Fill uses it as it is and leaves it open;
            ' the Close in Finally is what shuts it.
            objAdapter.Fill(objTable)
            Return objTable

        Catch ex As Exception
            ' Only exceptions inside the Try reach this point; the objects created before Try are
            ' plain constructions that do not touch the database.
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            objCommand.Dispose()
            objAdapter.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Reads the rows returned by the SelectAll procedure into a table with the same name as
    ''' SelectByNoBukti. No field is sent, so no property needs to be set first; on error it returns
    ''' Nothing.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable
        Dim objCommand As New SqlClient.SqlCommand

        objCommand.CommandText = "spfm_ReturResepRdDt_SelectAll"
        objCommand.CommandType = CommandType.StoredProcedure
        Dim objTable As New DataTable("fm_dtreturrsprd")
        Dim objAdapter As New SqlClient.SqlDataAdapter(objCommand)
        objCommand.Connection = _mainConnection

        Try
            _mainConnection.Open()
            ' Every call builds a new DataTable, so earlier results held by a caller are never
            ' changed by a later call.
            objAdapter.Fill(objTable)
            Return objTable

        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            objCommand.Dispose()
            objAdapter.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' The setter rejects a Null value with ArgumentOutOfRangeException and keeps the old value. An
    ''' empty or blank string is not Null and is accepted.
    ''' </summary>
    Public Property Nobukti() As SqlTypes.SqlString
        Get
            Return _nobukti
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            ' Every string, double and money property except Counter, Expired and Posting follows
            ' this same check; assigning SqlString.Null, for example, throws before the field
            ' changes.
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Nobukti", "Nobukti can't be NULL")
            Else
                _nobukti = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' No Null check is made here, unlike on most other properties, so Counter can be cleared back
    ''' to Null.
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
            If Value.IsNull Then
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
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Satuan", "Satuan can't be NULL")
            Else
                _satuan = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' SqlDouble.Null is rejected, but zero, negative and non-finite doubles pass through
    ''' unchanged; any range rules are left to the caller or the procedure.
    ''' </summary>
    Public Property QtySatuan() As SqlTypes.SqlDouble
        Get
            Return _qtysatuan
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            If Value.IsNull Then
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
            If Value.IsNull Then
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
            If Value.IsNull Then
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
            If Value.IsNull Then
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
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("DiskonRp", "DiskonRp can't be NULL")
            Else
                _diskonrp = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Accepts SqlDateTime.Null, which is how a caller sends a NULL expiry date to Insert or
    ''' Update.
    ''' </summary>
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
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("BuktiRsp", "BuktiRsp can't be NULL")
            Else
                _buktirsp = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Accepts SqlBoolean.Null as well as True and False, so the bit parameter can carry any of
    ''' three states.
    ''' </summary>
    Public Property Posting() As SqlTypes.SqlBoolean
        Get
            Return _posting
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            _posting = Value
        End Set
    End Property

    Public Property QtyKemasR() As SqlTypes.SqlDouble
        Get
            Return _qtykemasR
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            If Value.IsNull Then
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
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("EmbalaceR", "EmbalaceR can't be NULL")
            Else
                _embalaceR = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only Insert reads this value and QtyKemasR, KemasO and QtyKemasO; Update does not send them.
    ''' </summary>
    Public Property KemasR() As SqlTypes.SqlString
        Get
            Return _kemasR
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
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
            If Value.IsNull Then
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
            If Value.IsNull Then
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
            If Value.IsNull Then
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
            If Value.IsNull Then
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
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("KdUangR", "KdUangR can't be NULL")
            Else
                _kduangR = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The stored amount is whatever the caller assigns; nothing here derives it from quantity,
    ''' price or the discount fields, and a Null value is rejected.
    ''' </summary>
    Public Property Jumlah() As SqlTypes.SqlMoney
        Get
            Return _jumlah
        End Get
        Set(ByVal Value As SqlTypes.SqlMoney)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Jumlah", "Jumlah can't be NULL")
            Else
                _jumlah = Value
            End If
        End Set
    End Property

End Class
#End Region
End Namespace
