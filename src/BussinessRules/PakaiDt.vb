' Reads and writes detail rows of a usage document through SQL Server stored procedures, with each
' row held in this object's private fields. A caller sets the properties first, then calls Insert,
' Update, Delete, DeleteByNoPakai or one of the select methods. Those methods copy the fields into
' SqlParameters, open the inherited _mainConnection, run the procedure and close the connection
' again in Finally, so no connection stays open between calls. Failures are passed to
' Exceptionmanager.Publish instead of being rethrown, so callers see only the return value: False
' for the Boolean methods and Nothing for the DataTable methods.
Imports DRAVANIX.Common

Namespace BussinessRules
''' <summary>
''' Holds one detail row. Its fields are sent to the stored procedures as typed SqlTypes values, so
''' a value that was never set reaches the procedure as a SQL null rather than as a .NET default.
''' </summary>
Public Class PakaiDt
    Inherits BRInteractionBase

#Region "Properties"
    ''' <summary>
    ''' Each field starts as the Null value of its SqlTypes structure until its property or
    ''' HitungHargaPemakaian assigns it.
    ''' </summary>
    Private _nopakai As SqlTypes.SqlString
    Private _kdlokasi As SqlTypes.SqlString
    Private _kdbarang As SqlTypes.SqlString
    Private _satuan As SqlTypes.SqlString
    Private _updater As SqlTypes.SqlString
    ''' <summary>
    ''' The row's unique identifier. Update and Delete pass it together with _nopakai to pick one
    ''' row, while Insert never sends it.
    ''' </summary>
    Private _counter As SqlTypes.SqlGuid
    Private _qtypakai As SqlTypes.SqlDouble
    Private _faktor As SqlTypes.SqlDouble
    Private _harga As SqlTypes.SqlMoney
    Private _expired As SqlTypes.SqlDateTime
    Private _lupdate1 As SqlTypes.SqlDateTime
    Private _posting As SqlTypes.SqlBoolean

#End Region

#Region "Constructors"
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Passes the string to the inherited ConnectionString property. The parameterless constructor
    ''' leaves that step to the caller.
    ''' </summary>
    Public Sub New(ByVal strConnectionString As String)
        ConnectionString = strConnectionString
    End Sub

#End Region

#Region "Methods"
    ''' <summary>
    ''' Adds one row from the current field values and returns True once ExecuteNonQuery completes.
    ''' On an exception it returns False, because the Catch block ends without a Return.
    ''' </summary>
    Public Overrides Function Insert() As Boolean
        Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
        cmdToExecute.CommandText = "spfm_PemakaianDT_Insert"
        cmdToExecute.CommandType = CommandType.StoredProcedure

        ' The command is bound to the shared connection held by the base class, so this object
        ' must not run two of these methods at the same time.
        cmdToExecute.Connection = _mainConnection

        Try
            ' Char parameters carry fixed sizes: 10 for the document number, item, unit and
            ' updater, and 5 for the location code. They must stay in step with the procedure's
            ' declared parameters.
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@snopakai", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nopakai))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdbarang))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@ssatuan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _satuan))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@ffaktor", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _faktor))
            ' Money uses precision 19 and scale 4, so a price such as 12500.5 is sent as
            ' 12500.5000.
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@curharga", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _harga))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@fqtypakai", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtypakai))
            ' Marked nullable because Expired is the one property that accepts a null value.
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@daexpired", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, _expired))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _lupdate1))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))

            ' The connection is opened inside Try, so an Open failure is also caught and
            ' published. Close in Finally then runs on a connection that was never opened.
            _mainConnection.Open()
            cmdToExecute.ExecuteNonQuery()

            Return True

        Catch ex As Exception
            ' The exception is logged and swallowed. The function then returns False, so callers
            ' must check the result.
            Exceptionmanager.Publish(ex)

        Finally
            ' Close runs on every path, including after the Return on success, so the shared
            ' connection is released before the next call.
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try

    End Function

    Public Overrides Function Update() As Boolean
        Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand

        cmdToExecute.CommandText = "spfm_PemakaianDT_Update"
        cmdToExecute.CommandType = CommandType.StoredProcedure

        cmdToExecute.Connection = _mainconnection

        Try
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@snopakai", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nopakai))
            ' Sent second, right after the document number, so the procedure receives the row's
            ' identifier along with the key.
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdbarang))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@ssatuan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _satuan))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@ffaktor", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _faktor))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@curharga", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _harga))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@fqtypakai", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtypakai))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@daexpired", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, _expired))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _lupdate1))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))

            _mainConnection.Open()
            cmdToExecute.ExecuteNonQuery()

            Return True

        Catch ex As Exception
            Exceptionmanager.Publish(ex)

        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Sends only the document number and row identifier. Both NoPakai and Counter must be set
    ''' before the call.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
        cmdToExecute.CommandText = "spfm_PemakaianDT_Delete"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute.Connection = _mainConnection

        Try
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@snopakai", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nopakai))
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))

            _mainConnection.Open()
            cmdToExecute.ExecuteNonQuery()

            Return True

        Catch ex As Exception
            Exceptionmanager.Publish(ex)

        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Passes only the document number without a counter, so the procedure gets no row identifier,
    ''' unlike Delete. Returns False if an exception is published.
    ''' </summary>
    Public Function DeleteByNoPakai() As Boolean
        Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
        cmdToExecute.CommandText = "spfm_PemakaianDT_DeleteByNoPakai"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute.Connection = _mainConnection

        Try
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@snopakai", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nopakai))

            _mainConnection.Open()
            cmdToExecute.ExecuteNonQuery()

            Return True

        Catch ex As Exception
            Exceptionmanager.Publish(ex)

        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Returns the rows for the current NoPakai, or Nothing if an exception is published. The
    ''' recStatus argument does not take part in the query.
    ''' </summary>
    Public Function SelectByNoPakai(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand

        cmdToExecute.CommandText = "spfm_Pemakaian_SelectByNoPakai"
        cmdToExecute.CommandType = CommandType.StoredProcedure

        ' The result table is named fm_dtpakai, the same name SelectAll uses, so either result can
        ' be handled alike.
        Dim retValue As DataTable = New DataTable("fm_dtpakai")

        ' The adapter wraps the command before its connection is set. This works because Fill runs
        ' only after the connection has been assigned.
        Dim adapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(cmdToExecute)

        cmdToExecute.Connection = _mainConnection

        Try
            cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@snopakai", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nopakai))
            _mainConnection.Open()
            ' Fill runs on a connection that is already open and leaves it open, which is why
            ' Close in Finally is still needed.
            adapter.Fill(retValue)

            Return retValue

        Catch ex As Exception
            Exceptionmanager.Publish(ex)

        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
            adapter.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Runs the procedure without parameters, so no field needs to be set first. Returns Nothing if
    ''' an exception is published.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable
        Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
        cmdToExecute.CommandText = "spfm_PemakaianDT_SelectAll"
        cmdToExecute.CommandType = CommandType.StoredProcedure

        Dim retValue As DataTable = New DataTable("fm_dtpakai")

        Dim adapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(cmdToExecute)

        cmdToExecute.Connection = _mainConnection

        Try
            _mainConnection.Open()
            adapter.Fill(retValue)

            Return retValue

        Catch ex As Exception
            Exceptionmanager.Publish(ex)

        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
            adapter.Dispose()
        End Try
    End Function

#End Region

    ''' <summary>
    ''' The usage price of <paramref name="qty"/> of item <paramref name="kdBarang"/>; the first
    ''' row fills Harga.
    ''' </summary>
    Public Function HitungHargaPemakaian(ByVal kdBarang As String, ByVal qty As Double) As DataTable
        ' ExecuteTable comes from the base class and receives untyped parameters, so SqlClient
        ' infers their types from the String and Double arguments.
        Dim table As DataTable = ExecuteTable("spfm_PemakaianDT_HitungHargaPemakaian", New SqlClient.SqlParameter("@skdbarang", kdBarang), New SqlClient.SqlParameter("@fqty", qty))
        ' Only row 0 is read, and the value is written straight to _harga, bypassing the Harga
        ' setter's null check. With a null table or zero rows, _harga keeps its earlier value. For
        ' example, three returned rows still set the price from the first row only.
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then _harga = ProcessNull.GetDecimal(table.Rows(0)("harga"))
        Return table
    End Function

#Region "Implementation"

    ''' <summary>
    ''' Most setters throw ArgumentOutOfRangeException on a null value, so a field can be made null
    ''' only by leaving it unset. Counter, Posting and Expired accept null.
    ''' </summary>
    Public Property NoPakai() As SqlTypes.SqlString
        Get
            Return _nopakai
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull = True Then
                Throw New ArgumentOutOfRangeException("NoPakai", "NoPakai can't be NULL")
            Else
                _nopakai = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Accepts any value, including null, because Insert never sends it. Update and Delete still
    ''' need a real identifier here.
    ''' </summary>
    Public Property Counter() As SqlTypes.SqlGuid
        Get
            Return _counter
        End Get
        Set(ByVal Value As SqlTypes.SqlGuid)
            _counter = Value
        End Set
    End Property

    Public Property KdLokasi() As SqlTypes.SqlString
        Get
            Return _kdlokasi
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull = True Then
                Throw New ArgumentOutOfRangeException("KdLokasi", "KdLokasi can't be NULL")
            Else
                _kdlokasi = Value
            End If
        End Set
    End Property

    Public Property Kdbarang() As SqlTypes.SqlString
        Get
            Return _kdbarang
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull = True Then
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
            If Value.IsNull = True Then
                Throw New ArgumentOutOfRangeException("Satuan", "Satuan can't be NULL")
            Else
                _satuan = Value
            End If
        End Set
    End Property

    Public Property Faktor() As SqlTypes.SqlDouble
        Get
            Return _faktor
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            If Value.IsNull = True Then
                Throw New ArgumentOutOfRangeException("Faktor", "Faktor can't be NULL")
            Else
                _faktor = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' A price assigned here can later be replaced by HitungHargaPemakaian, whichever of the two
    ''' runs last.
    ''' </summary>
    Public Property Harga() As SqlTypes.SqlMoney
        Get
            Return _harga
        End Get
        Set(ByVal Value As SqlTypes.SqlMoney)
            If Value.IsNull = True Then
                Throw New ArgumentOutOfRangeException("Harga", "Harga can't be NULL")
            Else
                _harga = Value
            End If
        End Set
    End Property

    Public Property QtyPakai() As SqlTypes.SqlDouble
        Get
            Return _qtypakai
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            If Value.IsNull = True Then
                Throw New ArgumentOutOfRangeException("QtyPakai", "QtyPakai can't be NULL")
            Else
                _qtypakai = Value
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

    Public Property Expired() As SqlTypes.SqlDateTime
        Get
            Return _expired
        End Get
        Set(ByVal Value As SqlTypes.SqlDateTime)
            _expired = Value
        End Set
    End Property

    Public Property Lupdate1() As SqlTypes.SqlDateTime
        Get
            Return _lupdate1
        End Get
        Set(ByVal Value As SqlTypes.SqlDateTime)
            If Value.IsNull = True Then
                Throw New ArgumentOutOfRangeException("Lupdate1", "Lupdate1 can't be NULL")
            Else
                _lupdate1 = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Sent as a 10-character Char parameter on Insert and Update.
    ''' </summary>
    Public Property Updater() As SqlTypes.SqlString
        Get
            Return _updater
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull = True Then
                Throw New ArgumentOutOfRangeException("Updater", "Updater can't be NULL")
            Else
                _updater = Value
            End If
        End Set
    End Property
#End Region

End Class
End Namespace
