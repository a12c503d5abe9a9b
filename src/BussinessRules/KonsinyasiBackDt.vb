' Maps detail rows, each identified by a return number (nokembali) and a counter GUID, onto a
' family of stored procedures. A caller fills the private fields through the properties, or loads
' them with SelectOne, and then calls Insert, Update, UpdateQtyTF or Delete. Those methods copy
' the fields into typed SqlParameters and run one stored procedure each on the shared
' _mainConnection. The select methods return detached DataTables, and
' InsertPengembalianBarangKonsinyasi hands a whole table of rows to the base class in a single
' call. Every method opens the connection itself and closes it before returning.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.Common.ExceptionManager
Imports DRAVANIX.Medinfras.Common
Imports DRAVANIX.Medinfras.Common.Utils
Imports DRAVANIX.Medinfras.Common.ApplicationConfiguration
Namespace BussinessRules
    ''' <summary>
    ''' Insert, Update, Delete, SelectAll and SelectOne override members of BRInteractionBase. The
    ''' other public methods exist only on this class, so callers typed as the base class cannot
    ''' reach them.
    ''' </summary>
    Public Class KonsinyasiBackDt
        Inherits BRInteractionBase

        ''' <summary>
        ''' Together with _counter, this forms the key that Delete and SelectOne send.
        ''' DeleteBynokembali and SelectBynokembali send it alone, to address every row under one
        ''' return number.
        ''' </summary>
        Private _nokembali As SqlString
        Private _noterima As SqlString
        Private _kdbarang As SqlString
        Private _satuan As SqlString
        Private _kdsupplier As SqlString
        Private _expired As SqlString
        ''' <summary>
        ''' The Float fields are sent as SqlDbType.Float with a size of 8, which matches the double
        ''' precision of SqlDouble, so values pass through without rounding.
        ''' </summary>
        Private _faktor As SqlDouble
        Private _qtyterima As SqlDouble
        Private _qtytf As SqlDouble
        Private _qtyBack As SqlDouble
        Private _diskonpc As SqlDouble
        Private _diskonrp As SqlMoney
        Private _harga As SqlMoney
        ''' <summary>
        ''' This is the second half of the row key. Unlike the other key and value fields, it has no
        ''' null check in its setter.
        ''' </summary>
        Private _counter As SqlGuid
        Private _NewTRNumber As String

        Private _Ex As Exception

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Only stores the connection string on the base class. Nothing is opened here; each
        ''' database method opens _mainConnection itself.
        ''' </summary>
        Public Sub New(ByVal strConnectionString As String)
            ConnectionString = strConnectionString
        End Sub

        ''' <summary>
        ''' Sends every value field as an input parameter of one stored procedure. It returns True
        ''' only when ExecuteNonQuery completes without throwing.
        ''' </summary>
        Public Overrides Function Insert() As Boolean
            Dim cmd As New SqlCommand
            cmd.CommandText = "spfm_KonsinyasiBackDT_Insert"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = _mainConnection
            Try
                ' The Char parameters carry fixed sizes: 10 here, 20 for NoTerima and 8 for
                ' expired. SqlClient cuts longer input strings down to the declared size, so an
                ' 11-character nokembali would reach the procedure as its first 10 characters.
                cmd.Parameters.Add(New SqlParameter("@snokembali", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nokembali))
                cmd.Parameters.Add(New SqlParameter("@sNoTerima", SqlDbType.Char, 20, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noterima))
                ' The GUID is passed exactly as set. No new counter is generated here, so the
                ' caller must assign Counter before inserting a new row.
                cmd.Parameters.Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))
                cmd.Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdbarang))
                cmd.Parameters.Add(New SqlParameter("@ssatuan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _satuan))
                cmd.Parameters.Add(New SqlParameter("@fqtyback", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtyBack))
                cmd.Parameters.Add(New SqlParameter("@ffaktor", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _faktor))
                cmd.Parameters.Add(New SqlParameter("@curharga", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _harga))
                ' Expired is sent as an 8-character Char value and is not parsed or checked in
                ' this class.
                cmd.Parameters.Add(New SqlParameter("@sexpired", SqlDbType.Char, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _expired))
                cmd.Parameters.Add(New SqlParameter("@fdiskonpc", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _diskonpc))
                cmd.Parameters.Add(New SqlParameter("@curdiskonrp", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _diskonrp))

                ' The connection must be closed when the method is called. If it is already open,
                ' Open throws, the exception is published, and the method returns False.
                _mainConnection.Open()
                cmd.ExecuteNonQuery()
                ' The Finally block runs before this value reaches the caller, so the connection
                ' is already closed by the time True is returned.
                Return True
            Catch ex As Exception
                ' After publishing, control falls out of the Try block without a Return, so the
                ' Boolean function gives its default value, False. The exception is not rethrown.
                Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Sends the same eleven parameters as Insert, but to the update procedure, so which row is
        ''' changed is decided by the procedure from the key values sent.
        ''' </summary>
        Public Overrides Function Update() As Boolean
            Dim cmd As New SqlCommand
            cmd.CommandText = "spfm_KonsinyasiBackDT_Update"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = _mainConnection
            Try
                ' The 0 passed as isNullable converts implicitly to False. This matches the
                ' explicit False used in Insert, so the first five parameters behave the same in
                ' both methods.
                cmd.Parameters.Add(New SqlParameter("@snokembali", SqlDbType.Char, 10, ParameterDirection.Input, 0, 0, 0, "", DataRowVersion.Proposed, _nokembali))
                cmd.Parameters.Add(New SqlParameter("@sNoTerima", SqlDbType.Char, 20, ParameterDirection.Input, 0, 0, 0, "", DataRowVersion.Proposed, _noterima))
                cmd.Parameters.Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, 0, 0, 0, "", DataRowVersion.Proposed, _counter))
                cmd.Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, 0, 0, 0, "", DataRowVersion.Proposed, _kdbarang))
                cmd.Parameters.Add(New SqlParameter("@ssatuan", SqlDbType.Char, 10, ParameterDirection.Input, 0, 0, 0, "", DataRowVersion.Proposed, _satuan))
                cmd.Parameters.Add(New SqlParameter("@fqtyback", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtyBack))
                cmd.Parameters.Add(New SqlParameter("@ffaktor", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _faktor))
                cmd.Parameters.Add(New SqlParameter("@curharga", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _harga))
                cmd.Parameters.Add(New SqlParameter("@sexpired", SqlDbType.Char, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _expired))
                cmd.Parameters.Add(New SqlParameter("@fdiskonpc", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _diskonpc))
                cmd.Parameters.Add(New SqlParameter("@curdiskonrp", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _diskonrp))

                _mainConnection.Open()
                cmd.ExecuteNonQuery()
                Return True
            Catch ex As Exception
                Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Sends only the three identifying strings, the counter and _qtytf. Quantities, prices and
        ''' discounts held in the other fields are left out of this call.
        ''' </summary>
        Public Function UpdateQtyTF() As Boolean
            Dim cmd As New SqlCommand
            cmd.CommandText = "spfm_KonsinyasiBackDT_UpdateQty"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = _mainConnection
            Try
                cmd.Parameters.Add(New SqlParameter("@snokembali", SqlDbType.Char, 10, ParameterDirection.Input, 0, 0, 0, "", DataRowVersion.Proposed, _nokembali))
                cmd.Parameters.Add(New SqlParameter("@sNoTerima", SqlDbType.Char, 20, ParameterDirection.Input, 0, 0, 0, "", DataRowVersion.Proposed, _noterima))
                cmd.Parameters.Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, 0, 0, 0, "", DataRowVersion.Proposed, _counter))
                cmd.Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, 0, 0, 0, "", DataRowVersion.Proposed, _kdbarang))
                cmd.Parameters.Add(New SqlParameter("@fqtytf", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtytf))

                _mainConnection.Open()
                cmd.ExecuteNonQuery()
                Return True
            Catch ex As Exception
                Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Identifies the row by nokembali plus counter. Both must hold the values of the target
        ''' row before the call, for example from a prior SelectOne.
        ''' </summary>
        Public Overrides Function Delete() As Boolean
            Dim cmd As New SqlCommand
            cmd.CommandText = "spfm_KonsinyasiBackDT_Delete"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = _mainConnection
            Try
                cmd.Parameters.Add(New SqlParameter("@snokembali", SqlDbType.Char, 10, ParameterDirection.Input, 0, 0, 0, "", DataRowVersion.Proposed, _nokembali))
                cmd.Parameters.Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, 0, 0, 0, "", DataRowVersion.Proposed, _counter))
                _mainConnection.Open()
                cmd.ExecuteNonQuery()
                Return True
            Catch ex As Exception
                Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Passes only the return number, so the procedure receives no counter to narrow the delete
        ''' to a single row.
        ''' </summary>
        Public Function DeleteBynokembali() As Boolean
            Dim cmd As New SqlCommand
            cmd.CommandText = "spfm_KonsinyasiBackDT_DeleteBynokembali"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = _mainConnection
            Try
                cmd.Parameters.Add(New SqlParameter("@snokembali", SqlDbType.Char, 10, ParameterDirection.Input, 0, 0, 0, "", DataRowVersion.Proposed, _nokembali))

                _mainConnection.Open()
                cmd.ExecuteNonQuery()
                Return True
            Catch ex As Exception
                Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' The recStatus argument is not used in the body, so the call behaves the same for any
        ''' value. The returned table is named fm_dtterima, as it is in every select method of this
        ''' class.
        ''' </summary>
        Public Function SelectBynokembali(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
            Dim cmd As New SqlCommand
            cmd.CommandText = "spfm_KonsinyasiBackDT_SelectBynokembali"
            cmd.CommandType = CommandType.StoredProcedure
            Dim dt As New DataTable("fm_dtterima")
            ' The adapter is built around cmd before the connection is assigned. This works
            ' because the adapter keeps a reference to the command, not a copy of its connection.
            Dim da As New SqlDataAdapter(cmd)
            cmd.Connection = _mainConnection
            Try
                cmd.Parameters.Add(New SqlParameter("@snokembali", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nokembali))
                _mainConnection.Open()
                ' Fill leaves a connection that was already open in the open state. That is why
                ' the Finally block closes it explicitly rather than relying on Fill.
                da.Fill(dt)
                ' The DataTable holds its rows in memory, so it stays usable after the command,
                ' the adapter and the connection are released in Finally. On failure the function
                ' returns Nothing instead.
                Return dt
            Catch ex As Exception
                Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
                da.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Sends both nokembali and kdbarang, so both fields must be set before the call. The
        ''' results cover rows that match the pair, not only the item code.
        ''' </summary>
        Public Function SelectByKdBarang() As DataTable
            Dim cmd As New SqlCommand
            cmd.CommandText = "spfm_KonsinyasiBackDT_SelectByKdBarang"
            cmd.CommandType = CommandType.StoredProcedure
            Dim dt As New DataTable("fm_dtterima")
            Dim da As New SqlDataAdapter(cmd)
            cmd.Connection = _mainConnection
            Try
                cmd.Parameters.Add(New SqlParameter("@snokembali", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nokembali))
                cmd.Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, 0, 0, 0, "", DataRowVersion.Proposed, _kdbarang))
                _mainConnection.Open()
                da.Fill(dt)
                Return dt
            Catch ex As Exception
                Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
                da.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Uses only the KdSupplier field, which has no other use in this class. It must be set
        ''' through its property before the call.
        ''' </summary>
        Public Function SelectBySupp() As DataTable
            Dim cmd As New SqlCommand
            cmd.CommandText = "spfm_KonsinyasiBackDT_SelectBySupp"
            cmd.CommandType = CommandType.StoredProcedure
            Dim dt As New DataTable("fm_dtterima")
            Dim da As New SqlDataAdapter(cmd)
            cmd.Connection = _mainConnection
            Try
                cmd.Parameters.Add(New SqlParameter("@skdsupplier", SqlDbType.Char, 10, ParameterDirection.Input, 0, 0, 0, "", DataRowVersion.Proposed, _kdsupplier))
                _mainConnection.Open()
                da.Fill(dt)
                Return dt
            Catch ex As Exception
                Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
                da.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Takes no parameters and reads none of the fields, so it can be called on a freshly
        ''' constructed instance once the connection is configured.
        ''' </summary>
        Public Overrides Function SelectAll() As DataTable
            Dim cmd As New SqlCommand
            cmd.CommandText = "spfm_KonsinyasiBackDT_SelectAll"
            cmd.CommandType = CommandType.StoredProcedure
            Dim dt As New DataTable("fm_dtterima")
            Dim da As New SqlDataAdapter(cmd)
            cmd.Connection = _mainConnection
            Try
                _mainConnection.Open()
                da.Fill(dt)
                Return dt
            Catch ex As Exception
                Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
                da.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Loads the row of the current nokembali and Counter into the fields. Returns the table,
        ''' empty when no row matches, or Nothing when an error was published.
        ''' </summary>
        Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
            ' The key parameters are built from the current field values. Set nokembali and
            ' Counter first, or the lookup uses whatever key is already held in the fields.
            Dim table As DataTable = ExecuteTable("spfm_KonsinyasiBackDT_SelectOne", _
                New SqlParameter("@snokembali", SqlDbType.Char, 10, ParameterDirection.Input, 0, 0, 0, "", DataRowVersion.Proposed, _nokembali), _
                New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, 0, 0, 0, "", DataRowVersion.Proposed, _counter))
            ' Both checks are needed: the table is Nothing after a failure and empty when nothing
            ' matched. In both cases the fields keep their previous values.
            If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                With table.Rows(0)
                    ' Each column is copied only when it is not DBNull. For example, if the row
                    ' has harga = DBNull and faktor = 12, then _faktor becomes 12 while _harga
                    ' keeps whatever value it held before.
                    If Not IsDBNull(.Item("nokembali")) Then _nokembali = CStr(.Item("nokembali"))
                    If Not IsDBNull(.Item("NoTerima")) Then _noterima = CStr(.Item("NoTerima"))
                    ' The boxed value is unboxed to Guid and then widened implicitly to SqlGuid. A
                    ' counter column of any other type would make CType throw, which is not caught
                    ' here.
                    If Not IsDBNull(.Item("counter")) Then _counter = CType(.Item("counter"), Guid)
                    If Not IsDBNull(.Item("kdbarang")) Then _kdbarang = CStr(.Item("kdbarang"))
                    If Not IsDBNull(.Item("satuan")) Then _satuan = CStr(.Item("satuan"))
                    ' CDbl and CDec convert the column values, which then widen implicitly to
                    ' SqlDouble and SqlMoney. There is no rounding beyond what SqlMoney's four
                    ' decimal places impose.
                    If Not IsDBNull(.Item("qtyback")) Then _qtyBack = CDbl(.Item("qtyback"))
                    If Not IsDBNull(.Item("faktor")) Then _faktor = CDbl(.Item("faktor"))
                    If Not IsDBNull(.Item("harga")) Then _harga = CDec(.Item("harga"))
                    If Not IsDBNull(.Item("expired")) Then _expired = CStr(.Item("expired"))
                    If Not IsDBNull(.Item("diskonpc")) Then _diskonpc = CDbl(.Item("diskonpc"))
                    If Not IsDBNull(.Item("diskonrp")) Then _diskonrp = CDec(.Item("diskonrp"))
                End With
            End If
            Return table
        End Function

        ''' <summary>
        ''' This and the other value setters reject SqlString.Null and similar nulls with
        ''' ArgumentOutOfRangeException. A null can therefore reach a field only through its default
        ''' value, or through Counter, which has no such check.
        ''' </summary>
        Public Property nokembali() As SqlString
            Get
                Return _nokembali
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("nokembali", "nokembali can't be NULL")
                End If
                _nokembali = Value
            End Set
        End Property

        Public Property NoTerima() As SqlString
            Get
                Return _noterima
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("NoTerima", "NoTerima can't be NULL")
                End If
                _noterima = Value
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

        Public Property KdSupplier() As SqlString
            Get
                Return _kdsupplier
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdSupplier", "KdSupplier can't be NULL")
                End If
                _kdsupplier = Value
            End Set
        End Property

        Public Property QtyBack() As SqlDouble
            Get
                Return _qtyBack
            End Get
            Set(ByVal Value As SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("QtyBack", "QtyBack can't be NULL")
                End If
                _qtyBack = Value
            End Set
        End Property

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

        Public Property Faktor() As SqlDouble
            Get
                Return _faktor
            End Get
            Set(ByVal Value As SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Faktor", "Faktor can't be NULL")
                End If
                _faktor = Value
            End Set
        End Property
        Public Property Harga() As SqlMoney
            Get
                Return _harga
            End Get
            Set(ByVal Value As SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Harga", "Harga can't be NULL")
                End If
                _harga = Value
            End Set
        End Property

        Public Property Expired() As SqlString
            Get
                Return _expired
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Expired", "Expired can't be NULL")
                End If
                _expired = Value
            End Set
        End Property

        Public Property Diskonpc() As SqlDouble
            Get
                Return _diskonpc
            End Get
            Set(ByVal Value As SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Diskonpc", "Diskonpc can't be NULL")
                End If
                _diskonpc = Value
            End Set
        End Property

        Public Property Diskonrp() As SqlMoney
            Get
                Return _diskonrp
            End Get
            Set(ByVal Value As SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Diskonrp", "Diskonrp can't be NULL")
                End If
                _diskonrp = Value
            End Set
        End Property
        ''' <summary>
        ''' Saves the consignment lines in <paramref name="rows"/> as lines of return
        ''' <paramref name="nokembali"/>, dated <paramref name="tgl"/>, all in one transaction.
        ''' </summary>
        Public Function InsertPengembalianBarangKonsinyasi(ByVal rows As DataTable, ByVal tgl As Date, ByVal user As String, ByVal nokembali As String) As Boolean
            ' Each SqlParameter here is built from a name and a value only, so SqlClient infers
            ' its type from the .NET value: NVarChar for the two strings and DateTime for tgl. The
            ' result of the base method is returned unchanged.
            Return ExecuteEachRow("spfm_KonsinyasiBackDT_InsertPengembalianBarangKonsinyasi", rows, New SqlParameter("@nokembali", nokembali), New SqlParameter("@lupdate1", tgl), New SqlParameter("@updater", user))
        End Function

    End Class
End Namespace
