' Reads and writes single detail rows through the spfm_ReturCashDT_* stored procedures, with the
' row's columns held in SqlTypes fields that callers fill through the properties. Insert, Update,
' Delete, DeleteByNoRetur and SelectByNoRetur each build a command on the inherited
' _mainConnection, open it, run the procedure and close it in Finally, so the fields must hold the
' right values before the call. Single-row operations are keyed by noRetur plus Counter, while the
' ByNoRetur methods touch every row sharing one noRetur. SelectOne copies a fetched row back into
' the fields. Exceptions are published rather than rethrown, so a failure shows up as False or
' Nothing instead of an exception.
Namespace BussinessRules

''' <summary>
''' Persistence goes through BRInteractionBase, which supplies _mainConnection, ConnectionString,
''' ExecuteTable and ExecuteEachRow. The overridden Insert, Update, Delete and SelectOne fill the
''' base class's contract for this table.
''' </summary>
Public Class returPembCashDT
    Inherits BRInteractionBase

#Region "Class Member Declarations"
    ''' <summary>
    ''' SqlTypes fields start as their default structure value, which is SQL Null. A field never
    ''' assigned is therefore sent to the procedure as NULL.
    ''' </summary>
    Private _noretur, _kdbarang, _nmbarang, _satuan As SqlTypes.SqlString
    Private _nobatch, _cnote, _usrinsert, _usrupdate As SqlTypes.SqlString
    ''' <summary>
    ''' noRetur and this Guid form the row key. Delete, Update and SelectOne send both values.
    ''' </summary>
    Private _counter As SqlTypes.SqlGuid
    Private _qty, _faktor, _diskon As SqlTypes.SqlDouble
    Private _harga As SqlTypes.SqlMoney
    ''' <summary>
    ''' tglinsert and tglupdate are only reachable through their properties. No method here sends
    ''' them to the database or loads them from it.
    ''' </summary>
    Private _expired, _tglinsert, _tglupdate As SqlTypes.SqlDateTime
    Private _ganti, _nonmaster As SqlTypes.SqlBoolean

#End Region

    ''' <summary>
    ''' Leaves ConnectionString unset, so a connection string must be supplied through the base
    ''' class before any database call.
    ''' </summary>
    Sub New()

    End Sub

    ''' <summary>
    ''' Passes the string straight to the inherited ConnectionString, which the base class is
    ''' expected to use for _mainConnection.
    ''' </summary>
    Sub New(ByVal strConnectionString As String)
        MyBase.ConnectionString = strConnectionString
    End Sub

    ''' <summary>
    ''' Returns True once ExecuteNonQuery finishes without an exception. On any exception it
    ''' publishes the error and falls out of the Try without a Return, so Visual Basic yields the
    ''' Boolean default, False.
    ''' </summary>
    Public Overrides Function Insert() As Boolean
        Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
        cmdToExecute.CommandText = "spfm_ReturCashDT_Insert"

        cmdToExecute.CommandType = CommandType.StoredProcedure

        ' The command runs on the instance's shared connection rather than its own, so concurrent
        ' calls on one instance would contend for the same connection.
        cmdToExecute.Connection = _mainConnection
        Try

            ' The arguments after the type are size, direction, nullable flag, precision, scale,
            ' source column, row version and value. Only name, type, size and value matter for a
            ' plain input parameter like this.
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@snoretur", SqlDbType.Char, 10, ParameterDirection.Input, _
            False, 0, 0, "", DataRowVersion.Proposed, _noretur))
            ' Counter's setter accepts Null, so @guidcounter can be sent as NULL when Counter was
            ' never assigned.
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, _
         False, 0, 0, "", DataRowVersion.Proposed, _counter))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, _
            False, 0, 0, "", DataRowVersion.Proposed, _kdbarang))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@snmbarang", SqlDbType.VarChar, 50, ParameterDirection.Input, _
            False, 0, 0, "", DataRowVersion.Proposed, _nmbarang))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@ssatuan", SqlDbType.Char, 10, ParameterDirection.Input, _
            False, 0, 0, "", DataRowVersion.Proposed, _satuan))
            ' Float parameters carry precision 38 here. For a float value, the stored number is
            ' what reaches the procedure.
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@fqty", SqlDbType.Float, 8, ParameterDirection.Input, _
           False, 38, 0, "", DataRowVersion.Proposed, _qty))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@ffaktor", SqlDbType.Float, 8, ParameterDirection.Input, _
            False, 38, 0, "", DataRowVersion.Proposed, _faktor))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@fdiskon", SqlDbType.Float, 8, ParameterDirection.Input, _
         False, 38, 0, "", DataRowVersion.Proposed, _diskon))
            ' Money is sent with precision 19 and scale 4, so a Harga of 12.5 goes to the
            ' procedure as 12.5000.
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@curharga", SqlDbType.Money, 8, ParameterDirection.Input, _
            False, 19, 4, "", DataRowVersion.Proposed, _harga))
            ' Expired is the only date sent. The tglInsert and tglUpdate values are not passed to
            ' the procedure.
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sexpired", SqlDbType.DateTime, 8, ParameterDirection.Input, _
            False, 23, 3, "", DataRowVersion.Proposed, _expired))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@snobatch", SqlDbType.Char, 20, ParameterDirection.Input, _
            False, 0, 0, "", DataRowVersion.Proposed, _nobatch))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@bganti", SqlDbType.Bit, 1, ParameterDirection.Input, _
            False, 1, 0, "", DataRowVersion.Proposed, _ganti))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@scnote", SqlDbType.Char, 10, ParameterDirection.Input, _
          False, 0, 0, "", DataRowVersion.Proposed, _cnote))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@bnonmaster", SqlDbType.Bit, 1, ParameterDirection.Input, _
            False, 1, 0, "", DataRowVersion.Proposed, _nonmaster))
            ' Insert is the only method that sends @susrinsert. Update sends only @susrupdate.
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@susrinsert", SqlDbType.Char, 10, ParameterDirection.Input, _
 False, 0, 0, "", DataRowVersion.Proposed, _usrinsert))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@susrupdate", SqlDbType.Char, 10, ParameterDirection.Input, _
          False, 0, 0, "", DataRowVersion.Proposed, _usrupdate))

            ' Open sits inside the Try, so a failure to open is also published, and the Finally
            ' still calls Close.
            _mainConnection.Open()
            cmdToExecute.ExecuteNonQuery()
            ' The affected-row count is discarded, so True means only that no exception was
            ' raised.
            Return True

        Catch ex As Exception

            ' The exception is handed to the common publisher instead of being rethrown, so
            ' callers must check the Boolean result.
            Common.ExceptionManager.Publish(ex)

        Finally

            ' Close runs after the Return value is fixed, so the connection is closed on both the
            ' success and failure paths before control leaves the method.
            _mainConnection.Close()
            cmdToExecute.Dispose()

        End Try

    End Function

    Public Overrides Function Update() As Boolean
        Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
        cmdToExecute.CommandText = "spfm_ReturCashDT_Update"

        cmdToExecute.CommandType = CommandType.StoredProcedure

        cmdToExecute.Connection = _mainConnection
        Try

            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@snoretur", SqlDbType.Char, 10, ParameterDirection.Input, _
            False, 0, 0, "", DataRowVersion.Proposed, _noretur))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, _
         False, 0, 0, "", DataRowVersion.Proposed, _counter))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, _
            False, 0, 0, "", DataRowVersion.Proposed, _kdbarang))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@snmbarang", SqlDbType.VarChar, 50, ParameterDirection.Input, _
            False, 0, 0, "", DataRowVersion.Proposed, _nmbarang))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@ssatuan", SqlDbType.Char, 10, ParameterDirection.Input, _
            False, 0, 0, "", DataRowVersion.Proposed, _satuan))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@fqty", SqlDbType.Float, 8, ParameterDirection.Input, _
           False, 38, 0, "", DataRowVersion.Proposed, _qty))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@ffaktor", SqlDbType.Float, 8, ParameterDirection.Input, _
            False, 38, 0, "", DataRowVersion.Proposed, _faktor))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@fdiskon", SqlDbType.Float, 8, ParameterDirection.Input, _
         False, 38, 0, "", DataRowVersion.Proposed, _diskon))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@curharga", SqlDbType.Money, 8, ParameterDirection.Input, _
            False, 19, 4, "", DataRowVersion.Proposed, _harga))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sexpired", SqlDbType.DateTime, 8, ParameterDirection.Input, _
            False, 23, 3, "", DataRowVersion.Proposed, _expired))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@snobatch", SqlDbType.Char, 20, ParameterDirection.Input, _
            False, 0, 0, "", DataRowVersion.Proposed, _nobatch))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@bganti", SqlDbType.Bit, 1, ParameterDirection.Input, _
            False, 1, 0, "", DataRowVersion.Proposed, _ganti))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@scnote", SqlDbType.Char, 10, ParameterDirection.Input, _
          False, 0, 0, "", DataRowVersion.Proposed, _cnote))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@bnonmaster", SqlDbType.Bit, 1, ParameterDirection.Input, _
            False, 1, 0, "", DataRowVersion.Proposed, _nonmaster))
            ' Only the updating user is passed, so whoever inserted the row is left as the
            ' procedure keeps it.
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@susrupdate", SqlDbType.Char, 10, ParameterDirection.Input, _
          False, 0, 0, "", DataRowVersion.Proposed, _usrupdate))

            _mainConnection.Open()
            cmdToExecute.ExecuteNonQuery()
            Return True

        Catch ex As Exception

            Common.ExceptionManager.Publish(ex)

        Finally

            _mainConnection.Close()
            cmdToExecute.Dispose()

        End Try

    End Function

    ''' <summary>
    ''' Needs only the noRetur and Counter key fields set, and ignores every other field. It returns
    ''' True even when no row matched.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
        cmdToExecute.CommandText = "spfm_ReturCashDT_Delete"

        cmdToExecute.CommandType = CommandType.StoredProcedure

        cmdToExecute.Connection = _mainConnection
        Try

            ' Both key parameters are read from the fields at this moment, so set noRetur and
            ' Counter before calling.
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@snoretur", SqlDbType.Char, 10, ParameterDirection.Input, _
            False, 0, 0, "", DataRowVersion.Proposed, _noretur))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, _
         False, 0, 0, "", DataRowVersion.Proposed, _counter))

            _mainConnection.Open()
            cmdToExecute.ExecuteNonQuery()
            Return True

        Catch ex As Exception

            Common.ExceptionManager.Publish(ex)

        Finally

            _mainConnection.Close()
            cmdToExecute.Dispose()

        End Try

    End Function

    ''' <summary>
    ''' Loads the row of the current noRetur and Counter into the fields. Returns the table, empty
    ''' when no row matches, or Nothing when an error was published.
    ''' </summary>
    Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        ' The same key pair used by Update and Delete selects the row. ExecuteTable takes the
        ' procedure name and its parameters directly, so no command or connection handling appears
        ' in this method.
        Dim table As DataTable = ExecuteTable("spfm_ReturCashDT_SelectOne", _
            New SqlClient.SqlParameter("@snoretur", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noretur), _
            New SqlClient.SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))
        ' The guard lets an empty table or Nothing pass through untouched, leaving every field as
        ' it was before the call.
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            With table.Rows(0)
                ' Each column is copied only when it is not DBNull, so a NULL column keeps the
                ' field's earlier value. For example, if Qty was set to 5 and the row's qty is
                ' NULL, Qty still reads 5 afterwards.
                If Not IsDBNull(.Item("noretur")) Then _noretur = CStr(.Item("noretur"))
                ' The Guid, Double, Decimal, Date and Boolean conversions rely on the SqlTypes
                ' structures converting implicitly from those CLR types. Assigning the fields
                ' directly also skips the property setters' Null checks.
                If Not IsDBNull(.Item("counter")) Then _counter = CType(.Item("counter"), Guid)
                If Not IsDBNull(.Item("kdbarang")) Then _kdbarang = CStr(.Item("kdbarang"))
                If Not IsDBNull(.Item("nmbarang")) Then _nmbarang = CStr(.Item("nmbarang"))
                If Not IsDBNull(.Item("satuan")) Then _satuan = CStr(.Item("satuan"))
                If Not IsDBNull(.Item("qty")) Then _qty = CDbl(.Item("qty"))
                If Not IsDBNull(.Item("faktor")) Then _faktor = CDbl(.Item("faktor"))
                If Not IsDBNull(.Item("diskon")) Then _diskon = CDbl(.Item("diskon"))
                If Not IsDBNull(.Item("harga")) Then _harga = CDec(.Item("harga"))
                If Not IsDBNull(.Item("expired")) Then _expired = CDate(.Item("expired"))
                If Not IsDBNull(.Item("nobatch")) Then _nobatch = CStr(.Item("nobatch"))
                If Not IsDBNull(.Item("ganti")) Then _ganti = CBool(.Item("ganti"))
                If Not IsDBNull(.Item("cnote")) Then _cnote = CStr(.Item("cnote"))
                If Not IsDBNull(.Item("nonmaster")) Then _nonmaster = CBool(.Item("nonmaster"))
                If Not IsDBNull(.Item("usrinsert")) Then _usrinsert = CStr(.Item("usrinsert"))
                ' tglinsert and tglupdate are not read here, so the tglInsert and tglUpdate
                ' properties keep whatever the caller set.
                If Not IsDBNull(.Item("usrupdate")) Then _usrupdate = CStr(.Item("usrupdate"))
            End With
        End If
        ' The table is returned after the fields are filled, so callers can use either the fields
        ' or the raw row.
        Return table
    End Function

    ''' <summary>
    ''' Removes every row with the current noRetur in a single procedure call, whatever their
    ''' Counter values. Like the other writes, it returns False only when an exception was
    ''' published.
    ''' </summary>
    Public Function DeleteByNoRetur() As Boolean
        Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
        cmdToExecute.CommandText = "spfm_ReturCashDT_DeleteByNoRetur"

        cmdToExecute.CommandType = CommandType.StoredProcedure

        cmdToExecute.Connection = _mainConnection
        Try

            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@snoretur", SqlDbType.Char, 10, ParameterDirection.Input, _
            False, 0, 0, "", DataRowVersion.Proposed, _noretur))

            _mainConnection.Open()
            cmdToExecute.ExecuteNonQuery()
            Return True

        Catch ex As Exception

            Common.ExceptionManager.Publish(ex)

        Finally

            _mainConnection.Close()
            cmdToExecute.Dispose()

        End Try

    End Function

    ''' <summary>
    ''' Returns all rows for the current noRetur. On an exception it publishes the error and returns
    ''' Nothing rather than an empty table.
    ''' </summary>
    Public Function SelectByNoRetur() As DataTable
        Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
        cmdToExecute.CommandText = "spfm_ReturCashDT_SelectByNoRetur"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        ' The table is named fm_dtreturcash, so code that puts it in a DataSet or looks it up by
        ' name depends on this string.
        Dim result As DataTable = New DataTable("fm_dtreturcash")
        ' The adapter wraps the same command, so the parameter added below is the one Fill uses.
        Dim da As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(cmdToExecute)
        cmdToExecute.Connection = _mainConnection
        Try
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@snoretur", SqlDbType.Char, 10, ParameterDirection.Input, _
            False, 0, 0, "", DataRowVersion.Proposed, _noretur))

            _mainConnection.Open()
            ' The connection is already open here, so Fill leaves it open, and the Finally block
            ' is what closes it.
            da.Fill(result)
            ' With no rows, the empty but named table is returned, not Nothing.
            Return result
        Catch ex As Exception
            ' After publishing, control leaves the Try without a Return, so the function yields
            ' Nothing.
            Common.ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
            da.Dispose()
        End Try
    End Function


        ''' <summary>
        ''' Saves the cash-purchase lines in <paramref name="rows"/> as lines of return
        ''' <paramref name="noretur"/>, all in one transaction.
        ''' </summary>
        Public Function InsertSalinPembelian(ByVal rows As DataTable, ByVal tgl As Date, ByVal user As String, ByVal noretur As String) As Boolean
            ' The three fixed values go to every row's call as @noretur, @lupdate1 and @usrinsert.
            ' How each row's own values reach the procedure depends on ExecuteEachRow. This method
            ' does not use the instance's fields, so noRetur need not be set beforehand.
            Return ExecuteEachRow("spfm_ReturCashDT_InsertSalinPembelian", rows, New SqlClient.SqlParameter("@noretur", noretur), New SqlClient.SqlParameter("@lupdate1", tgl), New SqlClient.SqlParameter("@usrinsert", user))
        End Function

#Region "Class Property Declarations"
    ''' <summary>
    ''' Like most setters below, this one throws ArgumentOutOfRangeException for a Null value, so a
    ''' field can be cleared back to Null only through SelectOne's untouched path or a new instance.
    ''' </summary>
    Public Property noRetur() As SqlTypes.SqlString
        Get
            Return _noretur
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("noRetur", "noRetur can't be NULL")
            Else
                _noretur = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other properties, Counter accepts SqlGuid.Null without complaint. That null then
    ''' reaches the key parameters of Insert, Update, Delete and SelectOne.
    ''' </summary>
    Public Property Counter() As SqlTypes.SqlGuid
        Get
            Return _counter
        End Get
        Set(ByVal Value As SqlTypes.SqlGuid)
            _counter = Value
        End Set
    End Property
    Public Property kdBarang() As SqlTypes.SqlString
        Get
            Return _kdbarang
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("kdBarang", "kdBarang can't be NULL")
            Else
                _kdbarang = Value
            End If
        End Set
    End Property
    Public Property nmBarang() As SqlTypes.SqlString
        Get
            Return _nmbarang
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("nmBarang", "nmBarang can't be NULL")
            Else
                _nmbarang = Value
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
    Public Property Qty() As SqlTypes.SqlDouble
        Get
            Return _qty
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Qty", "Qty can't be NULL")
            Else
                _qty = Value
            End If
        End Set
    End Property
    Public Property Faktor() As SqlTypes.SqlDouble
        Get
            Return _faktor
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Faktor", "Faktor can't be NULL")
            Else
                _faktor = Value
            End If
        End Set
    End Property
    Public Property Harga() As SqlTypes.SqlMoney
        Get
            Return _harga
        End Get
        Set(ByVal Value As SqlTypes.SqlMoney)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Harga", "Harga can't be NULL")
            Else
                _harga = Value
            End If
        End Set
    End Property
    Public Property Diskon() As SqlTypes.SqlDouble
        Get
            Return _diskon
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Diskon", "Diskon can't be NULL")
            Else
                _diskon = Value
            End If
        End Set
    End Property
    Public Property Expired() As SqlTypes.SqlDateTime
        Get
            Return _expired
        End Get
        Set(ByVal Value As SqlTypes.SqlDateTime)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Expired", "Expired can't be NULL")
            Else
                _expired = Value
            End If
        End Set
    End Property
 
    Public Property noBatch() As SqlTypes.SqlString
        Get
            Return _nobatch
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("noBatch", "noBatch can't be NULL")
            Else
                _nobatch = Value
            End If
        End Set
    End Property
    Public Property Ganti() As SqlTypes.SqlBoolean
        Get
            Return _ganti
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Ganti", "Ganti can't be NULL")
            Else
                _ganti = Value
            End If
        End Set
    End Property
    Public Property CNote() As SqlTypes.SqlString
        Get
            Return _cnote
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("CNote", "CNote can't be NULL")
            Else
                _cnote = Value
            End If
        End Set
    End Property
    Public Property nonMaster() As SqlTypes.SqlBoolean
        Get
            Return _nonmaster
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("nonMaster", "nonMaster can't be NULL")
            Else
                _nonmaster = Value
            End If
        End Set
    End Property
 
    ''' <summary>
    ''' Only Insert sends usrInsert, so setting it before an Update has no effect on the database.
    ''' </summary>
    Public Property usrInsert() As SqlTypes.SqlString
        Get
            Return _usrinsert
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("usrInsert", "usrInsert can't be NULL")
            Else
                _usrinsert = Value
            End If
        End Set
    End Property
    Public Property usrUpdate() As SqlTypes.SqlString
        Get
            Return _usrupdate
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("usrUpdate", "usrUpdate can't be NULL")
            Else
                _usrupdate = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' The value is stored only on this object. No procedure call in this class sends or reads
    ''' tglInsert, and the same holds for tglUpdate.
    ''' </summary>
    Public Property tglInsert() As SqlTypes.SqlDateTime
        Get
            Return _tglinsert
        End Get
        Set(ByVal Value As SqlTypes.SqlDateTime)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("tglInsert", "tglInsert can't be NULL")
            Else
                _tglinsert = Value
            End If
        End Set
    End Property
    Public Property tglUpdate() As SqlTypes.SqlDateTime
        Get
            Return _tglupdate
        End Get
        Set(ByVal Value As SqlTypes.SqlDateTime)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("tglUpdate", "tglUpdate can't be NULL")
            Else
                _tglupdate = Value
            End If
        End Set
    End Property

#End Region

End Class

End Namespace
