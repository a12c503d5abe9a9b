' Maps one purchase-return detail row between the SqlTypes fields below and a set of stored
' procedures on the inherited _mainConnection. Callers fill the fields through the properties,
' then call Insert, Update, UpdateForUbahStatus or one of the deletes, each of which copies the
' current field values into parameters at the moment of the call. SelectOne goes the other way and
' loads a matching row back into the same fields. NoRetur, Counter, KdBarang and NoBatch together
' form the key used by Delete and SelectOne, while DeleteByNoRetur and SelectByNoRetur use NoRetur
' alone. The write methods report failure by returning False after publishing, and the list
' queries do so by returning Nothing.
#Region "Referenced namespaces"

Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.Common
Imports DRAVANIX.Common.BusinessRuleInteraction
Imports DRAVANIX.SystemFrameWork

#End Region

Namespace BussinessRules
''' <summary>
''' Holds one detail line of a purchase return in SqlTypes fields and passes them to stored
''' procedures. Every call opens and closes the inherited _mainConnection itself, and errors are
''' published through ExceptionManager; only the two lookups below also rethrow them.
''' </summary>
Public Class returPembDT
    Inherits BRInteractionBase

#Region "Class Member Declarations"
    ''' <summary>
    ''' A field that is never assigned keeps the SqlTypes default, which is null, so Insert and
    ''' Update send it as DBNull. No property setter can put null back once a value is set.
    ''' </summary>
    Private _noretur, _kdbarang, _satuan, _nobatch, _cnote, _expired As SqlTypes.SqlString
    ''' <summary>
    ''' This is part of the four-field key shared by Delete, SelectOne and UpdateForUbahStatus. Its
    ''' property is the only one that accepts a null value.
    ''' </summary>
    Private _counter As SqlTypes.SqlGuid
    ''' <summary>
    ''' _QtySudahDiganti is neither sent by Insert or Update nor loaded by SelectOne.
    ''' </summary>
    Private _qty, _QtySudahDiganti, _faktor, _diskonpc, _diskonpc2 As SqlTypes.SqlDouble
    ''' <summary>
    ''' Money fields go out as SqlDbType.Money with precision 19 and scale 4. SelectOne fills them
    ''' through CDec.
    ''' </summary>
    Private _harga, _diskonrp, _diskonrp2 As SqlTypes.SqlMoney
    ''' <summary>
    ''' This goes out as a bit parameter in Insert, Update and UpdateForUbahStatus.
    ''' </summary>
    Private _ganti As SqlTypes.SqlBoolean

#End Region

    ''' <summary>
    ''' No field is set here, so every field starts at its null default until a property or
    ''' SelectOne assigns it.
    ''' </summary>
    Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' The parameterless base constructor runs implicitly before the inherited ConnectionString is
    ''' assigned, so whatever setup it does happens first.
    ''' </summary>
    Sub New(ByVal strConnectionString As String)
        ConnectionString = strConnectionString
    End Sub

    ''' <summary>
    ''' Sends all fifteen detail columns except QtySudahDiganti as typed input parameters, read from
    ''' the fields at call time. Returns True once ExecuteNonQuery finishes, without checking how
    ''' many rows were affected.
    ''' </summary>
    Public Overrides Function Insert() As Boolean
        Dim cmdToExecute As SqlCommand = New SqlCommand

        cmdToExecute.CommandText = "spfm_ReturPembDT_Insert"

        ' Mark the Command as a SPROC
        cmdToExecute.CommandType = CommandType.StoredProcedure

        ' Associate the Connection with the Command
        cmdToExecute.Connection = _mainConnection
        ' Attach the Parameters for the Command
        Try

            ' The full constructor declares type and size instead of inferring them. The SqlTypes
            ' value is passed as it stands, so a null field reaches the procedure as NULL.
            cmdToExecute.Parameters.Add(New SqlParameter("@snoretur", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noretur))
            cmdToExecute.Parameters.Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))
            cmdToExecute.Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdbarang))
            cmdToExecute.Parameters.Add(New SqlParameter("@ssatuan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _satuan))
            cmdToExecute.Parameters.Add(New SqlParameter("@fqty", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qty))
            cmdToExecute.Parameters.Add(New SqlParameter("@ffaktor", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _faktor))
            cmdToExecute.Parameters.Add(New SqlParameter("@fdiskonpc", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _diskonpc))
            cmdToExecute.Parameters.Add(New SqlParameter("@curdiskonrp", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _diskonrp))
            cmdToExecute.Parameters.Add(New SqlParameter("@fdiskonpc2", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _diskonpc2))
            cmdToExecute.Parameters.Add(New SqlParameter("@curdiskonrp2", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _diskonrp2))
            cmdToExecute.Parameters.Add(New SqlParameter("@curharga", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _harga))
            cmdToExecute.Parameters.Add(New SqlParameter("@sexpired", SqlDbType.Char, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _expired))
            cmdToExecute.Parameters.Add(New SqlParameter("@snobatch", SqlDbType.Char, 20, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobatch))
            cmdToExecute.Parameters.Add(New SqlParameter("@bganti", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _ganti))
            cmdToExecute.Parameters.Add(New SqlParameter("@scnote", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _cnote))

            ' The connection is opened only after every parameter is attached, so an error while
            ' building parameters never leaves it open. Close in Finally runs on both paths.
            _mainConnection.Open()
            cmdToExecute.ExecuteNonQuery()

            Return True
        Catch ex As Exception
            ' No Return follows, so the function falls through to its default False and the
            ' exception does not reach the caller, who must check the result.
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' The parameter list mirrors Insert in order, names and types. How the procedure finds the row
    ''' to change is decided inside the procedure, not here. Errors end in False, as in Insert.
    ''' </summary>
    Public Overrides Function Update() As Boolean
        Dim cmdToExecute As SqlCommand = New SqlCommand

        cmdToExecute.CommandText = "spfm_ReturPembDT_Update"

        ' Mark the Command as a SPROC
        cmdToExecute.CommandType = CommandType.StoredProcedure

        ' Associate the Connection with the Command
        cmdToExecute.Connection = _mainConnection

        ' Attach the Parameters for the Command
        Try
            cmdToExecute.Parameters.Add(New SqlParameter("@snoretur", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noretur))
            cmdToExecute.Parameters.Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))
            cmdToExecute.Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdbarang))
            cmdToExecute.Parameters.Add(New SqlParameter("@ssatuan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _satuan))
            cmdToExecute.Parameters.Add(New SqlParameter("@fqty", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qty))
            cmdToExecute.Parameters.Add(New SqlParameter("@ffaktor", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _faktor))
            cmdToExecute.Parameters.Add(New SqlParameter("@fdiskonpc", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _diskonpc))
            cmdToExecute.Parameters.Add(New SqlParameter("@curdiskonrp", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _diskonrp))
            cmdToExecute.Parameters.Add(New SqlParameter("@fdiskonpc2", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _diskonpc2))
            cmdToExecute.Parameters.Add(New SqlParameter("@curdiskonrp2", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _diskonrp2))
            cmdToExecute.Parameters.Add(New SqlParameter("@curharga", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _harga))
            cmdToExecute.Parameters.Add(New SqlParameter("@sexpired", SqlDbType.Char, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _expired))
            cmdToExecute.Parameters.Add(New SqlParameter("@snobatch", SqlDbType.Char, 20, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobatch))
            cmdToExecute.Parameters.Add(New SqlParameter("@bganti", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _ganti))
            cmdToExecute.Parameters.Add(New SqlParameter("@scnote", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _cnote))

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
    ''' Sends seven fields: the four key fields plus Ganti, CNote and QtySudahDiganti. This is the
    ''' only call that sends QtySudahDiganti, and it leaves price, quantity and discount fields out.
    ''' </summary>
    Public Function UpdateForUbahStatus() As Boolean
        Dim cmdToExecute As SqlCommand = New SqlCommand

        cmdToExecute.CommandText = "spfm_ReturPembDT_UpdateForUbahStatus"

        ' Mark the Command as a SPROC
        cmdToExecute.CommandType = CommandType.StoredProcedure

        ' Associate the Connection with the Command
        cmdToExecute.Connection = _mainConnection

        ' Attach the Parameters for the Command
        Try
            ' The name-and-value constructor lets SqlDbType and size be inferred from each
            ' SqlTypes value rather than declared as in Insert. A null field is still sent as
            ' NULL.
            cmdToExecute.Parameters.Add(New SqlParameter("@snoretur", _noretur))
            cmdToExecute.Parameters.Add(New SqlParameter("@guidcounter", _counter))
            cmdToExecute.Parameters.Add(New SqlParameter("@bganti", _ganti))
            cmdToExecute.Parameters.Add(New SqlParameter("@scnote", _cnote))
            cmdToExecute.Parameters.Add(New SqlParameter("@skdbarang", _kdbarang))
            cmdToExecute.Parameters.Add(New SqlParameter("@snobatch", _nobatch))
            cmdToExecute.Parameters.Add(New SqlParameter("@QtySudahDiganti", _QtySudahDiganti))

            _mainConnection.Open()
            cmdToExecute.ExecuteNonQuery()

            Return True
        Catch ex As Exception
            ' The failure is published and the method returns its default False, matching Insert
            ' and Update.
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' True only when the procedure returns at least one row for CNote. No rows leave the default
    ''' False. A published error is rethrown to the caller.
    ''' </summary>
    Public Function IsNoCNoteExistInRetur() As Boolean
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_ReturPembDT_SelectForCNote"

        ' Mark the Command as a SPROC
        cmdToExecute.CommandType = CommandType.StoredProcedure

        ' Execute the command
        Dim dt As New DataTable("fm_dtreturpemb")
        ' The adapter wraps this same command object, so the connection assigned two steps later
        ' is the one Fill uses.
        Dim adapter As New SqlDataAdapter(cmdToExecute)

        ' Associate the Connection with the Command
        cmdToExecute.Connection = _mainConnection

        Try
            ' Attach the Parameters for the SPROC

            cmdToExecute.Parameters.Add(New SqlParameter("@sNoCNote", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _cnote))

            ' Execute the query
            _mainConnection.Open()
            ' Because the connection is already open, Fill leaves it open, and the Finally block
            ' is what closes it.
            adapter.Fill(dt)

            If dt.Rows.Count > 0 Then
                IsNoCNoteExistInRetur = True
                ' Exit Try leaves the block with Finally still running, and the function returns
                ' the True just assigned.
                Exit Try
            End If
        Catch ex As Exception
            ' Some error occured. Publish the exception
            ExceptionManager.Publish(ex)
            Throw
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
            adapter.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Identifies the line by the four key fields, the same set SelectOne filters on; other fields
    ''' are not sent. Returns False after publishing an error.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        Dim cmdToExecute As SqlCommand = New SqlCommand

        cmdToExecute.CommandText = "spfm_ReturPembDT_Delete"

        ' Mark the Command as a SPROC
        cmdToExecute.CommandType = CommandType.StoredProcedure

        ' Associate the Connection with the Command
        cmdToExecute.Connection = _mainConnection

        ' Attach the Parameters for the Command
        Try

            cmdToExecute.Parameters.Add(New SqlParameter("@snoretur", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noretur))
            cmdToExecute.Parameters.Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))
            cmdToExecute.Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdbarang))
            cmdToExecute.Parameters.Add(New SqlParameter("@snobatch", SqlDbType.Char, 20, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobatch))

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
    ''' Sends only NoRetur, so the rows affected are whichever ones the procedure matches on that
    ''' number alone, regardless of Counter, KdBarang or NoBatch.
    ''' </summary>
    Public Function DeleteByNoRetur() As Boolean
        Dim cmdToExecute As SqlCommand = New SqlCommand

        cmdToExecute.CommandText = "spfm_ReturPembDT_DeleteByNoRetur"

        ' Mark the Command as a SPROC
        cmdToExecute.CommandType = CommandType.StoredProcedure

        ' Associate the Connection with the Command
        cmdToExecute.Connection = _mainConnection

        ' Attach the Parameters for the Command
        Try

            cmdToExecute.Parameters.Add(New SqlParameter("@snoretur", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noretur))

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
    ''' Returns the rows the procedure gives for the current NoRetur in a table named
    ''' fm_dtreturpemb. On error the exception is published and the function returns Nothing, so
    ''' callers must test for that before reading Rows.
    ''' </summary>
    Public Function SelectByNoRetur(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_ReturPembDT_SelectByNoRetur"

        ' Mark the Command as a SPROC
        cmdToExecute.CommandType = CommandType.StoredProcedure

        ' Execute the command
        Dim dt As New DataTable("fm_dtreturpemb")
        Dim adapter As New SqlDataAdapter(cmdToExecute)

        ' Associate the Connection with the Command
        cmdToExecute.Connection = _mainConnection

        Try
            ' Attach the Parameters for the SPROC

            cmdToExecute.Parameters.Add(New SqlParameter("@snoretur", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noretur))

            ' Execute the query
            _mainConnection.Open()
            ' Fill also builds the table's columns from the result set, so the schema follows
            ' whatever the procedure returns.
            adapter.Fill(dt)

            Return dt
        Catch ex As Exception
            ' Some error occured. Publish the exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
            adapter.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' _kdbarang here is the argument and hides the field of the same name, so the KdBarang
    ''' property has no effect on this call. The result is the first column of the first row, or 0.0
    ''' when no row comes back. A published error is rethrown to the caller.
    ''' </summary>
    Public Function SelectQtyRetur(ByVal _nominta As String, ByVal _kdbarang As String, Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As Double
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_SelectForQtyRetur"

        ' Mark the Command as a SPROC
        cmdToExecute.CommandType = CommandType.StoredProcedure

        ' Execute the command
        Dim dt As New DataTable("fm_dtreturpemb")
        Dim adapter As New SqlDataAdapter(cmdToExecute)

        ' Associate the Connection with the Command
        cmdToExecute.Connection = _mainConnection

        Try
            ' Attach the Parameters for the SPROC
            cmdToExecute.Parameters.Add("@nominta", _nominta)
            ' Parameters.Add with a name and an Object value infers the SQL type from the String.
            ' Neither value comes from this object's fields.
            cmdToExecute.Parameters.Add("@kdbarang", _kdbarang)

            ' Execute the query
            _mainConnection.Open()
            adapter.Fill(dt)

            If dt.Rows.Count > 0 Then
                ' Conversion of the cell is left to ProcessNull.GetDouble. Any further rows or
                ' columns the procedure returns are ignored.
                SelectQtyRetur = ProcessNull.GetDouble(dt.Rows(0)(0))
            Else
                SelectQtyRetur = 0.0
            End If

        Catch ex As Exception
            ' Some error occured. Publish the exception
            ExceptionManager.Publish(ex)
            Throw
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
            adapter.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Takes no parameters, so no field needs to be set first. Returns Nothing after publishing an
    ''' error, like SelectByNoRetur.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand
        cmdToExecute.CommandText = "spfm_ReturPembDT_SelectAll"

        ' Mark the Command as a SPROC
        cmdToExecute.CommandType = CommandType.StoredProcedure

        ' Execute the command
        Dim dt As New DataTable("fm_dtreturpemb")
        Dim adapter As New SqlDataAdapter(cmdToExecute)

        ' Associate the Connection with the Command
        cmdToExecute.Connection = _mainConnection

        Try
            ' Execute the query
            _mainConnection.Open()
            adapter.Fill(dt)

            Return dt
        Catch ex As Exception
            ' Some error occured. Publish the exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
            adapter.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Loads the row of the current NoRetur, Counter, KdBarang and NoBatch into the fields. Returns
    ''' the table, empty when no row matches, or Nothing when an error was published.
    ''' </summary>
    Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        ' The four key parameters are typed as in Delete and take their values from the fields
        ' before the call, so the assignments below cannot change what was queried.
        Dim table As DataTable = ExecuteTable("spfm_ReturPembDT_SelectOne", _
            New SqlParameter("@snoretur", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noretur), _
            New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter), _
            New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdbarang), _
            New SqlParameter("@snobatch", SqlDbType.Char, 20, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobatch))
        ' An empty or missing table leaves every field untouched, so values from earlier calls or
        ' property sets remain in place.
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            With table.Rows(0)
                ' A column is copied only when it is not DBNull, so a NULL column keeps the
                ' previous field value instead of clearing it. Values go straight into the fields,
                ' bypassing the setters, through implicit conversion from String, Guid, Double,
                ' Decimal and Boolean to the matching SqlTypes.
                If Not IsDBNull(.Item("noretur")) Then _noretur = CStr(.Item("noretur"))
                ' The counter column is cast to Guid with CType, so it must come back as a
                ' uniqueidentifier. Any other type makes the cast throw, and nothing in this
                ' method catches it.
                If Not IsDBNull(.Item("counter")) Then _counter = CType(.Item("counter"), Guid)
                If Not IsDBNull(.Item("kdbarang")) Then _kdbarang = CStr(.Item("kdbarang"))
                If Not IsDBNull(.Item("satuan")) Then _satuan = CStr(.Item("satuan"))
                If Not IsDBNull(.Item("qty")) Then _qty = CDbl(.Item("qty"))
                If Not IsDBNull(.Item("faktor")) Then _faktor = CDbl(.Item("faktor"))
                If Not IsDBNull(.Item("diskonpc")) Then _diskonpc = CDbl(.Item("diskonpc"))
                ' CDec turns the money column into Decimal before it becomes a SqlMoney. diskonrp2
                ' and harga follow the same path.
                If Not IsDBNull(.Item("diskonrp")) Then _diskonrp = CDec(.Item("diskonrp"))
                If Not IsDBNull(.Item("diskonpc2")) Then _diskonpc2 = CDbl(.Item("diskonpc2"))
                If Not IsDBNull(.Item("diskonrp2")) Then _diskonrp2 = CDec(.Item("diskonrp2"))
                If Not IsDBNull(.Item("harga")) Then _harga = CDec(.Item("harga"))
                If Not IsDBNull(.Item("expired")) Then _expired = CStr(.Item("expired"))
                If Not IsDBNull(.Item("nobatch")) Then _nobatch = CStr(.Item("nobatch"))
                If Not IsDBNull(.Item("ganti")) Then _ganti = CBool(.Item("ganti"))
                ' QtySudahDiganti is not among the loaded columns, so it keeps whatever value was
                ' last assigned.
                If Not IsDBNull(.Item("cnote")) Then _cnote = CStr(.Item("cnote"))
            End With
        End If
        Return table
    End Function

    ''' <summary>
    ''' The setter rejects null with ArgumentOutOfRangeException. Every property except Counter does
    ''' the same, so a null can reach the database only through a field that was never assigned.
    ''' </summary>
    Public Property NoRetur() As SqlTypes.SqlString
        Get
            Return _noretur
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("NoRetur", "NoRetur can't be NULL")
            Else
                _noretur = Value
            End If
        End Set
    End Property
    Public Property Counter() As SqlTypes.SqlGuid
        Get
            Return _counter
        End Get
        Set(ByVal Value As SqlTypes.SqlGuid)
            _counter = Value
        End Set
    End Property
    ''' <summary>
    ''' Every call reads the field afresh, so changing KdBarang after SelectOne changes the key that
    ''' Delete and UpdateForUbahStatus send.
    ''' </summary>
    Public Property KdBarang() As SqlTypes.SqlString
        Get
            Return _kdbarang
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("KdBarang", "KdBarang can't be NULL")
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
    Public Property Diskonpc() As SqlTypes.SqlDouble
        Get
            Return _diskonpc
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("diskonpc", "diskonpc can't be NULL")
            Else
                _diskonpc = Value
            End If
        End Set
    End Property
    Public Property Diskonrp() As SqlTypes.SqlMoney
        Get
            Return _diskonrp
        End Get
        Set(ByVal Value As SqlTypes.SqlMoney)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Diskonrp", "Diskonrp can't be NULL")
            Else
                _diskonrp = Value
            End If
        End Set
    End Property
    Public Property Diskonpc2() As SqlTypes.SqlDouble
        Get
            Return _diskonpc2
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("diskonpc2", "diskonpc2 can't be NULL")
            Else
                _diskonpc2 = Value
            End If
        End Set
    End Property
    Public Property Diskonrp2() As SqlTypes.SqlMoney
        Get
            Return _diskonrp2
        End Get
        Set(ByVal Value As SqlTypes.SqlMoney)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Diskonrp2", "Diskonrp2 can't be NULL")
            Else
                _diskonrp2 = Value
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
    ''' <summary>
    ''' Insert and Update send this string as a Char parameter of size 8, shorter than the other
    ''' text columns.
    ''' </summary>
    Public Property Expired() As SqlTypes.SqlString
        Get
            Return _expired
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Expired", "Expired can't be NULL")
            Else
                _expired = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Among the text key fields, this is the only one sent with size 20; NoRetur and KdBarang use
    ''' 10.
    ''' </summary>
    Public Property NoBatch() As SqlTypes.SqlString
        Get
            Return _nobatch
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("NoBatch", "NoBatch can't be NULL")
            Else
                _nobatch = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' UpdateForUbahStatus can send a new Ganti value without resending quantity, price or discount
    ''' fields.
    ''' </summary>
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
    ''' <summary>
    ''' This is also the only input of IsNoCNoteExistInRetur, so it must be set before that lookup,
    ''' or the lookup sends NULL.
    ''' </summary>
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

    ''' <summary>
    ''' A value set here has an effect only through UpdateForUbahStatus.
    ''' </summary>
    Public Property QtySudahDiganti() As SqlTypes.SqlDouble
        Get
            Return _QtySudahDiganti
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("QtySudahDiganti", "QtySudahDiganti can't be NULL")
            Else
                _QtySudahDiganti = Value
            End If
        End Set
    End Property

End Class
End Namespace
