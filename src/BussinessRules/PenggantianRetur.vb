#Region "Imports"
Imports System
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports DRAVANIX.Common
#End Region

Namespace BussinessRules
   ''' <summary>
   ''' Business object for one record of goods sent to replace returned items. Each database call
   ''' opens the shared _mainConnection itself and closes it in Finally. The connection must be
   ''' closed before a call, because Open on an open connection throws.
   ''' </summary>
   Public Class PenggantianRetur
      Inherits BRInteractionBase

      ''' <summary>
      ''' Every setter below except Counter and Posting refuses Null. A field that is never assigned
      ''' still keeps its Null default and is passed to the procedures that way.
      ''' </summary>
      Private _nobukti As SqlString
      ''' <summary>
      ''' Each field maps to one stored procedure parameter in Insert and Update. The parameter
      ''' names there, not these field names, decide which procedure argument receives which value.
      ''' </summary>
      Private _noretur As SqlString
      Private _kdsupplier As SqlString
      Private _keterangan As SqlString
      Private _updater As SqlString
      Private _recstatus As SqlString
      Private _kdbarang As SqlString
      Private _kdbarangrtr As SqlString
      Private _satuan As SqlString
      Private _nobatch As SqlString
      Private _kdgudang As SqlString
      Private _kdlokasi As SqlString
      Private _QtyDiganti As SqlDouble
      Private _qty As SqlDouble
      Private _faktor As SqlDouble
      Private _counter As SqlGuid
      Private _tgganti As SqlDateTime
      Private _lupdate1 As SqlDateTime
      Private _expired As SqlDateTime
      Private _posting As SqlBoolean

      Private _Ex As SqlException

      ''' <summary>
      ''' Sets no connection string itself. Assign the inherited ConnectionString before calling any
      ''' method that uses _mainConnection.
      ''' </summary>
      Public Sub New()
         MyBase.New()
      End Sub

      ''' <summary>
      ''' Stores the string through the inherited ConnectionString property before any database call
      ''' can run.
      ''' </summary>
      Public Sub New(ByVal strConnectionString As String)
         MyBase.New()
         ConnectionString = strConnectionString
      End Sub

      ''' <summary>
      ''' Saves the current field values through spfm_PenggantianRetur_Insert. Returns True on
      ''' success. On any error it publishes the exception and falls through to the Boolean default
      ''' False, so callers check the result instead of catching.
      ''' </summary>
      Public Overrides Function Insert() As Boolean
         ' The command is created and wired before Try. The catch therefore covers only parameter
         ' building, Open and execution.
         Dim msCmd As SqlCommand
         msCmd = New SqlCommand
         msCmd.CommandText = "spfm_PenggantianRetur_Insert"
         msCmd.CommandType = CommandType.StoredProcedure
         ' The command borrows the shared connection. Disposing the command in Finally does not
         ' close the connection, so Close is called separately.
         msCmd.Connection = _mainConnection

         Try
            ' With CommandType.StoredProcedure, parameters bind by name, so the order here does
            ' not matter but each name must match the procedure. SourceColumn and DataRowVersion
            ' are read only by a DataAdapter. For a direct call, the last argument is the value
            ' sent.
            msCmd.Parameters.Add(New SqlParameter("@snobukti", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))
            ' SQL Server datetime keeps time to about a three-hundredth of a second, so the
            ' milliseconds of TgGanti may come back rounded.
            msCmd.Parameters.Add(New SqlParameter("@datgganti", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tgganti))
            msCmd.Parameters.Add(New SqlParameter("@snoretur", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noretur))
            msCmd.Parameters.Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))
            msCmd.Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
            msCmd.Parameters.Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
            msCmd.Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdbarang))
            ' Precision and scale apply only to decimal types. For Float, the 38 and 0 have no
            ' effect and the full double value is sent.
            msCmd.Parameters.Add(New SqlParameter("@fQtyDiganti", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _QtyDiganti))
            msCmd.Parameters.Add(New SqlParameter("@skdbarangrtr", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdbarangrtr))
            msCmd.Parameters.Add(New SqlParameter("@fqty", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qty))
            msCmd.Parameters.Add(New SqlParameter("@ssatuan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _satuan))
            msCmd.Parameters.Add(New SqlParameter("@ffaktor", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _faktor))
            ' Char parameters are fixed width. A batch number shorter than 20 characters is sent
            ' space-padded and reads back with trailing blanks.
            msCmd.Parameters.Add(New SqlParameter("@daexpired", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _expired))
            msCmd.Parameters.Add(New SqlParameter("@snobatch", SqlDbType.Char, 20, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobatch))
            msCmd.Parameters.Add(New SqlParameter("@sketerangan", SqlDbType.Char, 40, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _keterangan))
            msCmd.Parameters.Add(New SqlParameter("@bposting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _posting))
            msCmd.Parameters.Add(New SqlParameter("@skdsupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdsupplier))
            ' Lupdate1 and Updater are taken from the fields exactly as the caller set them.
            ' Nothing in this method stamps the current time or user.
            msCmd.Parameters.Add(New SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _lupdate1))
            msCmd.Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))


            ' Open sits inside Try so that a failed Open is also published. Close in Finally does
            ' no harm on a connection that never opened.
            _mainConnection.Open()
            ' The returned row count is discarded. True means only that the procedure ran without
            ' raising an error, even if it touched no row.
            msCmd.ExecuteNonQuery()
            ' Finally still runs after this Return, closing the connection and disposing the
            ' command before the caller receives True.
            Return True
         Catch ex As Exception
            ExceptionManager.Publish(ex)
         Finally
            ' This also runs when Open threw because the connection was already open. In that case
            ' the caller's open connection ends up closed as well.
            _mainConnection.Close()
            msCmd.Dispose()
         End Try
      End Function

      ''' <summary>
      ''' Sends the same nineteen values as Insert. Any field not loaded first goes to the procedure
      ''' as Null, not as its stored value. Returns False on error, as Insert does.
      ''' </summary>
      Public Overrides Function Update() As Boolean
         ' Built the same way as Insert, with the same parameter list. A field added to the record
         ' must be added to both methods.
         Dim msCmd As SqlCommand
         msCmd = New SqlCommand
         msCmd.CommandText = "spfm_PenggantianRetur_Update"
         msCmd.CommandType = CommandType.StoredProcedure
         msCmd.Connection = _mainConnection

         Try
            ' Set NoBukti to the number of the record being changed, or the procedure receives
            ' NULL for it along with the other eighteen values.
            msCmd.Parameters.Add(New SqlParameter("@snobukti", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))
            msCmd.Parameters.Add(New SqlParameter("@datgganti", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tgganti))
            msCmd.Parameters.Add(New SqlParameter("@snoretur", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noretur))
            msCmd.Parameters.Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))
            msCmd.Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
            msCmd.Parameters.Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
            msCmd.Parameters.Add(New SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdbarang))
            msCmd.Parameters.Add(New SqlParameter("@fQtyDiganti", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _QtyDiganti))
            msCmd.Parameters.Add(New SqlParameter("@skdbarangrtr", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdbarangrtr))
            msCmd.Parameters.Add(New SqlParameter("@fqty", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qty))
            msCmd.Parameters.Add(New SqlParameter("@ssatuan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _satuan))
            msCmd.Parameters.Add(New SqlParameter("@ffaktor", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _faktor))
            msCmd.Parameters.Add(New SqlParameter("@daexpired", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _expired))
            msCmd.Parameters.Add(New SqlParameter("@snobatch", SqlDbType.Char, 20, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobatch))
            msCmd.Parameters.Add(New SqlParameter("@sketerangan", SqlDbType.Char, 40, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _keterangan))
            msCmd.Parameters.Add(New SqlParameter("@bposting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _posting))
            msCmd.Parameters.Add(New SqlParameter("@skdsupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdsupplier))
            msCmd.Parameters.Add(New SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _lupdate1))
            msCmd.Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))
            _mainConnection.Open()
            ' As in Insert, the row count is ignored, so a NoBukti that matches no record still
            ' returns True.
            msCmd.ExecuteNonQuery()
            Return True
         Catch ex As Exception
            ExceptionManager.Publish(ex)
         Finally
            _mainConnection.Close()
            msCmd.Dispose()
         End Try
      End Function

      ''' <summary>
      ''' Deletes by NoBukti alone, so only NoBukti needs setting. Returns False on error, as Insert
      ''' does.
      ''' </summary>
      Public Overrides Function Delete() As Boolean
         Dim msCmd As SqlCommand
         msCmd = New SqlCommand
         msCmd.CommandText = "spfm_PenggantianRetur_Delete"
         msCmd.CommandType = CommandType.StoredProcedure
         msCmd.Connection = _mainConnection

         Try
            ' If NoBukti was never set, _nobukti is still Null and goes to the procedure as NULL.
            ' The setter blocks only assigning Null, not leaving the value unset.
            msCmd.Parameters.Add(New SqlParameter("@snobukti", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))
            _mainConnection.Open()
            ' Returns True whether or not a row matched, because the affected count is not
            ' checked.
            msCmd.ExecuteNonQuery()
            Return True
         Catch ex As Exception
            ExceptionManager.Publish(ex)
         Finally
            _mainConnection.Close()
            msCmd.Dispose()
         End Try
      End Function

      ''' <summary>
      ''' Returns every record. If the query fails, the error is published and the function returns
      ''' Nothing. The DataTable name does not affect which rows are read.
      ''' </summary>
      Public Overrides Function SelectAll() As DataTable
         Dim msCmd As SqlCommand = New SqlCommand
         msCmd.CommandText = "spfm_PenggantianRetur_SelectAll"
         msCmd.CommandType = CommandType.StoredProcedure

         Dim dt As DataTable = New DataTable("fm_cnote")
         ' The adapter keeps a reference to this command, so setting its Connection on the next
         ' lines still takes effect when Fill runs.
         Dim da As SqlDataAdapter = New SqlDataAdapter(msCmd)

         msCmd.Connection = _mainConnection

         Try
            ' Because the connection is opened here, Fill leaves it open after reading instead of
            ' opening and closing it itself. The Finally block does the close.
            _mainConnection.Open()
            ' The table's column names and types come from the procedure's result set. Nothing
            ' here checks for an expected schema.
            da.Fill(dt)
            ' Disposing the command and adapter in Finally does not empty the table being
            ' returned.
            Return dt
         Catch ex As Exception
            ExceptionManager.Publish(ex)
         Finally
            _mainConnection.Close()
            msCmd.Dispose()
            da.Dispose()
         End Try
      End Function

      ''' <summary>
      ''' Runs a query on every read, so keep the result instead of reading the property twice. When
      ''' the procedure returns no rows or any step fails, the Get ends without a Return. It then
      ''' yields the SqlString default, which is Null, not an exception.
      ''' </summary>
      Public ReadOnly Property NewTransactionNumber(ByVal tglTrans As Date) As SqlString
         Get
            Dim msCmd As SqlCommand = New SqlCommand
            msCmd.CommandText = "spfm_PenggantianRetur_GetMaxNoBukti"

            msCmd.CommandType = CommandType.StoredProcedure
            Dim noBuktiMax As String
            Dim noBukti As String
            Dim strTemp As New System.Text.StringBuilder

            Dim dt As DataTable = New DataTable("fm_penggantian")
            Dim da As SqlDataAdapter = New SqlDataAdapter(msCmd)

            msCmd.Connection = _mainConnection

            Try
               ' The year prefix below comes from this same date, not from the current clock.
               msCmd.Parameters.Add(New SqlParameter("@datgltrans", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, tglTrans))
               _mainConnection.Open()
               da.Fill(dt)
               ' With zero rows the If is skipped and the getter falls through to the Null result.
               ' An empty result is therefore not treated like a blank maximum, which would start
               ' at 1.
               If dt.Rows.Count > 0 Then
                  ' The procedure's result must have a column named noBuktiMax. A DBNull value
                  ' cannot be converted to String here, so a NULL maximum throws and ends in the
                  ' Null result.
                  noBuktiMax = CType(dt.Rows(0)("noBuktiMax"), String)
                  ' A blank value, such as all Char padding, counts as no previous number.
                  If Len(Trim(noBuktiMax)) > 0 Then
                     ' Trim strips trailing Char padding so that Right takes the sequence digits.
                     ' Example: max "GNyy000041" gives 41 + 1 = 42, and "0#####" pads that to
                     ' "000042", so the result is "GNyy000042". If those six characters are not
                     ' numeric, CInt throws and the catch publishes the error.
                     noBukti = "GN" + Format(tglTrans, "yy") + Format((CInt(Right(noBuktiMax.Trim, 6)) + 1), "0#####")
                  Else
                     ' With no previous number, the sequence starts at 1: "GNyy000001".
                     noBukti = "GN" + Format(tglTrans, "yy") + Format(1, "0#####")
                  End If
                  ' Wrapping the composed text means a Null result from this property only ever
                  ' comes from a failure or an empty result, never from a real number.
                  Dim result As New SqlString(noBukti)
                  Return result
               End If
            Catch ex As Exception
               ExceptionManager.Publish(ex)
            Finally
               ' Runs after the Return above as well, so the connection is closed before the
               ' caller gets the new number.
               _mainConnection.Close()
               msCmd.Dispose()
               da.Dispose()
            End Try
         End Get
      End Property

      ''' <summary>
      ''' NoBukti is the only value Delete sends.
      ''' </summary>
      Public Property NoBukti() As SqlString
         Get
            ' Returns Null until assigned, and Insert, Update and Delete send it in that state.
            Return _nobukti
         End Get
         Set(ByVal Value As SqlString)
            ' Only Null is refused. Empty or blank text is not Null and is stored unchanged, with
            ' no length check against the 10-character parameter.
            If Value.IsNull Then
               Throw New ArgumentOutOfRangeException("NoBukti", "NoBukti can't be NULL")
            Else
               _nobukti = Value
            End If
         End Set
      End Property

      ''' <summary>
      ''' NewTransactionNumber takes its date as an argument and does not read this value. Pass the
      ''' same date if the number's year should match TgGanti.
      ''' </summary>
      Public Property TgGanti() As SqlDateTime
         Get
            Return _tgganti
         End Get
         Set(ByVal Value As SqlDateTime)
            If Value.IsNull Then
               Throw New ArgumentOutOfRangeException("TgGanti", "TgGanti can't be NULL")
            Else
               _tgganti = Value
            End If
         End Set
      End Property

      Public Property NoRetur() As SqlString
         Get
            Return _noretur
         End Get
         Set(ByVal Value As SqlString)
            If Value.IsNull Then
               Throw New ArgumentOutOfRangeException("NoRetur", "NoRetur can't be NULL")
            Else
               _noretur = Value
            End If
         End Set
      End Property

      ''' <summary>
      ''' Unlike most properties here, this one accepts Null, so assigning SqlGuid.Null clears a
      ''' Guid set earlier.
      ''' </summary>
      Public Property Counter() As SqlGuid
         Get
            Return _counter
         End Get
         Set(ByVal Value As SqlGuid)
            _counter = Value
         End Set
      End Property

      Public Property KdGudang() As SqlString
         Get
            Return _kdgudang
         End Get
         Set(ByVal Value As SqlString)
            If Value.IsNull Then
               Throw New ArgumentOutOfRangeException("KdGudang", "KdGudang can't be NULL")
            Else
               _kdgudang = Value
            End If
         End Set
      End Property

      Public Property KdLokasi() As SqlString
         Get
            Return _kdlokasi
         End Get
         Set(ByVal Value As SqlString)
            If Value.IsNull Then
               Throw New ArgumentOutOfRangeException("KdLokasi", "KdLokasi can't be NULL")
            Else
               _kdlokasi = Value
            End If
         End Set
      End Property

      Public Property KdBarang() As SqlString
         Get
            Return _kdbarang
         End Get
         Set(ByVal Value As SqlString)
            If Value.IsNull Then
               Throw New ArgumentOutOfRangeException("KdBarang", "KdBarang can't be NULL")
            Else
               _kdbarang = Value
            End If
         End Set
      End Property

      ''' <summary>
      ''' Only Null is checked. Zero and negative quantities pass through to the procedure
      ''' unchanged.
      ''' </summary>
      Public Property QtyDiganti() As SqlDouble
         Get
            Return _QtyDiganti
         End Get
         Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
               Throw New ArgumentOutOfRangeException("QtyDiganti", "QtyDiganti can't be NULL")
            Else
               _QtyDiganti = Value
            End If
         End Set
      End Property

      Public Property KdBarangRtr() As SqlString
         Get
            Return _kdbarangrtr
         End Get
         Set(ByVal Value As SqlString)
            If Value.IsNull Then
               Throw New ArgumentOutOfRangeException("KdBarangRtr", "KdBarangRtr can't be NULL")
            Else
               _kdbarangrtr = Value
            End If
         End Set
      End Property

      ''' <summary>
      ''' Follows the same rule as QtyDiganti: any non-Null value, including zero or a negative
      ''' number, is stored.
      ''' </summary>
      Public Property Qty() As SqlDouble
         Get
            Return _qty
         End Get
         Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
               Throw New ArgumentOutOfRangeException("Qty", "Qty can't be NULL")
            Else
               _qty = Value
            End If
         End Set
      End Property

      Public Property Satuan() As SqlString
         Get
            Return _satuan
         End Get
         Set(ByVal Value As SqlString)
            If Value.IsNull Then
               Throw New ArgumentOutOfRangeException("Satuan", "Satuan can't be NULL")
            Else
               _satuan = Value
            End If
         End Set
      End Property

      Public Property Faktor() As SqlDouble
         Get
            Return _faktor
         End Get
         Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
               Throw New ArgumentOutOfRangeException("Faktor", "Faktor can't be NULL")
            Else
               _faktor = Value
            End If
         End Set
      End Property

      ''' <summary>
      ''' Converting a Date earlier than 1753 to SqlDateTime fails before this setter runs. That
      ''' error comes from the conversion, not from the Null check.
      ''' </summary>
      Public Property Expired() As SqlDateTime
         Get
            Return _expired
         End Get
         Set(ByVal Value As SqlDateTime)
            If Value.IsNull Then
               Throw New ArgumentOutOfRangeException("Expired", "Expired can't be NULL")
            Else
               _expired = Value
            End If
         End Set
      End Property

      Public Property NoBatch() As SqlString
         Get
            Return _nobatch
         End Get
         Set(ByVal Value As SqlString)
            If Value.IsNull Then
               Throw New ArgumentOutOfRangeException("NoBatch", "NoBatch can't be NULL")
            Else
               _nobatch = Value
            End If
         End Set
      End Property

      Public Property Keterangan() As SqlString
         Get
            Return _keterangan
         End Get
         Set(ByVal Value As SqlString)
            If Value.IsNull Then
               Throw New ArgumentOutOfRangeException("Keterangan", "Keterangan can't be NULL")
            Else
               _keterangan = Value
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


      Public Property KdSupplier() As SqlString
         Get
            Return _kdsupplier
         End Get
         Set(ByVal Value As SqlString)
            If Value.IsNull Then
               Throw New ArgumentOutOfRangeException("KdSupplier", "KdSupplier can't be NULL")
            Else
               _kdsupplier = Value
            End If
         End Set
      End Property

      ''' <summary>
      ''' Once assigned, this value cannot be reset to Null. The same object keeps its last value
      ''' across later Update calls unless the caller assigns a new one.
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

      ''' <summary>
      ''' As with every guarded setter here, a rejected Null leaves the previous value in place,
      ''' because the throw happens before the assignment.
      ''' </summary>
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

   End Class
End Namespace
