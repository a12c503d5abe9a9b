' Maps one detail row for the spfm_ReturBebasDt stored procedures onto SqlTypes fields and runs
' insert, update, delete and select calls with them. A caller fills the fields through the
' properties, most of whose setters reject Null, and then calls a command method that copies those
' fields into stored-procedure parameters. SelectOne works in the other direction and copies a
' fetched row back into the fields. Update, Delete and SelectOne find a row by Nobukti plus
' Counter, while DeleteByNoBukti and SelectByNoBukti send Nobukti alone. Insert, Update, Delete
' and the two NoBukti methods each open and close the inherited connection inside the call, and
' they publish errors and return False or Nothing instead of throwing.
Imports System
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports DRAVANIX.Common


Namespace BussinessRules
'
Public Class returBebasDt
    Inherits BRInteractionBase
    '
    Private _nobukti As SqlString
    ''' <summary>
    ''' These string fields and the numeric, money, date and boolean fields below are SqlTypes
    ''' structures. A field that is never assigned keeps its type's Null value, and the procedures
    ''' receive it as a database NULL. The setters stop Null only when something is assigned, not
    ''' before.
    ''' </summary>
    Private _kdbarang As SqlString
    Private _satuan As SqlString
    Private _buktirsp As SqlString
    Private _kemasR As SqlString
    Private _kemasO As SqlString
    Private _kduangR As SqlString
    '
    Private _counter As SqlGuid
    '
    Private _qtysatuan As SqlDouble
    ''' <summary>
    ''' These are sent as SqlDbType.Float, an 8-byte double, so fractional quantities are not kept
    ''' as exact decimals, unlike the SqlMoney fields below.
    ''' </summary>
    Private _qtykemasR As SqlDouble
    Private _qtykemasO As SqlDouble
    Private _embalaceR As SqlDouble
    Private _embalaceO As SqlDouble
    Private _uangR As SqlDouble
    Private _diskonpc As SqlDouble
    Private _diskonrp As SqlDouble
    '
    Private _hargajual As SqlMoney
    ''' <summary>
    ''' These are sent as SqlDbType.Money with precision 19 and scale 4, and SelectOne reads them
    ''' back through CDec into SqlMoney.
    ''' </summary>
    Private _jumlah As SqlMoney
    Private _selisih As SqlMoney
    '
    Private _expired As SqlDateTime
    '
    Private _posting As SqlBoolean
    '
    Private _Ex As Exception
    '
    Public Sub New()
        '
    End Sub
    '
    Public Sub New(ByVal strConnectionString As String)
        ' Hands the string to the inherited ConnectionString property. The parameterless
        ' constructor above does not set it.
        Me.ConnectionString = strConnectionString
        '
    End Sub
    '
    Public Overrides Function Insert() As Boolean
        ' The command is created before Try so that Finally can dispose it on every path. A stored
        ' procedure binds its parameters by name, so the order of the Add calls does not matter.
        ' No @guidcounter is sent, so the Counter value, Null or not, has no effect on an insert.
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_ReturBebasDt_Insert"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute.Connection = _mainConnection
        Try
            ' The size caps each Char value. A longer value is cut to the size when sent: for
            ' example, a 12-character Kdbarang sent with size 10 arrives as its first 10
            ' characters.
            cmdToExecute.Parameters.Add(New SqlParameter("@snobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))
            cmdToExecute.Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdbarang))
            cmdToExecute.Parameters.Add(New SqlParameter("@fqtysatuan", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtysatuan))
            cmdToExecute.Parameters.Add(New SqlParameter("@ssatuan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _satuan))
            cmdToExecute.Parameters.Add(New SqlParameter("@curhargajual", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargajual))
            cmdToExecute.Parameters.Add(New SqlParameter("@curselisih", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _selisih))
            cmdToExecute.Parameters.Add(New SqlParameter("@fdiskonpc", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _diskonpc))
            cmdToExecute.Parameters.Add(New SqlParameter("@fdiskonrp", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _diskonrp))
            cmdToExecute.Parameters.Add(New SqlParameter("@daexpired", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _expired))
            cmdToExecute.Parameters.Add(New SqlParameter("@sbuktirsp", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _buktirsp))
            cmdToExecute.Parameters.Add(New SqlParameter("@bposting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _posting))
            cmdToExecute.Parameters.Add(New SqlParameter("@fqtykemasr", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtykemasR))
            cmdToExecute.Parameters.Add(New SqlParameter("@fembalacer", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _embalaceR))
            cmdToExecute.Parameters.Add(New SqlParameter("@skemasr", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kemasR))
            cmdToExecute.Parameters.Add(New SqlParameter("@fqtykemaso", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtykemasO))
            cmdToExecute.Parameters.Add(New SqlParameter("@fembalaceo", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _embalaceO))
            cmdToExecute.Parameters.Add(New SqlParameter("@skemaso", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kemasO))
            cmdToExecute.Parameters.Add(New SqlParameter("@fuangr", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _uangR))
            cmdToExecute.Parameters.Add(New SqlParameter("@skduangr", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kduangR))
            cmdToExecute.Parameters.Add(New SqlParameter("@curjumlah", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _jumlah))
            ' Open is inside Try, so if it fails the error is still published. Close in Finally is
            ' harmless on a connection that never opened.
            _mainConnection.Open()
            cmdToExecute.ExecuteNonQuery()
            ' True only means ExecuteNonQuery returned without an error. The affected-row count is
            ' not checked, so True does not prove that a row was written.
            Return True
        Catch ex As Exception
            ' After publishing, the exception is swallowed and the function ends without a Return,
            ' so VB gives the caller the Boolean default, False.
            ExceptionManager.Publish(ex)
        Finally
            ' This runs on success and failure alike. Every method on this object calls Open on
            ' the same shared connection, and Open on a connection left open would throw, so it
            ' must be closed before the next call.
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try
    End Function
    '
    Public Overrides Function Update() As Boolean
        ' Finds the row by @snobukti plus @guidcounter, so Counter must already hold that row's
        ' Guid, for example one loaded by SelectOne. A Null Counter goes out as NULL. The values
        ' sent match Insert except that @fqtykemasr, @skemasr, @fqtykemaso and @skemaso are
        ' absent, so QtyKemasR, KemasR, QtyKemasO and KemasO are not passed on update.
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_ReturBebasDt_Update"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute.Connection = _mainConnection
        Try
            cmdToExecute.Parameters.Add(New SqlParameter("@snobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))
            cmdToExecute.Parameters.Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))
            cmdToExecute.Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdbarang))
            cmdToExecute.Parameters.Add(New SqlParameter("@fqtysatuan", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtysatuan))
            cmdToExecute.Parameters.Add(New SqlParameter("@ssatuan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _satuan))
            cmdToExecute.Parameters.Add(New SqlParameter("@curhargajual", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargajual))
            cmdToExecute.Parameters.Add(New SqlParameter("@curselisih", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _selisih))
            cmdToExecute.Parameters.Add(New SqlParameter("@fdiskonpc", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _diskonpc))
            cmdToExecute.Parameters.Add(New SqlParameter("@fdiskonrp", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _diskonrp))
            cmdToExecute.Parameters.Add(New SqlParameter("@daexpired", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _expired))
            ' Sent with size 15 here as in Insert, so the two calls cut BuktiRsp at the same
            ' length.
            cmdToExecute.Parameters.Add(New SqlParameter("@sbuktirsp", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _buktirsp))
            cmdToExecute.Parameters.Add(New SqlParameter("@bposting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _posting))
            cmdToExecute.Parameters.Add(New SqlParameter("@fembalacer", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _embalaceR))
            cmdToExecute.Parameters.Add(New SqlParameter("@fembalaceo", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _embalaceO))
            cmdToExecute.Parameters.Add(New SqlParameter("@fuangr", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _uangR))
            cmdToExecute.Parameters.Add(New SqlParameter("@skduangr", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kduangR))
            cmdToExecute.Parameters.Add(New SqlParameter("@curjumlah", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _jumlah))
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
    '
    Public Overrides Function Delete() As Boolean
        ' Only the key pair is sent, and all other fields are ignored. As in Insert, the row count
        ' is not checked, so True does not show that a row with this Nobukti and Counter existed.
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_ReturBebasDt_Delete"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute.Connection = _mainConnection
        Try
            cmdToExecute.Parameters.Add(New SqlParameter("@snobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))
            cmdToExecute.Parameters.Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))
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
    '
    Public Function DeleteByNoBukti() As Boolean
        ' Sends Nobukti with no Counter, so the procedure gets nothing that names a single line
        ' and the current Counter has no effect.
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_ReturBebasDt_DeleteByNoBukti"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute.Connection = _mainConnection
        Try
            cmdToExecute.Parameters.Add(New SqlParameter("@snobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))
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


    '
    Public Function SelectByNoBukti() As DataTable
        ' Returns a new table named fm_dtreturbebas filled with whatever the procedure returns for
        ' the current Nobukti. Unlike SelectOne, it copies nothing into the fields.
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_ReturBebasDt_SelectByNoBukti"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        Dim toReturn As DataTable = New DataTable("fm_dtreturbebas")
        Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
        ' Setting the connection after the adapter is built still takes effect, because the
        ' adapter holds this same command object.
        cmdToExecute.Connection = _mainConnection
        Try
            cmdToExecute.Parameters.Add(New SqlParameter("@snobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))
            ' Fill leaves a connection in the state it found it, so opening it here keeps it open
            ' across Fill, and Finally closes it afterwards.
            _mainConnection.Open()
            adapter.Fill(toReturn)
            ' A query that matches nothing returns a table with no rows. Only a caught error gives
            ' Nothing, through the function's default return value.
            Return toReturn
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
            ' Disposing the adapter and the command does not affect the filled DataTable, which
            ' the caller still receives.
            adapter.Dispose()
        End Try
    End Function
    '
    Public Overrides Function SelectAll() As DataTable
        ' Uses the same flow as SelectByNoBukti but with no parameter, so no field of this object
        ' changes the result.
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_ReturBebasDt_SelectAll"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        Dim toReturn As DataTable = New DataTable("fm_dtreturbebas")
        Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
        cmdToExecute.Connection = _mainConnection
        Try
            _mainConnection.Open()
            adapter.Fill(toReturn)
            Return toReturn
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
            adapter.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Loads the row of the current Nobukti and Counter into the fields. Returns the table, empty
    ''' when no row matches, or Nothing when an error was published.
    ''' </summary>
    Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        ' Passes the procedure name and the two key parameters to ExecuteTable. According to the
        ' summary, ExecuteTable returns Nothing after a published error, and the IsNot Nothing
        ' test guards that case before any row is read.
        Dim table As DataTable = ExecuteTable("spfm_ReturBebasDt_SelectOne", _
            New SqlParameter("@snobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti), _
            New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            ' Only the first row is copied. If the key matched several rows, the others reach the
            ' caller only through the returned table.
            With table.Rows(0)
                ' A DBNull column leaves the field's earlier value in place instead of setting it
                ' to Null. For example, after reading a row whose expired is NULL, Expired still
                ' holds what it held before the call. These direct field writes skip the property
                ' setters.
                If Not IsDBNull(.Item("nobukti")) Then _nobukti = CStr(.Item("nobukti"))
                If Not IsDBNull(.Item("kdbarang")) Then _kdbarang = CStr(.Item("kdbarang"))
                If Not IsDBNull(.Item("qtysatuan")) Then _qtysatuan = CDbl(.Item("qtysatuan"))
                If Not IsDBNull(.Item("satuan")) Then _satuan = CStr(.Item("satuan"))
                ' CDec produces a Decimal, which widens implicitly to SqlMoney. CStr, CDbl, CDate
                ' and CBool likewise widen into SqlString, SqlDouble, SqlDateTime and SqlBoolean.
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
                If Not IsDBNull(.Item("counter")) Then _counter = CType(.Item("counter"), Guid)
            End With
        End If
        ' The table is returned even when it is empty, so callers should check Rows.Count, not
        ' Nothing, to learn whether the key matched.
        Return table
    End Function

    Public Property Nobukti() As SqlString
        Get
            Return _nobukti
        End Get
        Set(ByVal Value As SqlString)
            ' Setters like this one throw ArgumentOutOfRangeException, with the property name,
            ' when given Null, so a value once set can't be cleared. Only Counter, Expired and
            ' Posting accept Null.
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Nobukti", "Nobukti can't be NULL")
            End If
            _nobukti = Value
        End Set
    End Property
    '
    Public Property Counter() As SqlGuid
        Get
            Return _counter
        End Get
        Set(ByVal Value As SqlGuid)
            ' There is no Null check here. A Null Counter is sent as a NULL @guidcounter by
            ' Update, Delete and SelectOne.
            _counter = Value
        End Set
    End Property
    '
    Public Property Kdbarang() As SqlString
        Get
            Return _kdbarang
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Kdbarang", "Kdbarang can't be NULL")
            End If
            _kdbarang = Value
        End Set
    End Property
    '
    Public Property Satuan() As SqlString
        Get
            Return _satuan
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Satuan", "Satuan can't be NULL")
            End If
            _satuan = Value
        End Set
    End Property
    '
    Public Property QtySatuan() As SqlDouble
        Get
            Return _qtysatuan
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("QtySatuan", "QtySatuan can't be NULL")
            End If
            _qtysatuan = Value
        End Set
    End Property
    '
    Public Property HargaJual() As SqlMoney
        Get
            Return _hargajual
        End Get
        Set(ByVal Value As SqlMoney)
            ' The check rejects only SqlMoney.Null. Zero and negative amounts pass through
            ' unchanged.
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("HargaJual", "HargaJual can't be NULL")
            End If
            _hargajual = Value
        End Set
    End Property
    '
    Public Property Selisih() As SqlMoney
        Get
            Return _selisih
        End Get
        Set(ByVal Value As SqlMoney)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Selisih", "Selisih can't be NULL")
            End If
            _selisih = Value
        End Set
    End Property
    '
    Public Property DiskonPc() As SqlDouble
        Get
            Return _diskonpc
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("DiskonPc", "DiskonPc can't be NULL")
            End If
            _diskonpc = Value
        End Set
    End Property
    '
    Public Property DiskonRp() As SqlDouble
        Get
            Return _diskonrp
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("DiskonRp", "DiskonRp can't be NULL")
            End If
            _diskonrp = Value
        End Set
    End Property
    '
    Public Property Expired() As SqlDateTime
        Get
            Return _expired
        End Get
        Set(ByVal Value As SqlDateTime)
            ' Accepts Null, which Insert and Update send as a NULL @daexpired. SelectOne never
            ' puts Null back here, because it skips DBNull columns.
            _expired = Value
        End Set
    End Property
    '
    Public Property BuktiRsp() As SqlString
        Get
            Return _buktirsp
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("BuktiRsp", "BuktiRsp can't be NULL")
            End If
            _buktirsp = Value
        End Set
    End Property
    '
    Public Property Posting() As SqlBoolean
        Get
            Return _posting
        End Get
        Set(ByVal Value As SqlBoolean)
            ' Accepts Null, which Insert and Update send as a NULL @bposting bit.
            _posting = Value
        End Set
    End Property
    '
    Public Property QtyKemasR() As SqlDouble
        Get
            ' Insert sends this field and SelectOne fills it, but Update does not pass it. The
            ' same holds for KemasR, QtyKemasO and KemasO below.
            Return _qtykemasR
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("QtyKemasR", "QtyKemasR can't be NULL")
            End If
            _qtykemasR = Value
        End Set
    End Property
    '
    Public Property EmbalaceR() As SqlDouble
        Get
            Return _embalaceR
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("EmbalaceR", "EmbalaceR can't be NULL")
            End If
            _embalaceR = Value
        End Set
    End Property
    '
    Public Property KemasR() As SqlString
        Get
            Return _kemasR
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("KemasR", "KemasR can't be NULL")
            End If
            _kemasR = Value
        End Set
    End Property
    '
    Public Property QtyKemasO() As SqlDouble
        Get
            Return _qtykemasO
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("QtyKemasO", "QtyKemasO can't be NULL")
            End If
            _qtykemasO = Value
        End Set
    End Property
    '
    Public Property EmbalaceO() As SqlDouble
        Get
            Return _embalaceO
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("EmbalaceO", "EmbalaceO can't be NULL")
            End If
            _embalaceO = Value
        End Set
    End Property
    '
    Public Property KemasO() As SqlString
        Get
            Return _kemasO
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("KemasO", "KemasO can't be NULL")
            End If
            _kemasO = Value
        End Set
    End Property
    '
    Public Property UangR() As SqlDouble
        Get
            Return _uangR
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("UangR", "UangR can't be NULL")
            End If
            _uangR = Value
        End Set
    End Property
    '
    Public Property KdUangR() As SqlString
        Get
            Return _kduangR
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("KdUangR", "KdUangR can't be NULL")
            End If
            _kduangR = Value
        End Set
    End Property
    '
    Public Property Jumlah() As SqlMoney
        Get
            ' Sent as @curjumlah by both Insert and Update. Nothing in this class computes it from
            ' the quantity, price or discount fields, so the caller must set it.
            Return _jumlah
        End Get
        Set(ByVal Value As SqlMoney)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Jumlah", "Jumlah can't be NULL")
            End If
            _jumlah = Value
        End Set
    End Property

    '
    ''' <summary>
    ''' Saves the sale lines in <paramref name="rows"/> as lines of return <paramref name="nobukti"/>,
    ''' all in one transaction.
    ''' </summary>
    Public Function InsertSalinRetur(ByVal rows As DataTable, ByVal tgl As Date, ByVal user As String, ByVal nobukti As String) As Boolean
        ' The lines go under the return line's own columns, as Insert writes them: the copy
        ' grid's qty, harga and noresep are qtysatuan, hargajual and buktirsp here.
        Dim lines As DataTable = rows.Copy()
        ' rows.Copy() copies both schema and data, so these renames leave the caller's table and
        ' its column names untouched. Columns(name) returns Nothing for a missing column, so a
        ' table without qty fails here with NullReferenceException. A table that already has
        ' qtysatuan makes the rename throw DuplicateNameException. Either failure happens before
        ' any database work.
        lines.Columns("qty").ColumnName = "qtysatuan"
        lines.Columns("harga").ColumnName = "hargajual"
        lines.Columns("noresep").ColumnName = "buktirsp"
        ' The three shared parameters use the name-and-value constructor, so their SQL types are
        ' inferred from the values: a String becomes NVarChar and a Date becomes DateTime.
        Return ExecuteEachRow("spfm_ReturBebasDt_InsertSalinRetur", lines, New SqlParameter("@nobukti", nobukti), New SqlParameter("@lupdate1", tgl), New SqlParameter("@updater", user))
    End Function

End Class
'
End Namespace
