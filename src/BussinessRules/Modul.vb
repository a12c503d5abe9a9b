' Two record classes, pasienri and pasienrj, each keep one row's values in private SqlString and
' SqlDateTime fields and move them to and from SQL Server through stored procedures. Callers fill
' the fields through properties whose setters reject SQL NULL, then call Insert, Update or Delete.
' Each of those builds a SqlCommand over the inherited _mainConnection, opens it, runs the
' procedure and closes it in Finally. SelectOne works in the other direction: it runs a procedure
' keyed on the current key fields through the inherited ExecuteTable helper and copies the first
' returned row back into the fields. pasienri is keyed by nocm alone, while pasienrj adds tahun
' for its delete and single-row lookup, and failures are passed to ExceptionManager.Publish rather
' than thrown to the caller.
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.Common

Namespace BussinessRules
''' <summary>
''' Holds one record as fields that each call reads at the moment it runs. Set nocm before Delete or
''' SelectOne, and set every field before Insert or Update.
''' </summary>
Public Class pasienri
    Inherits BRInteractionBase

    ''' <summary>
    ''' Key value sent to every procedure except SelectAll; SelectOne also overwrites it with the
    ''' value read back from the returned row.
    ''' </summary>
    Private _nocm As SqlString
    ''' <summary>
    ''' Both go out as Char parameters of size 20 in Insert and Update.
    ''' </summary>
    Private _nama, _marga As SqlString

    ''' <summary>
    ''' Sent with size 1, so only one character of this value reaches the procedure.
    ''' </summary>
    Private _kdseks As SqlString

    ''' <summary>
    ''' Sent as a DateTime parameter; SelectOne fills it through CDate and the implicit conversion
    ''' from Date to SqlDateTime.
    ''' </summary>
    Private _tgllahir As SqlDateTime
    Private _alamat As SqlString
    Private _notelp As SqlString

    ''' <summary>
    ''' Assigns no connection string, so database calls depend on whatever the inherited
    ''' _mainConnection already holds.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Only stores the string in the inherited ConnectionString property; no connection object is
    ''' created in this class.
    ''' </summary>
    Public Sub New(ByVal strConnectionString As String)
        ConnectionString = strConnectionString
    End Sub
    ''' <summary>
    ''' Sends all seven fields to spfm_pasienri_Insert and returns True once ExecuteNonQuery
    ''' completes without throwing. On any exception the error is published and the function ends
    ''' without a Return, so it yields Boolean's default False. The affected-row count is ignored,
    ''' so True shows only that nothing threw.
    ''' </summary>
    Public Overrides Function Insert() As Boolean
        Dim cmd As SqlCommand = New SqlCommand
        cmd.CommandText = "spfm_pasienri_Insert"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = _mainConnection
        Try
            ' Size caps what is transmitted: a 12-character nocm goes out as its first 9
            ' characters. Precision and scale are zero for Char parameters and are set only on the
            ' DateTime one.
            cmd.Parameters.Add(New SqlParameter("@nocm", SqlDbType.Char, 9, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, CType(_nocm, SqlString)))
            cmd.Parameters.Add(New SqlParameter("@nama", SqlDbType.Char, 20, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, CType(_nama, SqlString)))
            cmd.Parameters.Add(New SqlParameter("@marga", SqlDbType.Char, 20, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, CType(_marga, SqlString)))
            cmd.Parameters.Add(New SqlParameter("@kdseks", SqlDbType.Char, 1, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, CType(_kdseks, SqlString)))
            cmd.Parameters.Add(New SqlParameter("@tgllahir", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, CType(_tgllahir, SqlDateTime)))
            cmd.Parameters.Add(New SqlParameter("@alamat", SqlDbType.Char, 30, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, CType(_alamat, SqlString)))
            cmd.Parameters.Add(New SqlParameter("@notelp", SqlDbType.Char, 7, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, CType(_notelp, SqlString)))

            ' Open sits inside Try, so a failed open is also published and turned into a False
            ' result rather than escaping to the caller.
            _mainConnection.Open()
            cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            ' Closing in Finally runs after success and failure alike, so the next call on this
            ' object can Open again; calling Open on an already open connection would throw.
            _mainConnection.Close()
            cmd.Dispose()
        End Try
    End Function
	 
    ''' <summary>
    ''' Uses the same seven parameters as Insert but targets spfm_pasienri_Update; nocm is the only
    ''' key value this class holds. True and False mean the same as in Insert.
    ''' </summary>
    Public Overrides Function Update() As Boolean
        Dim cmd As SqlCommand = New SqlCommand
        cmd.CommandText = "spfm_pasienri_Update"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = _mainConnection
        Try
            cmd.Parameters.Add(New SqlParameter("@nocm", SqlDbType.Char, 9, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, CType(_nocm, SqlString)))
            cmd.Parameters.Add(New SqlParameter("@nama", SqlDbType.Char, 20, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, CType(_nama, SqlString)))
            cmd.Parameters.Add(New SqlParameter("@marga", SqlDbType.Char, 20, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, CType(_marga, SqlString)))
            cmd.Parameters.Add(New SqlParameter("@kdseks", SqlDbType.Char, 1, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, CType(_kdseks, SqlString)))
            cmd.Parameters.Add(New SqlParameter("@tgllahir", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, CType(_tgllahir, SqlDateTime)))
            cmd.Parameters.Add(New SqlParameter("@alamat", SqlDbType.Char, 30, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, CType(_alamat, SqlString)))
            cmd.Parameters.Add(New SqlParameter("@notelp", SqlDbType.Char, 7, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, CType(_notelp, SqlString)))

            _mainConnection.Open()
            cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmd.Dispose()
        End Try
    End Function
	 
    ''' <summary>
    ''' Sends only nocm, so the other fields can hold anything. True means no exception occurred,
    ''' not that a matching row existed.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        Dim cmd As SqlCommand = New SqlCommand
        cmd.CommandText = "spfm_pasienri_Delete"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = _mainConnection
        Try
            cmd.Parameters.Add(New SqlParameter("@nocm", SqlDbType.Char, 9, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, CType(_nocm, SqlString)))

            _mainConnection.Open()
            cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmd.Dispose() 
        End Try
    End Function 
    ''' <summary>
    ''' Returns every row from spfm_pasienri_SelectAll in a table named pasien_ri. Returns Nothing
    ''' after a published exception, because the Catch path has no Return. It reads and changes no
    ''' fields.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable
        Dim cmd As SqlCommand = New SqlCommand 
        cmd.CommandText = "spfm_pasienri_SelectAll"
        cmd.CommandType = CommandType.StoredProcedure

        Dim dt As DataTable = New DataTable("pasien_ri")
        Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmd)

        ' Assigning the connection after building the adapter still takes effect, because the
        ' adapter uses this same command object when Fill runs.
        cmd.Connection = _mainConnection
        Try
            ' Fill would open and close a closed connection on its own; opening it here means it
            ' stays open until Finally closes it.
            _mainConnection.Open()
            adapter.Fill(dt)
            Return dt
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmd.Dispose() 
            ' Disposing the adapter and command leaves dt filled for the caller.
            adapter.Dispose() 
        End Try
	End Function

    ''' <summary>
    ''' Loads the row of the current nocm into the fields. Returns the table, empty when no row
    ''' matches, or Nothing when an error was published.
    ''' </summary>
    Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        ' ExecuteTable is inherited and receives the procedure name and its parameters; nocm goes
        ' out as Char(9), the same as in Delete.
        Dim table As DataTable = ExecuteTable("spfm_pasienri_SelectOne", New SqlParameter("@nocm", SqlDbType.Char, 9, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, CType(_nocm, SqlString)))
        ' Only the first row is copied; any further rows stay in the returned table but leave the
        ' fields untouched.
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            With table.Rows(0)
                ' A DBNull column leaves its field unchanged, so a row whose alamat is NULL keeps
                ' the alamat the object already held instead of clearing it.
                If Not IsDBNull(.Item("nocm")) Then _nocm = CStr(.Item("nocm"))
                If Not IsDBNull(.Item("nama")) Then _nama = CStr(.Item("nama"))
                If Not IsDBNull(.Item("marga")) Then _marga = CStr(.Item("marga"))
                If Not IsDBNull(.Item("kdseks")) Then _kdseks = CStr(.Item("kdseks"))
                ' CDate yields a Date, which converts implicitly to SqlDateTime. These assignments
                ' write the fields directly and bypass the setters' NULL checks, which never
                ' matter here because DBNull values are skipped.
                If Not IsDBNull(.Item("tgllahir")) Then _tgllahir = CDate(.Item("tgllahir"))
                If Not IsDBNull(.Item("alamat")) Then _alamat = CStr(.Item("alamat"))
                If Not IsDBNull(.Item("notelp")) Then _notelp = CStr(.Item("notelp"))
            End With
        End If
        Return table
    End Function
	
    ''' <summary>
    ''' Every setter in this class follows one rule: a SQL NULL throws ArgumentOutOfRangeException
    ''' before the field is touched. A field can be changed afterwards but never set back to NULL
    ''' through its property.
    ''' </summary>
    Property nocm() As SqlString
        Get
            Return _nocm
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("nocm", "nocm can't be NULL")
            End If
            _nocm = Value
        End Set
    End Property

    Property nama() As SqlString
        Get
            Return _nama
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Nama", "Nama can't be NULL")
            End If
            _nama = Value

        End Set
    End Property	 
	

    Property marga() As SqlString
        Get
            Return _marga
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Marga", "Marga can't be NULL")
            End If
            _marga = Value

        End Set
    End Property

    Property kdseks() As SqlString
        Get
            Return _kdseks
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Kdseks", "Kdseks can't be NULL")
            End If
            _kdseks = Value

        End Set
    End Property
	 

    ''' <summary>
    ''' SqlDateTime itself limits the range to 1753–9999, so the only value this setter has to
    ''' reject is NULL.
    ''' </summary>
    Property tgllahir() As SqlDateTime
        Get
            Return _tgllahir
        End Get
        Set(ByVal Value As SqlDateTime)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Tgllahir", "Tgllahir can't be NULL")
            End If
            _tgllahir = Value

        End Set
    End Property

    Property alamat() As SqlString
        Get
            Return _alamat
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Alamat", "Alamat can't be NULL")
            End If
            _alamat = Value

        End Set
    End Property	 

    ''' <summary>
    ''' Sent as Char(7), so any characters past the seventh are cut off when Insert or Update runs.
    ''' </summary>
    Property notelp() As SqlString
        Get
            Return _notelp
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Notelp", "Notelp can't be NULL")
            End If
            _notelp = Value

        End Set
    End Property	

End Class 
End Namespace

Namespace BussinessRules
''' <summary>
''' Has the same structure as pasienri, plus tahun as a second key field sent as Char(4). tahun must
''' be set together with nocm before Delete or SelectOne.
''' </summary>
Public Class pasienrj
    Inherits BRInteractionBase

    Private _nocm As SqlString
    ''' <summary>
    ''' Second part of the key; Delete and SelectOne send it together with nocm, and Insert and
    ''' Update send it among the full set of values.
    ''' </summary>
    Private _tahun As SqlString
    Private _nama, _marga As SqlString

    Private _kdseks As SqlString

    Private _tgllahir As SqlDateTime
    Private _alamat As SqlString
    Private _notelp As SqlString

    Public Sub New()
    End Sub

    Public Sub New(ByVal strConnectionString As String)
        ConnectionString = strConnectionString
    End Sub
    ''' <summary>
    ''' Works like pasienri.Insert with tahun added as the second parameter. Returns True after
    ''' ExecuteNonQuery completes and False after a published exception.
    ''' </summary>
    Public Overrides Function Insert() As Boolean
        Dim cmd As SqlCommand = New SqlCommand
        cmd.CommandText = "spfm_pasienrj_Insert"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = _mainConnection
        Try
            cmd.Parameters.Add(New SqlParameter("@nocm", SqlDbType.Char, 9, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, CType(_nocm, SqlString)))
            ' Size 4 limits tahun to four characters; any longer value is cut before it reaches
            ' spfm_pasienrj_Insert.
            cmd.Parameters.Add(New SqlParameter("@tahun", SqlDbType.Char, 4, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, CType(_tahun, SqlString)))
            cmd.Parameters.Add(New SqlParameter("@nama", SqlDbType.Char, 20, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, CType(_nama, SqlString)))
            cmd.Parameters.Add(New SqlParameter("@marga", SqlDbType.Char, 20, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, CType(_marga, SqlString)))
            cmd.Parameters.Add(New SqlParameter("@kdseks", SqlDbType.Char, 1, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, CType(_kdseks, SqlString)))
            cmd.Parameters.Add(New SqlParameter("@tgllahir", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, CType(_tgllahir, SqlDateTime)))
            cmd.Parameters.Add(New SqlParameter("@alamat", SqlDbType.Char, 30, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, CType(_alamat, SqlString)))
            cmd.Parameters.Add(New SqlParameter("@notelp", SqlDbType.Char, 7, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, CType(_notelp, SqlString)))

            _mainConnection.Open()
            cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmd.Dispose()
        End Try
    End Function
	 
    ''' <summary>
    ''' Sends all eight values. As with Insert, an update that changes no rows still returns True.
    ''' </summary>
    Public Overrides Function Update() As Boolean
        Dim cmd As SqlCommand = New SqlCommand
        cmd.CommandText = "spfm_pasienrj_Update"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = _mainConnection
        Try
            cmd.Parameters.Add(New SqlParameter("@nocm", SqlDbType.Char, 9, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, CType(_nocm, SqlString)))
            cmd.Parameters.Add(New SqlParameter("@tahun", SqlDbType.Char, 4, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, CType(_tahun, SqlString)))
            cmd.Parameters.Add(New SqlParameter("@nama", SqlDbType.Char, 20, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, CType(_nama, SqlString)))
            cmd.Parameters.Add(New SqlParameter("@marga", SqlDbType.Char, 20, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, CType(_marga, SqlString)))
            cmd.Parameters.Add(New SqlParameter("@kdseks", SqlDbType.Char, 1, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, CType(_kdseks, SqlString)))
            cmd.Parameters.Add(New SqlParameter("@tgllahir", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, CType(_tgllahir, SqlDateTime)))
            cmd.Parameters.Add(New SqlParameter("@alamat", SqlDbType.Char, 30, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, CType(_alamat, SqlString)))
            cmd.Parameters.Add(New SqlParameter("@notelp", SqlDbType.Char, 7, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, CType(_notelp, SqlString)))

            _mainConnection.Open()
            cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmd.Dispose()
        End Try
    End Function
	 
    ''' <summary>
    ''' Unlike pasienri.Delete, this sends both nocm and tahun, so an outdated tahun targets a
    ''' different key even when nocm is correct.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        Dim cmd As SqlCommand = New SqlCommand
        cmd.CommandText = "spfm_pasienrj_Delete"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = _mainConnection
        Try
            cmd.Parameters.Add(New SqlParameter("@nocm", SqlDbType.Char, 9, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, CType(_nocm, SqlString)))
            cmd.Parameters.Add(New SqlParameter("@tahun", SqlDbType.Char, 4, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, CType(_tahun, SqlString)))

            _mainConnection.Open()
            cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmd.Dispose() 
        End Try
    End Function 
    ''' <summary>
    ''' Returns all rows in a table named pasien_rj, or Nothing after a published failure, so
    ''' callers must check for Nothing before reading Rows.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable
        Dim cmd As SqlCommand = New SqlCommand 
        cmd.CommandText = "spfm_pasienrj_SelectAll"
        cmd.CommandType = CommandType.StoredProcedure

        Dim dt As DataTable = New DataTable("pasien_rj")
        Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmd)

        cmd.Connection = _mainConnection
        Try
            _mainConnection.Open()
            adapter.Fill(dt)
            Return dt
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmd.Dispose() 
            adapter.Dispose() 
        End Try
	End Function

    ''' <summary>
    ''' Loads the row of the current nocm and tahun into the fields. Returns the table, empty when
    ''' no row matches, or Nothing when an error was published.
    ''' </summary>
    Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        ' Both key parameters are passed to ExecuteTable, and the procedure matches them by their
        ' names.
        Dim table As DataTable = ExecuteTable("spfm_pasienrj_SelectOne", _
            New SqlParameter("@nocm", SqlDbType.Char, 9, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, CType(_nocm, SqlString)), _
            New SqlParameter("@tahun", SqlDbType.Char, 4, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, CType(_tahun, SqlString)))
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            With table.Rows(0)
                If Not IsDBNull(.Item("nocm")) Then _nocm = CStr(.Item("nocm"))
                ' tahun is read back as well, so a successful lookup replaces both key fields with
                ' the row's values.
                If Not IsDBNull(.Item("tahun")) Then _tahun = CStr(.Item("tahun"))
                If Not IsDBNull(.Item("nama")) Then _nama = CStr(.Item("nama"))
                If Not IsDBNull(.Item("marga")) Then _marga = CStr(.Item("marga"))
                If Not IsDBNull(.Item("kdseks")) Then _kdseks = CStr(.Item("kdseks"))
                If Not IsDBNull(.Item("tgllahir")) Then _tgllahir = CDate(.Item("tgllahir"))
                If Not IsDBNull(.Item("alamat")) Then _alamat = CStr(.Item("alamat"))
                If Not IsDBNull(.Item("notelp")) Then _notelp = CStr(.Item("notelp"))
            End With
        End If
        Return table
    End Function
	
    ''' <summary>
    ''' Same setter rule as in pasienri: a NULL value throws and the previous value stays in place.
    ''' </summary>
    Property nocm() As SqlString
        Get
            Return _nocm
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("nocm", "nocm can't be NULL")
            End If
            _nocm = Value
        End Set
    End Property
    ''' <summary>
    ''' Rejects SQL NULL like the other setters, so a key half cannot be cleared once assigned.
    ''' </summary>
    Property tahun() As SqlString
        Get
            Return _tahun
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Tahun", "Tahun can't be NULL")
            End If
            _tahun = Value

        End Set
    End Property	 

    Property nama() As SqlString
        Get
            Return _nama
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Nama", "Nama can't be NULL")
            End If
            _nama = Value

        End Set
    End Property	 
	

    Property marga() As SqlString
        Get
            Return _marga
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Marga", "Marga can't be NULL")
            End If
            _marga = Value

        End Set
    End Property

    Property kdseks() As SqlString
        Get
            Return _kdseks
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Kdseks", "Kdseks can't be NULL")
            End If
            _kdseks = Value

        End Set
    End Property
	 

    ''' <summary>
    ''' The NULL check is the only validation; any non-null SqlDateTime value is stored as given.
    ''' </summary>
    Property tgllahir() As SqlDateTime
        Get
            Return _tgllahir
        End Get
        Set(ByVal Value As SqlDateTime)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Tgllahir", "Tgllahir can't be NULL")
            End If
            _tgllahir = Value

        End Set
    End Property

    Property alamat() As SqlString
        Get
            Return _alamat
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Alamat", "Alamat can't be NULL")
            End If
            _alamat = Value

        End Set
    End Property	 

    ''' <summary>
    ''' Last field sent by Insert and Update. Like the others, it throws on NULL before writing, so
    ''' a failed set keeps the earlier value.
    ''' </summary>
    Property notelp() As SqlString
        Get
            Return _notelp
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Notelp", "Notelp can't be NULL")
            End If
            _notelp = Value

        End Set
    End Property	

End Class 
End Namespace
