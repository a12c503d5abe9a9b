' Maps one header row onto typed SqlTypes fields and moves it to and from SQL Server through
' stored procedures. Callers fill the fields through the properties, then call Insert, Update or
' Delete. Each of those builds a stored-procedure command over the shared _mainConnection, opens
' the connection for that one call and closes it in Finally. SelectOne works the other way,
' copying the row keyed by nokembali back into the fields, while NewTransactionNumber and GetNewID
' derive the next number for a date. Exceptions are handed to ExceptionManager.Publish rather than
' rethrown, so callers see a failure only through the return value.
Imports DRAVANIX.Common
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Text

Namespace BussinessRules
Public Class KonsinyasiBackHd
  Inherits BRInteractionBase
    ''' <summary>
    ''' Row state shared by every command. The SqlTypes fields start out Null, and any field never
    ''' set or loaded is sent to the procedures as a database NULL.
    ''' </summary>
    Private _posting, _bayar, _ppn As SqlBoolean
    Private _kdgudang, _kdlokasi, _nokembali, _kdsupplier, _NoTerima, _updater, _catatan As SqlString
    Private _tgKembali, _lupdate1 As SqlDateTime
    Private _fppn As SqlDouble

  Public Sub New()

  End Sub
  ''' <summary>
  ''' Stores the connection string on the base class. Every command below runs on _mainConnection.
  ''' </summary>
  Public Sub New(ByVal strConnectionString As String)
    ConnectionString = strConnectionString
  End Sub

  ''' <summary>
  ''' Passes all thirteen fields as input parameters and returns True once ExecuteNonQuery
  ''' completes. If any step throws, it publishes the error and falls off the end, which yields the
  ''' Boolean default False.
  ''' </summary>
  Public Overrides Function Insert() As Boolean
    Dim cmdToExecute As SqlCommand = New SqlCommand

    cmdToExecute.CommandText = "spfm_KonsinyasiBackHd_Insert"	 'mandatory
    cmdToExecute.CommandType = CommandType.StoredProcedure
    cmdToExecute.Connection = _mainConnection

    Try
      cmdToExecute.Parameters.Add(New SqlParameter("@snokembali", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nokembali)) 'mandatory
      cmdToExecute.Parameters.Add(New SqlParameter("@skdsupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdsupplier))
      cmdToExecute.Parameters.Add(New SqlParameter("@snoterima", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _NoTerima))
      cmdToExecute.Parameters.Add(New SqlParameter("@datgKembali", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tgKembali))
      cmdToExecute.Parameters.Add(New SqlParameter("@scatatan", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _catatan))
      cmdToExecute.Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
      cmdToExecute.Parameters.Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
      cmdToExecute.Parameters.Add(New SqlParameter("@bppn", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _ppn))
      cmdToExecute.Parameters.Add(New SqlParameter("@fppn", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _fppn)) 'mandatory

      cmdToExecute.Parameters.Add(New SqlParameter("@bposting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _posting))
      cmdToExecute.Parameters.Add(New SqlParameter("@bbayar", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _bayar))
      cmdToExecute.Parameters.Add(New SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _lupdate1))
      cmdToExecute.Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))

      ' The connection is opened only after all parameters are built. It is closed in Finally
      ' whether or not the call succeeds, so no command leaves it open for the next one.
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
  ''' Sends the same thirteen parameters in the same order as Insert, so every field is written and
  ''' one that was neither set nor loaded goes as NULL. Returns True on success and False after a
  ''' published error.
  ''' </summary>
  Public Overrides Function Update() As Boolean
    Dim cmdToExecute As SqlCommand = New SqlCommand

    cmdToExecute.CommandText = "spfm_KonsinyasiBackHd_Update"	 'mandatory
    cmdToExecute.CommandType = CommandType.StoredProcedure
    cmdToExecute.Connection = _mainConnection

    Try
      cmdToExecute.Parameters.Add(New SqlParameter("@snokembali", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nokembali)) 'mandatory
      cmdToExecute.Parameters.Add(New SqlParameter("@skdsupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdsupplier))
      cmdToExecute.Parameters.Add(New SqlParameter("@snoterima", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _NoTerima))
      cmdToExecute.Parameters.Add(New SqlParameter("@datgKembali", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tgKembali))
      cmdToExecute.Parameters.Add(New SqlParameter("@scatatan", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _catatan))
      cmdToExecute.Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
      cmdToExecute.Parameters.Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
      cmdToExecute.Parameters.Add(New SqlParameter("@bppn", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _ppn))
      cmdToExecute.Parameters.Add(New SqlParameter("@fppn", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _fppn)) 'mandatory

      cmdToExecute.Parameters.Add(New SqlParameter("@bposting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _posting))
      cmdToExecute.Parameters.Add(New SqlParameter("@bbayar", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _bayar))
      cmdToExecute.Parameters.Add(New SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _lupdate1))
      cmdToExecute.Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))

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
  ''' Sends only nokembali, so that field must be set or loaded before the call; every other field
  ''' is ignored here.
  ''' </summary>
  Public Overrides Function Delete() As Boolean
    Dim cmdToExecute As SqlCommand = New SqlCommand

    cmdToExecute.CommandText = "spfm_KonsinyasiBackHd_Delete"	 'mandatory
    cmdToExecute.CommandType = CommandType.StoredProcedure
    cmdToExecute.Connection = _mainConnection

    Try
      cmdToExecute.Parameters.Add(New SqlParameter("@snokembali", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nokembali)) 'mandatory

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
  ''' Returns a new table holding every row the procedure yields and leaves this object's fields
  ''' untouched. On error it publishes the exception and returns Nothing.
  ''' </summary>
  Public Overrides Function SelectAll() As DataTable
    Dim cmdToExecute As SqlCommand = New SqlCommand
    Dim adapter As SqlDataAdapter
    cmdToExecute.CommandText = "spfm_KonsinyasiBackHd_SelectAll"
    cmdToExecute.CommandType = CommandType.StoredProcedure

    ' The table name only labels the returned DataTable; the procedure alone decides which rows
    ' arrive.
    Dim resultTable As DataTable = New DataTable("fm_hdterima")
    adapter = New SqlDataAdapter(cmdToExecute)
    cmdToExecute.Connection = _mainConnection

    Try
      _mainConnection.Open()
      ' Fill leaves an already opened connection open, so the Close in Finally is what releases
      ' it.
      adapter.Fill(resultTable)
      Return resultTable
    Catch ex As Exception
      ExceptionManager.Publish(ex)
    Finally
      _mainConnection.Close()
      cmdToExecute.Dispose()
      adapter.Dispose()
    End Try

  End Function

  ''' <summary>
  ''' Loads the row of the current nokembali into the fields. Returns the table, empty when no row
  ''' matches, or Nothing when an error was published.
  ''' </summary>
  Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
    Dim table As DataTable = ExecuteTable("spfm_KonsinyasiBackHd_SelectOne", New SqlParameter("@snokembali", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nokembali))
    ' A field is overwritten only when its column is not DBNull. A NULL column therefore leaves
    ' the field holding its earlier value instead of resetting it to Null, and with no matching
    ' row no field changes.
    If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
      With table.Rows(0)
        If Not IsDBNull(.Item("nokembali")) Then _nokembali = CStr(.Item("nokembali"))
        If Not IsDBNull(.Item("kdsupplier")) Then _kdsupplier = CStr(.Item("kdsupplier"))
        If Not IsDBNull(.Item("noterima")) Then _NoTerima = CStr(.Item("noterima"))
        ' CDate, CBool and CDbl produce plain .NET values that widen implicitly into the SqlTypes
        ' fields.
        If Not IsDBNull(.Item("tgKembali")) Then _tgKembali = CDate(.Item("tgKembali"))
        If Not IsDBNull(.Item("catatan")) Then _catatan = CStr(.Item("catatan"))
        If Not IsDBNull(.Item("kdgudang")) Then _kdgudang = CStr(.Item("kdgudang"))
        If Not IsDBNull(.Item("kdlokasi")) Then _kdlokasi = CStr(.Item("kdlokasi"))
        If Not IsDBNull(.Item("ppn")) Then _ppn = CBool(.Item("ppn"))
        If Not IsDBNull(.Item("fppn")) Then _fppn = CDbl(.Item("fppn"))
        If Not IsDBNull(.Item("posting")) Then _posting = CBool(.Item("posting"))
        If Not IsDBNull(.Item("bayar")) Then _bayar = CBool(.Item("bayar"))
        If Not IsDBNull(.Item("lupdate1")) Then _lupdate1 = CDate(.Item("lupdate1"))
        If Not IsDBNull(.Item("updater")) Then _updater = CStr(.Item("updater"))
      End With
    End If
    Return table
  End Function

  ''' <summary>
  ''' Passes tglTrans to the procedure and reads nokembaliMax from the first row. From it, builds
  ''' "KK", the two-digit year of tglTrans and a six-digit zero-padded counter: ten characters,
  ''' matching the Char(10) nokembali parameter. An empty result, or a published error, ends the
  ''' getter without a Return, so it yields the SqlString default.
  ''' </summary>
  Public ReadOnly Property NewTransactionNumber(ByVal tglTrans As Date) As SqlString
    Get
      Dim maxid As String
      Dim cmdToExecute As SqlCommand = New SqlCommand
      Dim adapter As SqlDataAdapter
      Dim sNewNumber As String
      Dim strstringBuilder As New StringBuilder
      cmdToExecute.CommandText = "spfm_KonsinyasiBackHd_GetMaxnokembali"
      cmdToExecute.CommandType = CommandType.StoredProcedure
      Dim resultTable As DataTable = New DataTable("fm_hdterima")
      adapter = New SqlDataAdapter(cmdToExecute)
      cmdToExecute.Connection = _mainConnection
      Try
        ' The same date also supplies the "yy" part of the number built below.
        cmdToExecute.Parameters.Add(New SqlParameter("@datgltrans", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, tglTrans)) 'mandatory
        _mainConnection.Open()
        adapter.Fill(resultTable)
        If resultTable.Rows.Count > 0 Then
          maxid = CStr(resultTable.Rows(0).Item("nokembaliMax"))
          ' A blank max means no number exists yet, so the counter starts at 1. For year "25" this
          ' gives "KK25000001".
          If Len(Trim(maxid)) > 0 Then
            ' Only the last six characters are read as the counter, whatever precedes them. A max
            ' of "KK25000123" gives 123 + 1 = 124, formatted "000124", so the result is "KK" plus
            ' the year of tglTrans plus "000124". A counter of 999999 formats to the seven-digit
            ' "1000000".
            sNewNumber = "KK" & Format(tglTrans, "yy") & Format(CInt(Right(maxid.Trim, 6)) + 1, "0#####")
          Else
            sNewNumber = "KK" & Format(tglTrans, "yy") & Format(1, "0#####")
          End If
          Dim strkode As New SqlString(sNewNumber)
          Return strkode
        End If
      Catch ex As Exception
        ' A DBNull max makes CStr raise, and a non-numeric tail makes CInt raise. Both land here
        ' and the getter returns the SqlString default.
        ExceptionManager.Publish(ex)
      Finally
        _mainConnection.Close()
        cmdToExecute.Dispose()
        adapter.Dispose()
      End Try

    End Get
  End Property

  ''' <summary>
  ''' The next return number for tglTrans, the same as NewTransactionNumber.
  ''' </summary>
  Public Function GetNewID(ByVal tglTrans As Date) As SqlString
    Return NewTransactionNumber(tglTrans)
  End Function

#Region "Properties"
  Public Property nokembali() As SqlString
    Get
      Return _nokembali
    End Get
    Set(ByVal Value As SqlString)
      If Value.IsNull Then
        Throw New ArgumentOutOfRangeException("nokembali", "nokembali can't be NULL")
      Else
        _nokembali = Value
      End If

    End Set
  End Property


  Public Property NoTerima() As SqlString
    Get
      Return _NoTerima
    End Get
    Set(ByVal Value As SqlString)
      If Value.IsNull Then
        Throw New ArgumentOutOfRangeException("NoTerima", "NoTerima can't be NULL")
      Else
        _NoTerima = Value
      End If

    End Set
  End Property


  Public Property Kdsupplier() As SqlString
    Get
      Return _kdsupplier
    End Get
    Set(ByVal Value As SqlString)
      If Value.IsNull Then
        Throw New ArgumentOutOfRangeException("Kdsupplier", "Kdsupplier can't be NULL")
      Else
        _kdsupplier = Value
      End If

    End Set
  End Property


  Public Property tgKembali() As SqlDateTime
    Get
      Return _tgKembali
    End Get
    Set(ByVal Value As SqlDateTime)
      If Value.IsNull Then
        Throw New ArgumentOutOfRangeException("tgKembali", "tgKembali can't be NULL")
      Else
        _tgKembali = Value
      End If

    End Set
  End Property


  Public Property Catatan() As SqlString
    Get
      Return _catatan
    End Get
    Set(ByVal Value As SqlString)
      If Value.IsNull Then
        Throw New ArgumentOutOfRangeException("Catatan", "Catatan can't be NULL")
      Else
        _catatan = Value
      End If

    End Set
  End Property


  Public Property Kdgudang() As SqlString
    Get
      Return _kdgudang
    End Get
    Set(ByVal Value As SqlString)
      If Value.IsNull Then
        Throw New ArgumentOutOfRangeException("Kdgudang", "Kdgudang can't be NULL")
      Else
        _kdgudang = Value
      End If

    End Set
  End Property


  Public Property Kdlokasi() As SqlString
    Get
      Return _kdlokasi
    End Get
    Set(ByVal Value As SqlString)
      If Value.IsNull Then
        Throw New ArgumentOutOfRangeException("Kdlokasi", "Kdlokasi can't be NULL")
      Else
        _kdlokasi = Value
      End If

    End Set
  End Property


  ''' <summary>
  ''' Unlike the setters that throw, Ppn, Posting and Bayar accept SqlBoolean.Null, which then
  ''' reaches the procedures as a database NULL.
  ''' </summary>
  Public Property Ppn() As SqlBoolean
    Get
      Return _ppn
    End Get
    Set(ByVal Value As SqlBoolean)

      _ppn = Value

    End Set
  End Property


  ''' <summary>
  ''' Marked mandatory in Insert and Update. Null is refused here, yet the field stays Null until it
  ''' is set or loaded by SelectOne.
  ''' </summary>
  Public Property Fppn() As SqlDouble
    Get
      Return _fppn
    End Get
    Set(ByVal Value As SqlDouble)
      If Value.IsNull Then
        Throw New ArgumentOutOfRangeException("Fppn", "Fppn can't be NULL")
      Else
        _fppn = Value
      End If

    End Set
  End Property


  Public Property Posting() As SqlBoolean
    Get
      Return _posting
    End Get
    Set(ByVal Value As SqlBoolean)

      _posting = Value

    End Set
  End Property


  Public Property Bayar() As SqlBoolean
    Get
      Return _bayar
    End Get
    Set(ByVal Value As SqlBoolean)

      _bayar = Value

    End Set
  End Property


  ''' <summary>
  ''' No code in this class stamps the time or the user. Lupdate1 and Updater hold only what the
  ''' caller assigns or SelectOne loads.
  ''' </summary>
  Public Property Lupdate1() As SqlDateTime
    Get
      Return _lupdate1
    End Get
    Set(ByVal Value As SqlDateTime)
      If Value.IsNull Then
        Throw New ArgumentOutOfRangeException("Lupdate1", "Lupdate1 can't be NULL")
      Else
        _lupdate1 = Value
      End If

    End Set
  End Property


  Public Property Updater() As SqlString
    Get
      Return _updater
    End Get
    Set(ByVal Value As SqlString)
      If Value.IsNull Then
        Throw New ArgumentOutOfRangeException("Updater", "Updater can't be NULL")
      Else
        _updater = Value
      End If

    End Set
  End Property

#End Region

End Class

End Namespace
