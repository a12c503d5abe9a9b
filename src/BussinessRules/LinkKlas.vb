' Stores and reads two kinds of records through SQL Server stored procedures, one object per
' record: HutangHd for header rows keyed by _nobayarut, and Indikasi for rows keyed by
' _kdIndikasi. Callers fill the private SqlTypes fields through the properties and then call a
' data method. Most data methods build a SqlCommand on the inherited _mainConnection, copy fields
' into parameters, open the connection, run the procedure and close the connection in Finally.
' Failures go to ExceptionManager.Publish; if that returns, the function ends without a Return and
' yields False or Nothing. Because each call opens and closes the connection itself, calls need no
' set order, apart from setting the key before Update, Delete or a lookup.
Imports System
Imports System.Data
Imports System.Data.Sql
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports System.Text
Imports DRAVANIX.Common
Imports DRAVANIX.SystemFrameWork

Namespace BussinessRules

   ''' <summary>
   ''' Maps one header row onto the spfm_Hutang_* procedures; NewTransactionNumber supplies a fresh
   ''' key for a new row.
   ''' </summary>
   Public Class HutangHd
      Inherits BRInteractionBase

      ''' <summary>
      ''' A SqlTypes value starts out Null, so any field never assigned goes to the procedures as
      ''' NULL. The setters refuse Null, so once a field is set it can only hold a value.
      ''' </summary>
      Private _nobayarut, _kdsupplier, _carabyr, _noslip, _kdbank As SqlTypes.SqlString
      Private _nogiro, _norek As SqlTypes.SqlString
      Private _updater, _recstatus As SqlTypes.SqlString

      Private _tglbayar, _tglslip As SqlTypes.SqlDateTime
      Private _lupdate1 As SqlTypes.SqlDateTime

      ''' <summary>
      ''' _posting is the only field in this class whose setter accepts Null.
      ''' </summary>
      Private _posting As SqlTypes.SqlBoolean
      Private _jumlah, _ppn, _pph As SqlTypes.SqlMoney

      Sub New()
         MyBase.New()
      End Sub

      ''' <summary>
      ''' Only sets the inherited ConnectionString. VB inserts the call to the parameterless base
      ''' constructor, so it still runs first.
      ''' </summary>
      Sub New(ByVal strConnectionString As String)
         ConnectionString = strConnectionString
      End Sub

      ''' <summary>
      ''' Sends fifteen of the header fields to spfm_Hutang_Insert and returns True once the
      ''' procedure runs without error.
      ''' </summary>
      Public Overrides Function Insert() As Boolean
         Dim sqlText As String = "spfm_Hutang_Insert"

         Dim sqlCommand As New SqlCommand(sqlText)
         sqlCommand.CommandType = CommandType.StoredProcedure
         ' Every method of the object opens and closes this same connection, so overlapping calls
         ' on one object would collide on Open.
         sqlCommand.Connection = _mainConnection

         Try

            ' The sourceColumn and DataRowVersion arguments matter only when a data adapter maps
            ' rows; for this direct call only the name, type, size and value take effect.
            sqlCommand.Parameters.Add(New SqlParameter("@snobayarut", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobayarut))
            sqlCommand.Parameters.Add(New SqlParameter("@datglbayar", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tglbayar))
            sqlCommand.Parameters.Add(New SqlParameter("@skdsupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdsupplier))
            sqlCommand.Parameters.Add(New SqlParameter("@scarabyr", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _carabyr))
            sqlCommand.Parameters.Add(New SqlParameter("@snoslip", SqlDbType.Char, 20, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noslip))
            sqlCommand.Parameters.Add(New SqlParameter("@datglslip", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tglslip))
            sqlCommand.Parameters.Add(New SqlParameter("@skdbank", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdbank))
            sqlCommand.Parameters.Add(New SqlParameter("@snogiro", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nogiro))
            sqlCommand.Parameters.Add(New SqlParameter("@snorek", SqlDbType.Char, 20, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _norek))
            sqlCommand.Parameters.Add(New SqlParameter("@curjumlah", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _jumlah))
            sqlCommand.Parameters.Add(New SqlParameter("@curppn", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _ppn))
            sqlCommand.Parameters.Add(New SqlParameter("@curpph", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _pph))

            sqlCommand.Parameters.Add(New SqlParameter("@bposting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _posting))
            sqlCommand.Parameters.Add(New SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _lupdate1))
            sqlCommand.Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))

            ' Open is called only after all parameters are built, so the connection is held just
            ' for the execute, and Finally closes it after success and failure alike.
            _mainConnection.Open()
            sqlCommand.ExecuteNonQuery()

            ' Returning from inside Try still runs Finally, so the connection is closed before the
            ' caller sees True.
            Return True

         Catch ex As Exception
            ' If Publish returns, execution leaves Catch without a Return, so the function yields
            ' the Boolean default, False.
            ExceptionManager.Publish(ex)
         Finally
            _mainConnection.Close()
            sqlCommand.Dispose()
         End Try
      End Function

      ''' <summary>
      ''' Sends the same fifteen parameters as Insert, to spfm_Hutang_Update. A field not set since
      ''' construction goes as NULL, so a partial update depends on how the procedure treats NULL.
      ''' </summary>
      Public Overrides Function Update() As Boolean
         Dim sqlText As String = "spfm_Hutang_Update"

         Dim sqlCommand As New SqlCommand(sqlText)
         sqlCommand.CommandType = CommandType.StoredProcedure
         sqlCommand.Connection = _mainConnection

         Try
            sqlCommand.Parameters.Add(New SqlParameter("@snobayarut", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobayarut))
            sqlCommand.Parameters.Add(New SqlParameter("@datglbayar", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tglbayar))
            sqlCommand.Parameters.Add(New SqlParameter("@skdsupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdsupplier))
            sqlCommand.Parameters.Add(New SqlParameter("@scarabyr", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _carabyr))
            sqlCommand.Parameters.Add(New SqlParameter("@snoslip", SqlDbType.Char, 20, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noslip))
            sqlCommand.Parameters.Add(New SqlParameter("@datglslip", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tglslip))
            sqlCommand.Parameters.Add(New SqlParameter("@skdbank", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdbank))
            sqlCommand.Parameters.Add(New SqlParameter("@snogiro", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nogiro))
            sqlCommand.Parameters.Add(New SqlParameter("@snorek", SqlDbType.Char, 20, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _norek))
            sqlCommand.Parameters.Add(New SqlParameter("@curjumlah", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _jumlah))
            sqlCommand.Parameters.Add(New SqlParameter("@curppn", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _ppn))
            sqlCommand.Parameters.Add(New SqlParameter("@curpph", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _pph))

            sqlCommand.Parameters.Add(New SqlParameter("@bposting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _posting))
            sqlCommand.Parameters.Add(New SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _lupdate1))
            sqlCommand.Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))

            _mainConnection.Open()
            sqlCommand.ExecuteNonQuery()

            Return True

         Catch ex As Exception
            ExceptionManager.Publish(ex)
         Finally
            _mainConnection.Close()
            sqlCommand.Dispose()
         End Try
      End Function

      ''' <summary>
      ''' Sends only the key and the three money amounts, so NoBayarUt, Jumlah, PPn and PPh are the
      ''' only fields that need to be set before this call.
      ''' </summary>
      Public Function UpdateJmlPembayaran() As Boolean
         Dim sqlText As String = "spfm_Hutang_UpdateJmlPembayaran"

         Dim sqlCommand As New SqlCommand(sqlText)
         sqlCommand.CommandType = CommandType.StoredProcedure
         sqlCommand.Connection = _mainConnection

         Try
            sqlCommand.Parameters.Add(New SqlParameter("@snobayarut", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobayarut))
            sqlCommand.Parameters.Add(New SqlParameter("@curjumlah", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _jumlah))
            sqlCommand.Parameters.Add(New SqlParameter("@curppn", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _ppn))
            sqlCommand.Parameters.Add(New SqlParameter("@curpph", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _pph))

            _mainConnection.Open()
            sqlCommand.ExecuteNonQuery()

            Return True

         Catch ex As Exception
            ExceptionManager.Publish(ex)
         Finally
            _mainConnection.Close()
            sqlCommand.Dispose()
         End Try
      End Function

      ''' <summary>
      ''' Needs only NoBayarUt to be set.
      ''' </summary>
      Public Overrides Function Delete() As Boolean
         Dim sqlText As String = "spfm_Hutang_Delete"
         Dim sqlCommand As New SqlCommand(sqlText)
         sqlCommand.CommandType = CommandType.StoredProcedure
         sqlCommand.Connection = _mainConnection

         Try
            sqlCommand.Parameters.Add(New SqlParameter("@snobayarut", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobayarut))

            _mainConnection.Open()
            sqlCommand.ExecuteNonQuery()

            Return True

         Catch ex As Exception
            ' Only a SQL Server constraint conflict (error 547) reaches the caller. It arrives as a new
            ' exception asking that detail rows be deleted before the header, and the original
            ' exception is not attached. Any other error is published and Delete returns False.
            If TypeOf ex Is SqlException AndAlso DirectCast(ex, SqlException).Number = 547 Then
               Throw New Exception("Maaf, Data detil harus dihapus lebih dahulu untuk menghapus header")
            Else
               ExceptionManager.Publish(ex)
            End If
         Finally
            ' Finally also runs when Catch throws the constraint exception, so the connection is
            ' closed on that path too.
            _mainConnection.Close()
            sqlCommand.Dispose()
         End Try
      End Function

      ''' <summary>
      ''' Returns the procedure's rows in a table named fm_hdlnsHutang, or Nothing if the load fails
      ''' and Publish returns.
      ''' </summary>
      Public Overrides Function SelectAll() As DataTable
         Dim sqlText As String = "spfm_Hutang_SelectAll"
         Dim sqlCommand As New SqlCommand(sqlText)
         sqlCommand.CommandType = CommandType.StoredProcedure

         Dim newTable As New DataTable("fm_hdlnsHutang")
         Dim dataAdapter As New SqlDataAdapter(sqlCommand)
         ' The adapter reads its command's connection when Fill runs, so assigning it after the
         ' adapter is created still takes effect.
         sqlCommand.Connection = _mainConnection

         Try
            ' The connection is already open when Fill runs, so Fill leaves it open afterwards;
            ' the Close in Finally is what releases it.
            _mainConnection.Open()
            dataAdapter.Fill(newTable)
            Return newTable
         Catch ex As Exception
            ExceptionManager.Publish(ex)
         Finally
            _mainConnection.Close()
            sqlCommand.Dispose()
            dataAdapter.Dispose()
         End Try
      End Function

      ''' <summary>
      ''' Builds the next key from the highest stored number that the procedure returns for
      ''' tglTrans. The key is made of "PB", the two-digit year of tglTrans and a six-digit counter.
      ''' It returns Nothing when no row comes back, or when an error is published and Publish
      ''' returns.
      ''' </summary>
      Public ReadOnly Property NewTransactionNumber(ByVal tglTrans As System.DateTime) As SqlTypes.SqlString
         Get
            Dim sqlText As String = "spfm_Hutang_GetMaxNoBayarUt"
            Dim sqlCommand As New SqlCommand(sqlText)
            Dim sTglTrans As String
            Dim newTransNo As New StringBuilder
            sqlCommand.CommandType = CommandType.StoredProcedure

            Dim newTable As New DataTable("fm_hdlnshutang")
            Dim dataAdapter As New SqlDataAdapter(sqlCommand)
            sqlCommand.Connection = _mainConnection

            Try
               ' The transaction date is the only input; which maximum comes back for that date is
               ' decided inside the procedure.
               sqlCommand.Parameters.Add(New SqlParameter("@datgltrans", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, tglTrans))

               _mainConnection.Open()
               dataAdapter.Fill(newTable)
               ' A result with no rows yields Nothing rather than a first number; only a row whose
               ' maximum is blank starts a new sequence.
               If newTable.Rows.Count > 0 Then
                  sTglTrans = newTable.Rows(0).Item("noBayarUtMax")
                  If Len(Trim(sTglTrans)) > 0 Then
                     ' Takes the last six characters of the trimmed maximum as the counter, adds
                     ' one and pads it to six digits with "0#####". The year always comes from
                     ' tglTrans, not from the stored maximum. For example, a maximum ending in
                     ' 000123 gives PB, the year digits and 000124. A non-numeric tail makes CInt
                     ' throw, which is published and leaves the property returning Nothing.
                     sTglTrans = "PB" & Format(tglTrans, "yy") & Format((CInt(Microsoft.VisualBasic.Right((sTglTrans).Trim(), 6)) + 1), "0#####")
                  Else
                     ' A blank maximum starts the counter at 000001.
                     sTglTrans = "PB" & Format(tglTrans, "yy") & Format((1), "0#####")
                  End If
                  ' Nothing is written here; the number counts as taken only once a row that uses
                  ' it has been inserted.
                  Return New SqlTypes.SqlString(sTglTrans)
               Else
                  Return Nothing
               End If
            Catch ex As Exception
               ' After Publish returns, the getter ends without a Return, so the property yields
               ' Nothing.
               ExceptionManager.Publish(ex)
            Finally
               _mainConnection.Close()
               sqlCommand.Dispose()
               dataAdapter.Dispose()
            End Try
         End Get

      End Property

      ''' <summary>
      ''' Every setter in this class except Posting throws ArgumentOutOfRangeException on Null, so
      ''' no field can be set back to NULL through the properties.
      ''' </summary>
      Public Property NoBayarUt() As SqlTypes.SqlString
         Get
            Return _nobayarut
         End Get
         Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
               Throw New ArgumentOutOfRangeException("NoBayarUt", "NoBayarUt can't be NULL")
            Else
               _nobayarut = Value
            End If
         End Set
      End Property

      Public Property TglBayar() As SqlTypes.SqlDateTime
         Get
            Return _tglbayar
         End Get
         Set(ByVal Value As SqlTypes.SqlDateTime)
            If Value.IsNull Then
               Throw New ArgumentOutOfRangeException("TglBayar", "TglBayar can't be NULL")
            Else
               _tglbayar = Value
            End If
         End Set
      End Property

      Public Property CaraByr() As SqlTypes.SqlString
         Get
            Return _carabyr
         End Get
         Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
               Throw New ArgumentOutOfRangeException("CaraByr", "CaraByr can't be NULL")
            Else
               _carabyr = Value
            End If
         End Set
      End Property

      Public Property KdSupplier() As SqlTypes.SqlString
         Get
            Return _kdsupplier
         End Get
         Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
               Throw New ArgumentOutOfRangeException("KdSupplier", "KdSupplier can't be NULL")
            Else
               _kdsupplier = Value
            End If
         End Set
      End Property

      Public Property NoSlip() As SqlTypes.SqlString
         Get
            Return _noslip
         End Get
         Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
               Throw New ArgumentOutOfRangeException("NoSlip", "NoSlip can't be NULL")
            Else
               _noslip = Value
            End If
         End Set
      End Property

      Public Property TglSlip() As SqlTypes.SqlDateTime
         Get
            Return _tglslip
         End Get
         Set(ByVal Value As SqlTypes.SqlDateTime)
            If Value.IsNull Then
               Throw New ArgumentOutOfRangeException("TglSlip", "TglSlip can't be NULL")
            Else
               _tglslip = Value
            End If
         End Set
      End Property

      Public Property KdBank() As SqlTypes.SqlString
         Get
            Return _kdbank
         End Get
         Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
               Throw New ArgumentOutOfRangeException("KdBank", "KdBank can't be NULL")
            Else
               _kdbank = Value
            End If
         End Set
      End Property

      Public Property NoGiro() As SqlTypes.SqlString
         Get
            Return _nogiro
         End Get
         Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
               Throw New ArgumentOutOfRangeException("NoGiro", "NoGiro can't be NULL")
            Else
               _nogiro = Value
            End If
         End Set
      End Property

      Public Property NoRek() As SqlTypes.SqlString
         Get
            Return _norek
         End Get
         Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
               Throw New ArgumentOutOfRangeException("NoRek", "NoRek can't be NULL")
            Else
               _norek = Value
            End If
         End Set
      End Property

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

      Public Property PPn() As SqlTypes.SqlMoney
         Get
            Return _ppn
         End Get
         Set(ByVal Value As SqlTypes.SqlMoney)
            If Value.IsNull Then
               Throw New ArgumentOutOfRangeException("PPn", "PPn can't be NULL")
            Else
               _ppn = Value
            End If
         End Set
      End Property

      Public Property PPh() As SqlTypes.SqlMoney
         Get
            Return _pph
         End Get
         Set(ByVal Value As SqlTypes.SqlMoney)
            If Value.IsNull Then
               Throw New ArgumentOutOfRangeException("PPh", "PPh can't be NULL")
            Else
               _pph = Value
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

      Public Property Lupdate1() As SqlTypes.SqlDateTime
         Get
            Return _lupdate1
         End Get
         Set(ByVal Value As SqlTypes.SqlDateTime)
            If Value.IsNull Then
               Throw New ArgumentOutOfRangeException("Lupdate1", "Lupdate1 can't be NULL")
            Else
               _lupdate1 = Value
            End If
         End Set
      End Property

      Public Property Updater() As SqlTypes.SqlString
         Get
            Return _updater
         End Get
         Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
               Throw New ArgumentOutOfRangeException("Updater", "Updater can't be NULL")
            Else
               _updater = Value
            End If
         End Set
      End Property

      Public Property RecStatus() As SqlTypes.SqlString
         Get
            Return _recstatus
         End Get
         Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
               Throw New ArgumentOutOfRangeException("RecStatus", "RecStatus can't be NULL")
            Else
               _recstatus = Value
            End If
         End Set
      End Property

   End Class

   ''' <summary>
   ''' Maps one row onto the spfm_Indikasi_* procedures. Unlike HutangHd, it can read a row back
   ''' into its fields through SelectOne.
   ''' </summary>
   Public Class Indikasi
      Inherits BRInteractionBase

      Private _aktif As SqlTypes.SqlBoolean
      ''' <summary>
      ''' _updater differs from the other fields: its setter accepts Null, and its command parameter
      ''' is flagged as nullable.
      ''' </summary>
      Private _kdIndikasi, _nmIndikasi, _updater As SqlTypes.SqlString

      Sub New()
         MyBase.New()
      End Sub

      ''' <summary>
      ''' Sets ConnectionString after the implicit parameterless base constructor, just as the
      ''' HutangHd constructor does.
      ''' </summary>
      Sub New(ByVal strConnectionString As String)
         ConnectionString = strConnectionString
      End Sub

      ''' <summary>
      ''' Sends the code, name, active flag and updater to spfm_Indikasi_Insert and returns True if
      ''' the procedure runs without error.
      ''' </summary>
      Public Overrides Function Insert() As Boolean
         Dim sqlText As String = "spfm_Indikasi_Insert"

         Dim sqlCommand As New SqlCommand(sqlText)
         sqlCommand.CommandType = CommandType.StoredProcedure
         sqlCommand.Connection = _mainConnection

         Try

            With sqlCommand.Parameters
               .Add(New SqlParameter("@kdIndikasi", SqlDbType.Char, 6, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdIndikasi))
               .Add(New SqlParameter("@nmIndikasi", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nmIndikasi))
               .Add(New SqlParameter("@aktif", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _aktif))
               ' The True isNullable argument is parameter metadata only; NULL is sent only when
               ' _updater itself holds Null.
               .Add(New SqlParameter("@updater", SqlDbType.VarChar, 15, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _updater))
            End With

            _mainConnection.Open()
            sqlCommand.ExecuteNonQuery()

            Return True

         Catch ex As Exception
            ExceptionManager.Publish(ex)
         Finally
            _mainConnection.Close()
            sqlCommand.Dispose()
         End Try
      End Function

      ''' <summary>
      ''' Sends the same four parameters as Insert; the procedure decides from them which row to
      ''' change.
      ''' </summary>
      Public Overrides Function Update() As Boolean
         Dim sqlText As String = "spfm_Indikasi_Update"

         Dim sqlCommand As New SqlCommand(sqlText)
         sqlCommand.CommandType = CommandType.StoredProcedure
         sqlCommand.Connection = _mainConnection

         Try

            With sqlCommand.Parameters
               .Add(New SqlParameter("@kdIndikasi", SqlDbType.Char, 6, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdIndikasi))
               .Add(New SqlParameter("@nmIndikasi", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nmIndikasi))
               .Add(New SqlParameter("@aktif", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _aktif))
               .Add(New SqlParameter("@updater", SqlDbType.VarChar, 15, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _updater))
            End With

            _mainConnection.Open()
            sqlCommand.ExecuteNonQuery()

            Return True

         Catch ex As Exception
            ExceptionManager.Publish(ex)
         Finally
            _mainConnection.Close()
            sqlCommand.Dispose()
         End Try
      End Function

      ''' <summary>
      ''' Unlike HutangHd.Delete, this publishes every failure, constraint conflicts included, and
      ''' then returns False if Publish returns.
      ''' </summary>
      Public Overrides Function Delete() As Boolean
         Dim sqlText As String = "spfm_Indikasi_Delete"

         Dim sqlCommand As New SqlCommand(sqlText)
         sqlCommand.CommandType = CommandType.StoredProcedure
         sqlCommand.Connection = _mainConnection

         Try
            sqlCommand.Parameters.Add(New SqlParameter("@kdIndikasi", SqlDbType.Char, 6, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdIndikasi))

            _mainConnection.Open()
            sqlCommand.ExecuteNonQuery()

            Return True

         Catch ex As Exception
            ExceptionManager.Publish(ex)
         Finally
            _mainConnection.Close()
            sqlCommand.Dispose()
         End Try
      End Function

      ''' <summary>
      ''' Returns all rows in a table named fm_Indikasi, or Nothing if a failure is published and
      ''' Publish returns.
      ''' </summary>
      Public Overrides Function SelectAll() As DataTable
         Dim sqlText As String = "spfm_Indikasi_SelectAll"

         Dim sqlCommand As New SqlCommand(sqlText)
         sqlCommand.CommandType = CommandType.StoredProcedure

         Dim newTable As New DataTable("fm_Indikasi")
         Dim dataAdapter As New SqlDataAdapter(sqlCommand)
         sqlCommand.Connection = _mainConnection

         Try
            _mainConnection.Open()
            dataAdapter.Fill(newTable)
            Return newTable
         Catch ex As Exception
            ExceptionManager.Publish(ex)
         Finally
            _mainConnection.Close()
            sqlCommand.Dispose()
            dataAdapter.Dispose()
         End Try
      End Function

      ''' <summary>
      ''' Loads the row of the current kdIndikasi into the fields. Returns the table, empty when no
      ''' row matches, or Nothing when an error was published.
      ''' </summary>
      Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
         ' The lookup key is whatever _kdIndikasi holds at the moment; if it was never set, the
         ' parameter goes as NULL.
         Dim table As DataTable = ExecuteTable("spfm_Indikasi_SelectOne", New SqlParameter("@kdIndikasi", SqlDbType.Char, 6, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdIndikasi))
         ' A Nothing result and an empty table both skip the copy, leaving every field as it was.
         If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            ' Only the first row is read. A DBNull column leaves its field holding its previous
            ' value instead of clearing it.
            With table.Rows(0)
               If Not IsDBNull(.Item("kdIndikasi")) Then _kdIndikasi = CStr(.Item("kdIndikasi"))
               If Not IsDBNull(.Item("nmIndikasi")) Then _nmIndikasi = CStr(.Item("nmIndikasi"))
               ' CBool turns the bit column into a Boolean, which widens implicitly to SqlBoolean,
               ' just as CStr results widen to SqlString.
               If Not IsDBNull(.Item("aktif")) Then _aktif = CBool(.Item("aktif"))
               If Not IsDBNull(.Item("updater")) Then _updater = CStr(.Item("updater"))
            End With
         End If
         Return table
      End Function

      ''' <summary>
      ''' This setter and those of nmIndikasi and Aktif refuse Null; the updater setter does not.
      ''' </summary>
      Public Property kdIndikasi() As SqlTypes.SqlString
         Get
            Return _kdIndikasi
         End Get
         Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
               Throw New ArgumentOutOfRangeException("kdIndikasi", "Active substance code can't be NULL")
            Else
               _kdIndikasi = Value
            End If
         End Set
      End Property

      Public Property nmIndikasi() As SqlTypes.SqlString
         Get
            Return _nmIndikasi
         End Get
         Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
               Throw New ArgumentOutOfRangeException("nmIndikasi", "Active substance name can't be NULL")
            Else
               _nmIndikasi = Value
            End If
         End Set
      End Property

      Public Property Aktif() As SqlTypes.SqlBoolean
         Get
            Return _aktif
         End Get
         Set(ByVal Value As SqlTypes.SqlBoolean)
            If Value.IsNull Then
               Throw New ArgumentOutOfRangeException("Aktif", "Aktif can't be NULL")
            Else
               _aktif = Value
            End If
         End Set
      End Property

      Public Property updater() As SqlTypes.SqlString
         Get
            Return _updater
         End Get
         Set(ByVal Value As SqlTypes.SqlString)
            ' Accepts Null, which Insert and Update then send as NULL for @updater.
            _updater = Value
         End Set
      End Property

   End Class

End Namespace
