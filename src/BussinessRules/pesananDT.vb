' Maps rows of a purchase-order detail table to stored procedures, with one instance holding the
' values of a single order line in SqlTypes fields. Callers set the properties first, then call a
' method; each method builds its parameters from those fields when it runs. Every method opens the
' inherited _mainConnection, runs one procedure and closes it again, so no connection stays open
' between calls. Errors are passed to ExceptionManager.Publish and never rethrown, so callers see
' False or an unfilled table instead of an exception. SelectOne and SelectByNominta also write
' back into the fields, which changes what later calls send.
Imports DRAVANIX.Common

Namespace BussinessRules
''' <summary>
''' Inherits _mainConnection, ExecuteTable and the Insert/Update/Delete/SelectAll/SelectOne contract
''' from BRInteractionBase. One instance is reused across calls: nothing resets the fields, so
''' values from an earlier load or call are sent again unless overwritten.
''' </summary>
Public Class pesananDT
    Inherits BRInteractionBase

#Region "Members Variable"
    ''' <summary>
    ''' The fields start as SqlTypes defaults, which are Null. A Null field added as a parameter
    ''' reaches its procedure as a database null, not as zero or an empty string.
    ''' </summary>
    Private _bonus As SqlTypes.SqlBoolean
    Private _ppn As SqlTypes.SqlBoolean
    Private _deactivate As SqlTypes.SqlBoolean
    Private _IsApprove As SqlTypes.SqlBoolean
    ''' <summary>
    ''' Order number. It is a parameter of every write and of most selects, and SelectByNominta may
    ''' overwrite it.
    ''' </summary>
    Private _nopesan As SqlTypes.SqlString
    Private _kdbarang As SqlTypes.SqlString
    Private _satuan As SqlTypes.SqlString
    ''' <summary>
    ''' Read only by the two copy selects. Insert, Update and SelectOne never send or load it, so it
    ''' must be set through KdSupplier before those selects run.
    ''' </summary>
    Private _kdsupplier As SqlTypes.SqlString
    Private _diskonpc As SqlTypes.SqlDouble
    Private _diskonpc2 As SqlTypes.SqlDouble
    Private _qtypesan As SqlTypes.SqlDouble
    Private _faktor As SqlTypes.SqlDouble
    ''' <summary>
    ''' Set and read only through the QtySisa property. No procedure call in this class sends or
    ''' loads it.
    ''' </summary>
    Private _qtysisa As SqlTypes.SqlDouble
    Private _qtyawal As SqlTypes.SqlDouble
    Private _harga As SqlTypes.SqlMoney
    Private _harga2 As SqlTypes.SqlMoney
    ''' <summary>
    ''' The three money "awal" fields are sent by Insert and Update next to harga and the discounts,
    ''' and SelectOne reloads them. The discounts here are SqlMoney, while diskonpc and diskonpc2
    ''' are SqlDouble.
    ''' </summary>
    Private _hargaawal As SqlTypes.SqlMoney
    Private _diskonpc1awal As SqlTypes.SqlMoney
    Private _diskonpc2awal As SqlTypes.SqlMoney
    Private _catatan As SqlTypes.SqlString
    Private _nominta As SqlTypes.SqlString
    ''' <summary>
    ''' Line key within an order. Update, Delete, SelectOne and SelectByNoPesan_Nominta all use it,
    ''' together with _nopesan where they send both.
    ''' </summary>
    Private _counter As SqlTypes.SqlGuid
    Private _Spesifikasi As SqlTypes.SqlString
#End Region

    ''' <summary>
    ''' Leaves the base ConnectionString as the base class sets it. Callers using this overload must
    ''' set ConnectionString before calling any data method.
    ''' </summary>
    Public Sub New()

    End Sub

    'Form Web Constructor
    Public Sub New(ByVal strConnectionString As String)
        ' Hands the connection string to the base class before any data method runs.
        MyBase.ConnectionString = strConnectionString
    End Sub

    ''' <summary>
    ''' Adds a new line for _nopesan. Counter and Deactivate are not sent, but IsApprove is, which
    ''' is the reverse of Update. The method returns True only when ExecuteNonQuery finished without
    ''' throwing.
    ''' </summary>
    Public Overrides Function Insert() As Boolean
        Dim IsSuccesInsert As Boolean
        Dim cmdToExecute As SqlClient.SqlCommand

        cmdToExecute = New SqlClient.SqlCommand
        cmdToExecute.CommandText = "spfm_PesananDt_Insert"
        cmdToExecute.CommandType = CommandType.StoredProcedure

        'Mendapatkan koneksi
        cmdToExecute.Connection = _mainConnection

        Try
            ' Parameters are added by name, so their order here does not matter. The names must
            ' match the procedure's parameter list, though.
            cmdToExecute.Parameters.Add("@snopesan", _nopesan)
            cmdToExecute.Parameters.Add("@skdbarang", _kdbarang)
            cmdToExecute.Parameters.Add("@ssatuan", _satuan)
            cmdToExecute.Parameters.Add("@ffaktor", _faktor)
            cmdToExecute.Parameters.Add("@curharga", _harga)
            cmdToExecute.Parameters.Add("@fqtypesan", _qtypesan)
            cmdToExecute.Parameters.Add("@scatatan", _catatan)
            cmdToExecute.Parameters.Add("@sspesifikasi", _Spesifikasi)
            cmdToExecute.Parameters.Add("@fdiskonpc", _diskonpc)
            cmdToExecute.Parameters.Add("@fdiskonpc2", _diskonpc2)
            cmdToExecute.Parameters.Add("@bppn", _ppn)
            cmdToExecute.Parameters.Add("@bbonus", _bonus)
            cmdToExecute.Parameters.Add("@nominta", _nominta)
            cmdToExecute.Parameters.Add("@curharga2", _harga2)
            cmdToExecute.Parameters.Add("@hargaawal", _hargaawal)
            cmdToExecute.Parameters.Add("@qtyawal", _qtyawal)
            cmdToExecute.Parameters.Add("@diskonpc1awal", _diskonpc1awal)
            cmdToExecute.Parameters.Add("@diskonpc2awal", _diskonpc2awal)
            ' Only Insert sends the approval flag. Update leaves it out, so changing IsApprove
            ' later has no effect through Update.
            cmdToExecute.Parameters.Add("@IsApprove", _IsApprove)

            ' The connection is opened only after every parameter is built. A failure while
            ' building parameters therefore also ends in the Finally block.
            _mainConnection.Open()
            cmdToExecute.ExecuteNonQuery()

            ' Reached only when ExecuteNonQuery returns. Any exception skips this line and the
            ' Boolean keeps its default False.
            IsSuccesInsert = True

        Catch ex As Exception
            ' The exception is swallowed after publishing. The caller learns of the failure only
            ' through the False result.
            Call ExceptionManager.Publish(ex)
        Finally
            ' Runs on success and failure alike, so the connection is closed before the method
            ' returns.
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try
        Return IsSuccesInsert

    End Function

    ''' <summary>
    ''' Rewrites the line identified by _nopesan and _counter. Both must be set, normally by
    ''' SelectOne, or the procedure receives nulls for its key.
    ''' </summary>
    Public Overrides Function Update() As Boolean
        Dim IsSuccesUpdate As Boolean
        Dim cmdToExecute As SqlClient.SqlCommand

        cmdToExecute = New SqlClient.SqlCommand
        cmdToExecute.CommandText = "spfm_PesananDt_Update"
        cmdToExecute.CommandType = CommandType.StoredProcedure

        'Mendapatkan koneksi
        cmdToExecute.Connection = _mainConnection

        Try
            cmdToExecute.Parameters.Add("@snopesan", _nopesan)
            ' Counter picks the single line within the order. Insert does not send it.
            cmdToExecute.Parameters.Add("@guidcounter", _counter)
            cmdToExecute.Parameters.Add("@skdbarang", _kdbarang)
            cmdToExecute.Parameters.Add("@ssatuan", _satuan)
            cmdToExecute.Parameters.Add("@ffaktor", _faktor)
            cmdToExecute.Parameters.Add("@curharga", _harga)
            cmdToExecute.Parameters.Add("@fqtypesan", _qtypesan)
            cmdToExecute.Parameters.Add("@scatatan", _catatan)
            cmdToExecute.Parameters.Add("@sspesifikasi", _Spesifikasi)
            cmdToExecute.Parameters.Add("@fdiskonpc", _diskonpc)
            cmdToExecute.Parameters.Add("@fdiskonpc2", _diskonpc2)
            cmdToExecute.Parameters.Add("@bppn", _ppn)
            cmdToExecute.Parameters.Add("@bbonus", _bonus)
            ' Deactivate is written only here. Insert leaves it to the procedure.
            cmdToExecute.Parameters.Add("@bdeactivate", _deactivate)
            cmdToExecute.Parameters.Add("@nominta", _nominta)
            cmdToExecute.Parameters.Add("@curharga2", _harga2)
            cmdToExecute.Parameters.Add("@hargaawal", _hargaawal)
            cmdToExecute.Parameters.Add("@qtyawal", _qtyawal)
            cmdToExecute.Parameters.Add("@diskonpc1awal", _diskonpc1awal)
            cmdToExecute.Parameters.Add("@diskonpc2awal", _diskonpc2awal)

            _mainConnection.Open()
            cmdToExecute.ExecuteNonQuery()

            IsSuccesUpdate = True

        Catch ex As Exception
            Call ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try

        Return IsSuccesUpdate
    End Function

    ''' <summary>
    ''' Removes a single line by _nopesan plus _counter and returns True once the procedure
    ''' completes. No affected-row count is checked, so a key that matches nothing still returns
    ''' True.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        Dim result As Boolean
        Dim cmdToExecute As SqlClient.SqlCommand

        cmdToExecute = New SqlClient.SqlCommand
        cmdToExecute.CommandText = "spfm_PesananDt_Delete"
        cmdToExecute.CommandType = CommandType.StoredProcedure

        'Mendapatkan koneksi
        cmdToExecute.Connection = _mainConnection

        Try
            cmdToExecute.Parameters.Add("@snopesan", _nopesan)
            cmdToExecute.Parameters.Add("@guidcounter", _counter)

            _mainConnection.Open()
            cmdToExecute.ExecuteNonQuery()

            result = True

        Catch ex As Exception
            Call ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Sends only _nopesan, so the call applies to the whole order rather than one line, unlike
    ''' Delete. It also returns True without checking how many rows were affected.
    ''' </summary>
    Public Function DeleteByNoPesan() As Boolean
        Dim result As Boolean
        Dim cmdToExecute As SqlClient.SqlCommand

        cmdToExecute = New SqlClient.SqlCommand
        cmdToExecute.CommandText = "spfm_PesananDt_DeleteByNoPesan"
        cmdToExecute.CommandType = CommandType.StoredProcedure

        'Mendapatkan koneksi
        cmdToExecute.Connection = _mainConnection

        Try
            cmdToExecute.Parameters.Add("@snopesan", _nopesan)

            _mainConnection.Open()
            cmdToExecute.ExecuteNonQuery()

            result = True

        Catch ex As Exception
            Call ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Filters by both _nopesan and _kdbarang. If either field is still Null, the procedure
    ''' receives a null for it.
    ''' </summary>
    Public Function SelectByKdBarang() As DataTable
        Dim returnValue As DataTable
        Dim adapterUsedToFillTheDataTable As SqlClient.SqlDataAdapter
        Dim cmdToExecute As New SqlClient.SqlCommand

        'siapkan perintah yang akan dieksekusi
        cmdToExecute.CommandText = "spfm_PesananDt_SelectByKdBarang"
        cmdToExecute.CommandType = CommandType.StoredProcedure

        'buat table untuk menampung hasil returnValue
        Dim dtb As DataTable = New DataTable("fm_dtpesan")

        'buat adapter yang akan mengisi returnValue
        AdapterUsedToFillTheDataTable = New SqlClient.SqlDataAdapter(cmdToExecute)

        'tentukan koneksi
        cmdToExecute.Connection = _mainConnection

        Try
            'masukan parameter
            cmdToExecute.Parameters.Add("@snopesan", _nopesan)
            ' The adapter holds this same command object, so parameters added here are the ones it
            ' uses when it runs Fill.
            cmdToExecute.Parameters.Add("@skdbarang", _kdbarang)

            'buka sebuah koneksi
            _mainConnection.Open()
            'baca datanya ke table 
            AdapterUsedToFillTheDataTable.Fill(dtb)

            'kembalikan returnValue
            returnValue = dtb
        Catch ex As Exception
            Call ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
            AdapterUsedToFillTheDataTable.Dispose()
        End Try

        ' If Open or Fill throws, returnValue is never assigned and Nothing comes back. Otherwise
        ' the result is a table named fm_dtpesan, possibly with zero rows.
        Return returnValue
    End Function

    ''' <summary>
    ''' Takes no parameters, so the instance's fields have no effect on the result. It has the same
    ''' Nothing-on-error behaviour as the other adapter-based selects.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable
        Dim returnValue As DataTable
        Dim adapterUsedToFillTheDataTable As SqlClient.SqlDataAdapter
        Dim cmdToExecute As New SqlClient.SqlCommand

        'siapkan perintah yang akan dieksekusi
        cmdToExecute.CommandText = "spfm_PesananDt_SelectAll"
        cmdToExecute.CommandType = CommandType.StoredProcedure

        'buat table untuk menampung hasil returnValue
        Dim dtb As DataTable = New DataTable("fm_dtpesan")

        'buat adapter yang akan mengisi returnValue
        AdapterUsedToFillTheDataTable = New SqlClient.SqlDataAdapter(cmdToExecute)

        'tentukan koneksi
        cmdToExecute.Connection = _mainConnection

        Try
            'buka sebuah koneksi
            _mainConnection.Open()
            'baca datanya ke table 
            AdapterUsedToFillTheDataTable.Fill(dtb)

            'kembalikan returnValue
            returnValue = dtb
        Catch ex As Exception
            Call ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
            AdapterUsedToFillTheDataTable.Dispose()
        End Try
        Return returnValue
    End Function

    ''' <summary>
    ''' Loads the row of the current Nopesan and Counter into the fields. Returns the table, empty
    ''' when no row matches, or Nothing when an error was published.
    ''' </summary>
    Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        ' Uses the base class helper instead of a local command and adapter. The key is taken from
        ' _nopesan and _counter as they are when the call is made.
        Dim table As DataTable = ExecuteTable("spfm_PesananDt_SelectOne", _
            New SqlClient.SqlParameter("@snopesan", _nopesan), _
            New SqlClient.SqlParameter("@guidcounter", _counter))
        ' Only the first row is read. Extra rows, if the procedure returned any, are ignored.
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            With table.Rows(0)
                ' A DBNull column leaves the field untouched rather than setting it to Null. For
                ' example, a row with harga 15000 and catatan NULL sets _harga to 15000 and keeps
                ' whatever _catatan held before.
                If Not IsDBNull(.Item("nopesan")) Then _nopesan = CStr(.Item("nopesan"))
                If Not IsDBNull(.Item("kdbarang")) Then _kdbarang = CStr(.Item("kdbarang"))
                If Not IsDBNull(.Item("satuan")) Then _satuan = CStr(.Item("satuan"))
                If Not IsDBNull(.Item("faktor")) Then _faktor = CDbl(.Item("faktor"))
                ' CDec yields a Decimal, which widens implicitly into the SqlMoney field. The same
                ' applies to harga2, hargaawal and the two awal discounts.
                If Not IsDBNull(.Item("harga")) Then _harga = CDec(.Item("harga"))
                If Not IsDBNull(.Item("qtypesan")) Then _qtypesan = CDbl(.Item("qtypesan"))
                If Not IsDBNull(.Item("catatan")) Then _catatan = CStr(.Item("catatan"))
                If Not IsDBNull(.Item("spesifikasi")) Then _Spesifikasi = CStr(.Item("spesifikasi"))
                If Not IsDBNull(.Item("diskonpc")) Then _diskonpc = CDbl(.Item("diskonpc"))
                If Not IsDBNull(.Item("diskonpc2")) Then _diskonpc2 = CDbl(.Item("diskonpc2"))
                If Not IsDBNull(.Item("ppn")) Then _ppn = CBool(.Item("ppn"))
                If Not IsDBNull(.Item("bonus")) Then _bonus = CBool(.Item("bonus"))
                If Not IsDBNull(.Item("nominta")) Then _nominta = CStr(.Item("nominta"))
                If Not IsDBNull(.Item("harga2")) Then _harga2 = CDec(.Item("harga2"))
                If Not IsDBNull(.Item("hargaawal")) Then _hargaawal = CDec(.Item("hargaawal"))
                If Not IsDBNull(.Item("qtyawal")) Then _qtyawal = CDbl(.Item("qtyawal"))
                If Not IsDBNull(.Item("diskonpc1awal")) Then _diskonpc1awal = CDec(.Item("diskonpc1awal"))
                If Not IsDBNull(.Item("diskonpc2awal")) Then _diskonpc2awal = CDec(.Item("diskonpc2awal"))
                If Not IsDBNull(.Item("IsApprove")) Then _IsApprove = CBool(.Item("IsApprove"))
                ' The column value is cast to Guid and then converts implicitly into the SqlGuid
                ' field.
                If Not IsDBNull(.Item("counter")) Then _counter = CType(.Item("counter"), Guid)
                If Not IsDBNull(.Item("deactivate")) Then _deactivate = CBool(.Item("deactivate"))
            End With
        End If
        Return table
    End Function

    ''' <summary>
    ''' Takes only _kdsupplier, so the set of lines returned depends on the supplier alone.
    ''' </summary>
    Public Function SelectForSalinPesanan() As DataTable
        Dim returnValue As DataTable
        Dim adapterUsedToFillTheDataTable As SqlClient.SqlDataAdapter
        Dim cmdToExecute As New SqlClient.SqlCommand

        'siapkan perintah yang akan dieksekusi
        cmdToExecute.CommandText = "spfm_PesananDT_SalinPesanan"
        cmdToExecute.CommandType = CommandType.StoredProcedure

        'buat table untuk menampung hasil returnValue
        Dim dtb As DataTable = New DataTable("fm_dtpesan")

        'buat adapter yang akan mengisi returnValue
        AdapterUsedToFillTheDataTable = New SqlClient.SqlDataAdapter(cmdToExecute)

        'tentukan koneksi
        cmdToExecute.Connection = _mainConnection

        Try
            'masukan parameter
            cmdToExecute.Parameters.Add("@skdsupplier", _kdsupplier)

            'buka sebuah koneksi
            _mainConnection.Open()
            'baca datanya ke table 
            AdapterUsedToFillTheDataTable.Fill(dtb)

            'kembalikan returnValue
            returnValue = dtb
        Catch ex As Exception
            Call ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
            AdapterUsedToFillTheDataTable.Dispose()
        End Try
        Return returnValue
    End Function

    ''' <summary>
    ''' Adds a currency and an order code to the supplier filter. The two strings are wrapped in
    ''' SqlString because the fields supply SqlTypes everywhere else in this class.
    ''' </summary>
    Public Function SelectForSalinPesananByCurrPesan(ByVal KdMataUang As String, ByVal KdPesan As String) As DataTable
        Dim returnValue As DataTable
        Dim adapterUsedToFillTheDataTable As SqlClient.SqlDataAdapter
        Dim cmdToExecute As New SqlClient.SqlCommand

        'siapkan perintah yang akan dieksekusi
        cmdToExecute.CommandText = "spfm_PesananDT_SalinPesananByCurrPesan"
        cmdToExecute.CommandType = CommandType.StoredProcedure

        'buat table untuk menampung hasil returnValue
        Dim dtb As DataTable = New DataTable("fm_dtpesan")

        'buat adapter yang akan mengisi returnValue
        AdapterUsedToFillTheDataTable = New SqlClient.SqlDataAdapter(cmdToExecute)

        'tentukan koneksi
        cmdToExecute.Connection = _mainConnection

        Try
            'masukan parameter
            cmdToExecute.Parameters.Add("@skdsupplier", _kdsupplier)
            ' The arguments are used only for this call and are not stored in any field.
            cmdToExecute.Parameters.Add("@smatauang", New SqlTypes.SqlString(KdMataUang))
            cmdToExecute.Parameters.Add("@kdpesan", New SqlTypes.SqlString(KdPesan))

            'buka sebuah koneksi
            _mainConnection.Open()
            'baca datanya ke table 
            AdapterUsedToFillTheDataTable.Fill(dtb)

            'kembalikan returnValue
            returnValue = dtb
        Catch ex As Exception
            Call ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
            AdapterUsedToFillTheDataTable.Dispose()
        End Try
        Return returnValue
    End Function

    ''' <summary>
    ''' Takes no parameters and calls a procedure outside the PesananDt set, but still fills a table
    ''' named fm_dtpesan.
    ''' </summary>
    Public Function SelectForMaintenanceSP() As DataTable
        Dim returnValue As DataTable
        Dim adapterUsedToFillTheDataTable As SqlClient.SqlDataAdapter
        Dim cmdToExecute As New SqlClient.SqlCommand

        'siapkan perintah yang akan dieksekusi
        cmdToExecute.CommandText = "spfm_MaintenanceSP_SelectItem"
        cmdToExecute.CommandType = CommandType.StoredProcedure

        'buat table untuk menampung hasil returnValue
        Dim dtb As DataTable = New DataTable("fm_dtpesan")

        'buat adapter yang akan mengisi returnValue
        AdapterUsedToFillTheDataTable = New SqlClient.SqlDataAdapter(cmdToExecute)

        'tentukan koneksi
        cmdToExecute.Connection = _mainConnection

        Try
            'buka sebuah koneksi
            _mainConnection.Open()
            'baca datanya ke table 
            AdapterUsedToFillTheDataTable.Fill(dtb)

            'kembalikan returnValue
            returnValue = dtb
        Catch ex As Exception
            Call ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
            AdapterUsedToFillTheDataTable.Dispose()
        End Try
        Return returnValue
    End Function

    ''' <summary>
    ''' The lines of purchase order Nopesan.
    ''' </summary>
    Public Function SelectByNoPesan(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        ' Uses only _nopesan and leaves the fields unchanged.
        Return ExecuteTable("spfm_PesananDt_SelectByNoPesan", New SqlClient.SqlParameter("@snopesan", _nopesan))
    End Function

    ''' <summary>
    ''' The order line Counter with the request (nominta) it came from.
    ''' </summary>
    Public Function SelectByNoPesan_Nominta(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        ' Keyed by _counter alone, without _nopesan, and leaves the fields unchanged.
        Return ExecuteTable("spfm_PesananDt_SelectByNoPesan_Nominta", New SqlClient.SqlParameter("@guidcounter", _counter))
    End Function

    ''' <summary>
    ''' The order lines made from purchase request nominta; the first fills Nopesan.
    ''' </summary>
    Public Function SelectByNominta(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        ' The lookup uses _nominta.
        Dim table As DataTable = ExecuteTable("spfm_PesananDt_SelectByNominta", New SqlClient.SqlParameter("@nominta", _nominta))
        ' Only the order number is copied back. When no row is found, _nopesan keeps its previous
        ' value, so a following DeleteByNoPesan or SelectByNoPesan acts on the earlier order.
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then _nopesan = ProcessNull.GetString(table.Rows(0)("nopesan"))
        Return table
    End Function

#Region "Property"
    ''' <summary>
    ''' Part of the key for Update, Delete and SelectOne. SelectOne and SelectByNominta may replace
    ''' it.
    ''' </summary>
    Public Property Nopesan() As SqlTypes.SqlString
        Get
            Return _nopesan
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            _nopesan = Value
        End Set
    End Property

    ''' <summary>
    ''' The second part of the line key. It is usually filled by SelectOne before Update or Delete.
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
            _kdbarang = Value
        End Set
    End Property

    Public Property Satuan() As SqlTypes.SqlString
        Get
            Return _satuan
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            _satuan = Value
        End Set
    End Property

    Public Property Faktor() As SqlTypes.SqlDouble
        Get
            Return _faktor
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            _faktor = Value
        End Set
    End Property

    Public Property Harga() As SqlTypes.SqlMoney
        Get
            Return _harga
        End Get
        Set(ByVal Value As SqlTypes.SqlMoney)
            _harga = Value
        End Set
    End Property

    Public Property Qtypesan() As SqlTypes.SqlDouble
        Get
            Return _qtypesan
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            _qtypesan = Value
        End Set
    End Property

    ''' <summary>
    ''' This value is kept only in memory. It is neither sent to nor loaded from any procedure in
    ''' this class.
    ''' </summary>
    Public Property QtySisa() As SqlTypes.SqlDouble
        Get
            Return _qtysisa
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            _qtysisa = Value
        End Set
    End Property

    Public Property Catatan() As SqlTypes.SqlString
        Get
            Return _catatan
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            _catatan = Value
        End Set
    End Property

    Public Property Spesifikasi() As SqlTypes.SqlString
        Get
            Return _Spesifikasi
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            _Spesifikasi = Value
        End Set
    End Property

    Public Property Diskonpc() As SqlTypes.SqlDouble
        Get
            Return _diskonpc
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            _diskonpc = Value
        End Set
    End Property

    Public Property Diskonpc2() As SqlTypes.SqlDouble
        Get
            Return _diskonpc2
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            _diskonpc2 = Value
        End Set
    End Property

    Public Property Ppn() As SqlTypes.SqlBoolean
        Get
            Return _ppn
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            _ppn = Value
        End Set
    End Property

    Public Property Bonus() As SqlTypes.SqlBoolean
        Get
            Return _bonus
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            _bonus = Value
        End Set
    End Property

    Public Property Deactivate() As SqlTypes.SqlBoolean
        Get
            Return _deactivate
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            _deactivate = Value
        End Set
    End Property

    ''' <summary>
    ''' Needed only by the two SelectForSalinPesanan methods.
    ''' </summary>
    Public Property KdSupplier() As SqlTypes.SqlString
        Get
            Return _kdsupplier
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            _kdsupplier = Value
        End Set
    End Property
    ''' <summary>
    ''' Sent by Insert and Update and used as the filter by SelectByNominta.
    ''' </summary>
    Public Property nominta() As SqlTypes.SqlString
        Get
            Return _nominta
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            _nominta = Value
        End Set
    End Property

    Public Property Harga2() As SqlTypes.SqlMoney
        Get
            Return _harga2
        End Get
        Set(ByVal Value As SqlTypes.SqlMoney)
            _harga2 = Value
        End Set
    End Property
    Public Property Hargaawal() As SqlTypes.SqlMoney
        Get
            Return _hargaawal
        End Get
        Set(ByVal Value As SqlTypes.SqlMoney)
            _hargaawal = Value
        End Set
    End Property
    Public Property Qtyawal() As SqlTypes.SqlDouble
        Get
            Return _qtyawal
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            _qtyawal = Value
        End Set
    End Property
    Public Property diskonpc1awal() As SqlTypes.SqlMoney
        Get
            Return _diskonpc1awal
        End Get
        Set(ByVal Value As SqlTypes.SqlMoney)
            _diskonpc1awal = Value
        End Set
    End Property

    Public Property diskonpc2awal() As SqlTypes.SqlMoney
        Get
            Return _diskonpc2awal
        End Get
        Set(ByVal Value As SqlTypes.SqlMoney)
            _diskonpc2awal = Value
        End Set
    End Property
    ''' <summary>
    ''' Insert sends this value. Update does not, so changing it on an existing line has no effect
    ''' through this class.
    ''' </summary>
    Public Property IsApprove() As SqlTypes.SqlBoolean
        Get
            Return _IsApprove
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            _IsApprove = Value
        End Set
    End Property
#End Region

End Class
End Namespace
