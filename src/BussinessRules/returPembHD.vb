' Keeps one header record of table fm_hdreturpemb in private Sql-typed fields and moves it to and
' from the database through stored procedures named spfm_ReturPembHD_*. Callers fill the fields
' through the properties, most of which reject Null, and then call Insert, Update, UpdateDiskon or
' Delete. Each of those builds a fresh SqlCommand on the shared _mainConnection, opens the
' connection, runs one procedure and closes it in Finally. SelectOne goes the other way and loads
' the row for the current NoRetur back into the fields, while SelectAll returns every row.
' NewTransactionNumber and CreateID derive the next key from the highest key the database reports
' for a date. In the methods that build their own command, an exception goes to
' ExceptionManager.Publish instead of being rethrown, and the method then returns its type's
' default value.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data.SqlClient
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Text
Imports DRAVANIX.Common

Namespace BussinessRules
    ''' <summary>
    ''' _mainConnection and ConnectionString are not declared here and come through
    ''' BRInteractionBase. Every method opens and closes that one connection itself, so calls on one
    ''' instance must not overlap.
    ''' </summary>
    Public Class returPembHD
        Inherits BRInteractionBase

        ''' <summary>
        ''' Key of the record, sent by every write method and used by SelectOne to find the row. It
        ''' goes out as a Char(10) parameter, which matches the ten characters NewTransactionNumber
        ''' builds: "RT", two year digits and six counter digits.
        ''' </summary>
        Private _noretur As SqlString
        Private _kdsupplier As SqlString
        Private _nobpb As SqlString
        Private _kdgudang As SqlString
        Private _kdlokasi As SqlString
        Private _catatan As SqlString
        Private _deal As SqlString
        Private _updater As SqlString
        ''' <summary>
        ''' Sent as a DateTime parameter by Insert and Update. The setter refuses Null, so a set
        ''' value always carries a date.
        ''' </summary>
        Private _tgretur As SqlDateTime
        Private _lupdate1 As SqlDateTime
        ''' <summary>
        ''' Filled only by SelectOne. No procedure call in this class sends it, so setting Posting
        ''' changes nothing in the database.
        ''' </summary>
        Private _posting As SqlBoolean
        ''' <summary>
        ''' Sent only by Update, not by Insert, so a newly inserted row gets whatever the insert
        ''' procedure gives that column.
        ''' </summary>
        Private _postingtrm As SqlBoolean
        Private _ppn As SqlBoolean
        ''' <summary>
        ''' Sent as Float with precision 38. Together with _diskonrp it holds the discount data.
        ''' UpdateDiskon changes only _diskonrp in the database.
        ''' </summary>
        Private _diskonpc As SqlDouble
        Private _fppn As SqlDouble
        Private _diskonrp As SqlMoney

        Public Sub New()
            ' // Lakukan Inisialisasi pada saat pertama kali Class ini dipanggil
        End Sub

        ''' <summary>
        ''' Sets the inherited ConnectionString before any command runs. The parameterless
        ''' constructor leaves it to be set later.
        ''' </summary>
        Public Sub New(ByVal strConnectionString As String)
            ConnectionString = strConnectionString
        End Sub

        ''' <summary>
        ''' Sends every header field except the two posting flags to spfm_ReturPembHD_Insert. It
        ''' returns True only when ExecuteNonQuery finishes without an exception. On failure the
        ''' Boolean default False comes back after the error is published.
        ''' </summary>
        Public Overrides Function Insert() As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand

            cmdToExecute.CommandText = "spfm_ReturPembHD_Insert"

            ' // Mulai lakukan proses transaksi networking dengan database server
            cmdToExecute.CommandType = CommandType.StoredProcedure

            ' // Tambahkan parameter-parameter yang dibutuhkan
            cmdToExecute.Connection = _mainConnection
            ' // Lakukan koneksi dengan database dan eksekusi
            Try
                ' The parameters are added inside Try, so an error while building them is
                ' published like a database error. Sizes and types here must agree with the
                ' procedure's declarations, or values such as a longer Catatan are cut or
                ' rejected.
                cmdToExecute.Parameters.Add(New SqlParameter("@snoretur", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noretur))
                cmdToExecute.Parameters.Add(New SqlParameter("@skdsupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdsupplier))
                cmdToExecute.Parameters.Add(New SqlParameter("@datgretur", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tgretur))
                cmdToExecute.Parameters.Add(New SqlParameter("@snobpb", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobpb))
                cmdToExecute.Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
                cmdToExecute.Parameters.Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
                cmdToExecute.Parameters.Add(New SqlParameter("@scatatan", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _catatan))
                cmdToExecute.Parameters.Add(New SqlParameter("@fdiskonpc", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _diskonpc))
                cmdToExecute.Parameters.Add(New SqlParameter("@curdiskonrp", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _diskonrp))
                cmdToExecute.Parameters.Add(New SqlParameter("@bppn", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _ppn))
                cmdToExecute.Parameters.Add(New SqlParameter("@fppn", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _fppn))
                cmdToExecute.Parameters.Add(New SqlParameter("@sdeal", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _deal))
                cmdToExecute.Parameters.Add(New SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _lupdate1))
                cmdToExecute.Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))

                ' The connection is opened only after all parameters are in place, so it stays
                ' open just for the single ExecuteNonQuery.
                _mainConnection.Open()

                cmdToExecute.ExecuteNonQuery()
                ' Return inside Try still runs Finally, so the connection is closed before the
                ' caller sees True.
                Return True
            Catch ex As Exception
                ' // Kirim pesan Error ke Class ExceptionManager
                ExceptionManager.Publish(ex)
            Finally
                ' // Tutup koneksi
                _mainConnection.Close()
                ' Finally runs on success and on failure, closing the shared connection even when
                ' Open itself threw, since closing a closed SqlConnection does nothing.
                cmdToExecute.Dispose()
            End Try
        End Function

        Public Overrides Function Update() As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand

            cmdToExecute.CommandText = "spfm_ReturPembHD_Update"

            ' // Mulai lakukan proses transaksi networking dengan database server
            cmdToExecute.CommandType = CommandType.StoredProcedure

            ' // Tambahkan parameter-parameter yang dibutuhkan
            cmdToExecute.Connection = _mainConnection
            ' // Lakukan koneksi dengan database dan eksekusi
            Try
                cmdToExecute.Parameters.Add(New SqlParameter("@snoretur", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noretur))
                cmdToExecute.Parameters.Add(New SqlParameter("@skdsupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdsupplier))
                cmdToExecute.Parameters.Add(New SqlParameter("@datgretur", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tgretur))
                cmdToExecute.Parameters.Add(New SqlParameter("@snobpb", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobpb))
                cmdToExecute.Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
                cmdToExecute.Parameters.Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
                cmdToExecute.Parameters.Add(New SqlParameter("@scatatan", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _catatan))
                cmdToExecute.Parameters.Add(New SqlParameter("@fdiskonpc", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _diskonpc))
                cmdToExecute.Parameters.Add(New SqlParameter("@curdiskonrp", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _diskonrp))
                cmdToExecute.Parameters.Add(New SqlParameter("@bppn", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _ppn))
                cmdToExecute.Parameters.Add(New SqlParameter("@fppn", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _fppn))
                cmdToExecute.Parameters.Add(New SqlParameter("@sdeal", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _deal))
                cmdToExecute.Parameters.Add(New SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _lupdate1))
                cmdToExecute.Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))
                ' PostingTrm's setter accepts Null, so a Null flag is passed through to the
                ' procedure unchanged.
                cmdToExecute.Parameters.Add(New SqlParameter("@bpostingtrm", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _postingtrm))

                _mainConnection.Open()

                cmdToExecute.ExecuteNonQuery()
                Return True
            Catch ex As Exception
                ' // Kirim pesan Error ke Class ExceptionManager
                ExceptionManager.Publish(ex)
            Finally
                ' // Tutup koneksi
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Sends only the key and _diskonrp, so the other fields may hold anything. Returns False
        ''' after a published error.
        ''' </summary>
        Public Function UpdateDiskon() As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand

            cmdToExecute.CommandText = "spfm_ReturPembHD_UpdateDiskon"

            ' // Mulai lakukan proses transaksi networking dengan database server
            cmdToExecute.CommandType = CommandType.StoredProcedure

            ' // Tambahkan parameter-parameter yang dibutuhkan
            cmdToExecute.Connection = _mainConnection
            ' // Lakukan koneksi dengan database dan eksekusi
            Try
                cmdToExecute.Parameters.Add(New SqlParameter("@snoretur", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noretur))
                ' Money parameter with scale 4. SqlMoney keeps four decimal places, so the value
                ' is sent without rounding.
                cmdToExecute.Parameters.Add(New SqlParameter("@curdiskonrp", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _diskonrp))


                _mainConnection.Open()

                cmdToExecute.ExecuteNonQuery()
                Return True
            Catch ex As Exception
                ' // Kirim pesan Error ke Class ExceptionManager
                ExceptionManager.Publish(ex)
            Finally
                ' // Tutup koneksi
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Identifies the row only by _noretur. Whether detail rows are affected depends on the
        ''' procedure.
        ''' </summary>
        Public Overrides Function Delete() As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand

            cmdToExecute.CommandText = "spfm_ReturPembHD_Delete"

            ' // Mulai lakukan proses transaksi networking dengan database server
            cmdToExecute.CommandType = CommandType.StoredProcedure

            ' // Tambahkan parameter-parameter yang dibutuhkan
            cmdToExecute.Connection = _mainConnection

            ' // Lakukan koneksi dengan database dan eksekusi
            Try
                ' A NoRetur that matches no row still gives True here, because ExecuteNonQuery's
                ' affected-row count is not checked.
                cmdToExecute.Parameters.Add(New SqlParameter("@snoretur", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noretur))
                _mainConnection.Open()
                cmdToExecute.ExecuteNonQuery()
                Return True
            Catch ex As Exception
                ' // Kirim pesan Error ke Class ExceptionManager
                ExceptionManager.Publish(ex)
            Finally
                ' // Tutup koneksi
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Returns every row the procedure yields in a table named fm_hdreturpemb, or Nothing after
        ''' a published error. It does not touch the instance fields.
        ''' </summary>
        Public Overrides Function SelectAll() As DataTable
            Dim cmdToExecute As SqlCommand = New SqlCommand

            cmdToExecute.CommandText = "spfm_ReturPembHD_SelectAll"

            ' // Mulai lakukan proses transaksi networking dengan database server
            cmdToExecute.CommandType = CommandType.StoredProcedure

            ' // Siapkan DataTable untuk menampung hasil Query
            Dim temptable As DataTable = New DataTable("fm_hdreturpemb")
            ' // Siapkan juga SqlDataAdapter sebagai perantara pengisian DataTable 
            Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
            ' // Lakukan koneksi dengan database dan Fill DataTable melalui DataAdapter
            cmdToExecute.Connection = _mainConnection

            Try
                _mainConnection.Open()
                ' The connection is opened explicitly, so Fill uses it as it is and Finally is
                ' what closes it.
                adapter.Fill(temptable)
                ' The DataTable is disconnected, so it remains usable after Finally closes the
                ' connection and disposes the adapter.
                Return temptable
            Catch ex As Exception
                ' // Kirim pesan Error ke Class ExceptionManager
                ExceptionManager.Publish(ex)
            Finally
                ' // Tutup koneksi
                _mainConnection.Close()
                cmdToExecute.Dispose()
                adapter.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Loads the row of the current NoRetur into the fields. Returns the table, empty when no
        ''' row matches, or Nothing when an error was published.
        ''' </summary>
        Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
            ' Looks up the row by the current _noretur, so NoRetur must be set before the call.
            ' The recStatus argument is not used by this method.
            Dim table As DataTable = ExecuteTable("spfm_ReturPembHD_SelectOne", New SqlParameter("@snoretur", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noretur))
            ' When no row matches or the call failed, the fields keep their earlier values.
            If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                With table.Rows(0)
                    ' Each column is copied only when it is not DBNull. A Null column leaves the
                    ' field holding its previous value rather than clearing it.
                    If Not IsDBNull(.Item("noretur")) Then _noretur = CStr(.Item("noretur"))
                    If Not IsDBNull(.Item("kdsupplier")) Then _kdsupplier = CStr(.Item("kdsupplier"))
                    ' CDate gives a DateTime, which converts implicitly to SqlDateTime for the
                    ' field.
                    If Not IsDBNull(.Item("tgretur")) Then _tgretur = CDate(.Item("tgretur"))
                    If Not IsDBNull(.Item("nobpb")) Then _nobpb = CStr(.Item("nobpb"))
                    If Not IsDBNull(.Item("kdgudang")) Then _kdgudang = CStr(.Item("kdgudang"))
                    If Not IsDBNull(.Item("kdlokasi")) Then _kdlokasi = CStr(.Item("kdlokasi"))
                    If Not IsDBNull(.Item("catatan")) Then _catatan = CStr(.Item("catatan"))
                    If Not IsDBNull(.Item("diskonpc")) Then _diskonpc = CDbl(.Item("diskonpc"))
                    ' CDec gives a Decimal, which converts implicitly to SqlMoney.
                    If Not IsDBNull(.Item("diskonrp")) Then _diskonrp = CDec(.Item("diskonrp"))
                    If Not IsDBNull(.Item("ppn")) Then _ppn = CBool(.Item("ppn"))
                    If Not IsDBNull(.Item("fppn")) Then _fppn = CDbl(.Item("fppn"))
                    If Not IsDBNull(.Item("deal")) Then _deal = CStr(.Item("deal"))
                    If Not IsDBNull(.Item("lupdate1")) Then _lupdate1 = CDate(.Item("lupdate1"))
                    If Not IsDBNull(.Item("updater")) Then _updater = CStr(.Item("updater"))
                    If Not IsDBNull(.Item("postingtrm")) Then _postingtrm = CBool(.Item("postingtrm"))
                    If Not IsDBNull(.Item("posting")) Then _posting = CBool(.Item("posting"))
                End With
            End If
            Return table
        End Function

        ''' <summary>
        ''' Asks spfm_ReturPembHD_GetMaxNoRetur for the highest key for tglTrans and returns the
        ''' next one as "RT", the two-digit year of tglTrans and a six-digit counter. If the query
        ''' returns no rows or throws, the property ends without a Return and yields the default
        ''' SqlString.
        ''' </summary>
        Public ReadOnly Property NewTransactionNumber(ByVal tglTrans As DateTime) As SqlString
            Get
                Dim MaxNoBPB As String
                Dim result As String
                Dim intprmTemp As Integer
                Dim cmdToExecute As SqlCommand = New SqlCommand
                Dim StrSQL As StringBuilder = New StringBuilder()
                cmdToExecute.CommandText = "spfm_ReturPembHD_GetMaxNoRetur"

                ' // Mulai lakukan proses transaksi networking dengan database server
                cmdToExecute.CommandType = CommandType.StoredProcedure

                ' // Siapkan DataTable untuk menampung hasil Query
                Dim temptable As DataTable = New DataTable("fm_hdreturpemb")
                ' // Siapkan juga SqlDataAdapter sebagai perantara pengisian DataTable 
                Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                ' // Lakukan koneksi dengan database dan Fill DataTable melalui DataAdapter
                cmdToExecute.Connection = _mainConnection
                Try
                    ' tglTrans is the only input. The procedure decides which existing numbers
                    ' count as belonging to that date.
                    cmdToExecute.Parameters.Add(New SqlParameter("@datgltrans", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, tglTrans))
                    _mainConnection.Open()
                    adapter.Fill(temptable)
                    ' // Cek apabila ada isi-nya
                    If (temptable.Rows.Count > 0) Then
                        ' CStr on a DBNull column throws InvalidCastException. That is caught
                        ' below, so the property then returns the default value instead of a
                        ' number.
                        MaxNoBPB = CStr(temptable.Rows(0)("noReturMax"))
                        ' An empty or all-blank maximum is treated as no earlier number, so the
                        ' counter starts at one.
                        If Len(Trim(MaxNoBPB)) > 0 Then
                            ' Only the last six characters are read as the counter. For a maximum
                            ' of "RT24000041", Right gives "000041", CInt gives 41 and intprmTemp
                            ' becomes 42. Non-digit characters in those six make CInt throw, which
                            ' ends in the catch.
                            intprmTemp = CInt(Right(MaxNoBPB.Trim(), 6)) + 1
                            ' The leading 0 in "0#####" forces six digits, so 42 becomes "000042"
                            ' and the key is "RT" & yy & "000042". A counter above 999999 prints
                            ' seven digits and the key grows past ten characters.
                            result = "RT" & Format(tglTrans, "yy") & Format(intprmTemp, "0#####")
                        Else
                            ' First number for the year: Format(1, "0#####") gives "000001".
                            result = "RT" & Format(tglTrans, "yy") & Format(1, "0#####")
                        End If
                        ' Returning inside Try still runs Finally, so the connection is closed and
                        ' the command and adapter are disposed before the caller gets the number.
                        Return New SqlString(result)
                    End If
                Catch ex As Exception
                    ' // Kirim pesan Error ke Class ExceptionManager
                    ExceptionManager.Publish(ex)
                Finally
                    ' // Tutup koneksi
                    _mainConnection.Close()
                    cmdToExecute.Dispose()
                    ' The adapter is disposed after the command. Disposing both does not affect a
                    ' result already copied into result.
                    adapter.Dispose()

                End Try
            End Get
        End Property

        ''' <summary>
        ''' The next return number for tglTrans, the same as NewTransactionNumber.
        ''' </summary>
        Public Function CreateID(ByVal tglTrans As DateTime) As SqlString
            Return NewTransactionNumber(tglTrans)
        End Function

        ''' <summary>
        ''' All the Null-checking setters follow this pattern. A Null value throws
        ''' ArgumentOutOfRangeException with the property name and leaves the field unchanged. Only
        ''' setting through the property is checked, so SelectOne and the constructors can still
        ''' leave a field Null.
        ''' </summary>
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

        Public Property TgRetur() As SqlDateTime
            Get
                Return _tgretur
            End Get
            Set(ByVal Value As SqlDateTime)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("TgRetur", "Tgretur can't be NULL")
                Else
                    _tgretur = Value
                End If
            End Set
        End Property

        Public Property NoBPB() As SqlString
            Get
                Return _nobpb
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("NoBPB", "NoBPB can't be NULL")
                Else
                    _nobpb = Value
                End If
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

        Public Property Diskonpc() As SqlDouble
            Get
                Return _diskonpc
            End Get
            Set(ByVal Value As SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Diskonpc", "Diskonpc can't be NULL")
                Else
                    _diskonpc = Value
                End If
            End Set
        End Property

        Public Property Diskonrp() As SqlMoney
            Get
                Return _diskonrp
            End Get
            Set(ByVal Value As SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Diskonrp", "Diskonrp can't be NULL")
                Else
                    _diskonrp = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Unlike most setters, this one stores Null without complaint, and Insert and Update send
        ''' it as given.
        ''' </summary>
        Public Property Ppn() As SqlBoolean
            Get
                Return _ppn
            End Get
            Set(ByVal Value As SqlBoolean)
                _ppn = Value
            End Set
        End Property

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

        Public Property Deal() As SqlString
            Get
                Return _deal
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Deal", "Deal can't be NULL")
                Else
                    _deal = Value
                End If
            End Set
        End Property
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

        ''' <summary>
        ''' Accepts Null. The value is only kept on the instance, because no method here sends
        ''' _posting to the database.
        ''' </summary>
        Public Property Posting() As SqlBoolean
            Get
                Return _posting
            End Get
            Set(ByVal value As SqlBoolean)
                _posting = value
            End Set
        End Property

        ''' <summary>
        ''' Accepts Null. Only Update reads this value.
        ''' </summary>
        Public Property PostingTrm() As SqlBoolean
            Get
                Return _postingtrm
            End Get
            Set(ByVal value As SqlBoolean)
                _postingtrm = value
            End Set
        End Property

    End Class
End Namespace
