' Maps two purchase-distribution tables onto stored procedures: DsPurchaseHD holds header rows and
' dspurchaseDt holds the detail lines filed under a header number. Callers first set an object's
' properties, most of whose setters reject null, and then call Insert, Update, Delete or
' SelectAll. Each call builds a SqlCommand for a fixed spfm_ procedure, copies the private fields
' into typed input parameters, opens the shared connection, runs the command and closes the
' connection in Finally. Errors go to ExceptionManager.Publish and are not rethrown, so callers
' see failure only as a False or Nothing result. NewTransactionNumber on the header builds the
' next DS-prefixed number from the stored maximum.
Imports DRAVANIX.Common
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports System.Text

Namespace BussinessRules
''' <summary>
''' Detail-line entity whose fields are set through properties and then read by each database
''' method. No method clears the fields, so one instance can be reused for several calls in a row.
''' </summary>
Public Class dspurchaseDt
    Inherits BRInteractionBase
#Region "Members Variable Of Properties"
    ''' <summary>
    ''' Header number that ties the line to its header. It is the only value DeleteByNoDistribusi
    ''' sends, and Delete sends it together with _counter.
    ''' </summary>
    Private _nodspurchase As SqlString
    Private _noterima As SqlString
    Private _kdBarang As SqlString
    Private _satuan As SqlString
    Private _updater As SqlString
    Private _qty As SqlDouble
    Private _faktor As SqlDouble
    Private _harga As SqlDouble
    Private _hpr As SqlDouble
    Private _expired As SqlDateTime
    Private _update1 As SqlDateTime
    ''' <summary>
    ''' GUID sent with the header number in Insert, Update and Delete. Unlike most fields, its
    ''' setter accepts null.
    ''' </summary>
    Private _counter As SqlGuid
    Private _Ex As Global.System.Data.SqlClient.SqlException
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Sets no connection string here, unlike the overload below.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Stores the given connection string through the inherited ConnectionString property before
    ''' any command is built.
    ''' </summary>
    Public Sub New(ByVal strConnectionString As String)
        MyBase.New()
        Me.ConnectionString = strConnectionString
    End Sub
#End Region

#Region "Insert"
    ''' <summary>
    ''' Sends the nine current field values to spfm_DsPurchaseDT_Insert and returns True once
    ''' ExecuteNonQuery completes. On any exception the error is published and the function leaves
    ''' the Try with no Return, so it yields the Boolean default False.
    ''' </summary>
    Public Overrides Function Insert() As Boolean
        'membuat objek command
        Dim cmd As New SqlCommand
        cmd.CommandText = "spfm_DsPurchaseDT_Insert"
        cmd.CommandType = CommandType.StoredProcedure
        ' Every method opens this same shared connection, and opening an already open
        ' SqlConnection throws. That is why each method must close it in Finally before the next
        ' call.
        cmd.Connection = _mainConnection

        Try
            'paramaterisasi property terhadap argument stored procedure
            cmd.Parameters.Add(New SqlParameter("@snodspurchase", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nodspurchase))
            ' Values are the private fields as they stand, so properties that were never set go
            ' out as their structure defaults. Counter and expired may also carry an explicit
            ' null, because their setters do no check.
            cmd.Parameters.Add(New SqlParameter("@guidCounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))
            cmd.Parameters.Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdBarang))
            cmd.Parameters.Add(New SqlParameter("@fqty", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qty))
            cmd.Parameters.Add(New SqlParameter("@fharga", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _harga))
            cmd.Parameters.Add(New SqlParameter("@ffaktor", SqlDbType.Float, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _faktor))
            cmd.Parameters.Add(New SqlParameter("@ssatuan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _satuan))
            cmd.Parameters.Add(New SqlParameter("@fhpr", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _hpr))
            ' expired is the only date sent for a detail line and the only one here that may be
            ' null.
            cmd.Parameters.Add(New SqlParameter("@daexpired", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _expired))

            'membuka koneksi
            _mainConnection.Open()
            ' The affected-row count from ExecuteNonQuery is discarded. True therefore means the
            ' procedure ran without error, not that a row was written.
            cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            'jika terjadi error, maka akan dipanggil class ExceptionManager
            ExceptionManager.Publish(ex)
        Finally
            ' Runs after Return True as well as after a published error. Closing a connection that
            ' never opened does not throw.
            _mainConnection.Close()
            cmd.Dispose()
        End Try
    End Function
#End Region

#Region "Update"
    ''' <summary>
    ''' Uses the same nine parameters and the same flow as Insert, sent to spfm_DsPurchaseDT_Update.
    ''' Adding a detail field needs matching changes in both parameter lists.
    ''' </summary>
    Public Overrides Function Update() As Boolean
        Dim cmd As New SqlCommand
        cmd.CommandText = "spfm_DsPurchaseDT_Update"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = _mainConnection

        Try
            'paramaterisasi property terhadap argument stored procedure


            cmd.Parameters.Add(New SqlParameter("@snodspurchase", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nodspurchase))
            cmd.Parameters.Add(New SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))
            cmd.Parameters.Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdBarang))
            cmd.Parameters.Add(New SqlParameter("@fqty", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qty))
            cmd.Parameters.Add(New SqlParameter("@fharga", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _harga))
            cmd.Parameters.Add(New SqlParameter("@ffaktor", SqlDbType.Float, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _faktor))
            cmd.Parameters.Add(New SqlParameter("@ssatuan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _satuan))
            cmd.Parameters.Add(New SqlParameter("@fhpr", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _hpr))
            cmd.Parameters.Add(New SqlParameter("@daexpired", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _expired))

            'membuka koneksi
            _mainConnection.Open()
            ' As in Insert, a procedure that matches no row still produces True, since the row
            ' count is not checked.
            cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            'jika terjadi error, maka akan dipanggil class ExceptionManager
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmd.Dispose()
        End Try
    End Function
#End Region

#Region "Delete"
    ''' <summary>
    ''' Sends only the header number and Counter. Those two properties are all that must be set
    ''' before the call; the other fields are ignored.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        Dim cmd As New SqlCommand

        cmd.CommandText = "spfm_DsPurchaseDT_Delete"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = _mainConnection

        Try            'paramaterisasi property terhadap argument stored procedure
            cmd.Parameters.Add(New SqlParameter("@snodspurchase", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nodspurchase))
            cmd.Parameters.Add(New SqlParameter("@guidCounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))

            'membuka koneksi
            _mainConnection.Open()
            cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            'jika terjadi error, maka akan dipanggil class ExceptionManager
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Sends only the header number, with no Counter, unlike Delete. It returns False after
    ''' publishing an error.
    ''' </summary>
    Public Function DeleteByNoDistribusi() As Boolean
        Dim cmd As New SqlCommand

        cmd.CommandText = "spfm_DsPurchaseDT_DeleteByNoDistribusi"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = _mainConnection

        Try
            cmd.Parameters.Add(New SqlParameter("@snodspurchase", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nodspurchase))

            'membuka koneksi
            _mainConnection.Open()
            cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            'jika terjadi error, maka akan dipanggil class ExceptionManager
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmd.Dispose()
        End Try
    End Function
#End Region

#Region "Select"
    ''' <summary>
    ''' Fills a DataTable named fm_distribusidt from spfm_DsPurchaseDT_SelectAll, which takes no
    ''' parameters. After an error it publishes and returns Nothing, so callers must check the
    ''' result before using it.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable
        Dim cmd As New SqlCommand
        cmd.CommandText = "spfm_DsPurchaseDT_SelectAll"
        cmd.CommandType = CommandType.StoredProcedure

        Dim dtbResult As New DataTable("fm_distribusidt")
        ' The adapter is built before the connection is assigned. This works because the adapter
        ' keeps the command object itself as its SelectCommand and reads its connection only when
        ' Fill runs.
        Dim adapter As New SqlDataAdapter(cmd)
        cmd.Connection = _mainConnection

        Try
            'membuka koneksi
            _mainConnection.Open()
            ' The connection was opened explicitly, so Fill leaves it open, and the Finally block
            ' then closes it on both paths.
            adapter.Fill(dtbResult)
            Return dtbResult
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmd.Dispose()
            adapter.Dispose()
        End Try
    End Function

#End Region

#Region "Properties"
    ''' <summary>
    ''' Setters for required fields throw ArgumentOutOfRangeException on null. A bad value is
    ''' rejected at assignment rather than at the database call, and the field keeps its earlier
    ''' value.
    ''' </summary>
    Public Property nodspurchase() As SqlString
        Get
            Return _nodspurchase
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("nodspurchase", "nodspurchase can't be NULL")
            End If
            _nodspurchase = Value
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
    ''' <summary>
    ''' No null check here: a null Counter is accepted and passed unchanged to Insert, Update and
    ''' Delete.
    ''' </summary>
    Public Property Counter() As SqlGuid
        Get
            Return _counter
        End Get
        Set(ByVal Value As SqlGuid)
            _counter = Value
        End Set
    End Property

    Public Property KdBarang() As SqlString
        Get
            Return _kdBarang
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("KdBarang", "KdBarang can't be NULL")
            End If
            _kdBarang = Value
        End Set
    End Property

    ''' <summary>
    ''' Qty, Harga, faktor and Hpr are sent as SQL Float. Only null is rejected, so zero or negative
    ''' amounts pass through unchecked.
    ''' </summary>
    Public Property Qty() As SqlDouble
        Get
            Return _qty
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Qty", "Qty can't be NULL")
            End If
            _qty = Value
        End Set
    End Property

    Public Property Harga() As SqlDouble
        Get
            Return _harga
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Harga", "Harga can't be NULL")
            End If
            _harga = Value
        End Set
    End Property

    Public Property satuan() As SqlString
        Get
            Return _satuan
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("satuan", "satuan can't be NULL")
            End If
            _satuan = Value
        End Set
    End Property
    Public Property faktor() As SqlDouble
        Get
            Return _faktor
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("faktor", "faktor can't be NULL")
            End If
            _faktor = Value
        End Set
    End Property
    Public Property Hpr() As SqlDouble
        Get
            Return _hpr
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Hpr", "Hpr can't be NULL")
            End If
            _hpr = Value
        End Set
    End Property
    Public Property expired() As SqlDateTime
        Get
            Return _expired
        End Get
        Set(ByVal Value As SqlDateTime)
            _expired = Value
        End Set
    End Property


#End Region
End Class

''' <summary>
''' Header entity holding one distribution's number, NoTerima, tgldistribusi and two
''' kdgudang/kdlokasi pairs. It also generates the next header number from the stored maximum.
''' </summary>
Public Class DsPurchaseHD
    Inherits BRInteractionBase
#Region "Members Variable Of Properties"
    ''' <summary>
    ''' Header key and the only value Delete sends. The format NewTransactionNumber produces fills
    ''' its Char(10) parameter: two letters, two year digits and six sequence digits.
    ''' </summary>
    Private _NoDsPurchase As SqlString
    Private _noterima As SqlString
    Private _kdgudang As SqlString
    Private _kdlokasi As SqlString
    ''' <summary>
    ''' The second kdgudang/kdlokasi pair goes out alongside the first as separate Char(5)
    ''' parameters.
    ''' </summary>
    Private _kdgudang2 As SqlString
    Private _kdlokasi2 As SqlString
    Private _updater As SqlString
    Private _tgldistribusi As SqlDateTime
    Private _lupdate1 As SqlDateTime
    Private _posting As SqlBoolean
#End Region

#Region "Constructor"
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal strConnectionString As String)
        MyBase.New()
        Me.ConnectionString = strConnectionString
    End Sub
#End Region

#Region "Insert"
    ''' <summary>
    ''' Sends nine header fields to spfm_DsPurchaseHD_Insert. It returns True after execution, or
    ''' False after a published error, and closes the connection in Finally either way.
    ''' </summary>
    Public Overrides Function Insert() As Boolean
        'membuat objek command
        Dim cmd As New SqlCommand
        cmd.CommandText = "spfm_DsPurchaseHD_Insert"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = _mainConnection

        Try
            'paramaterisasi property terhadap argument stored procedure
            cmd.Parameters.Add(New SqlParameter("@sNoDsPurchase", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _NoDsPurchase))
            cmd.Parameters.Add(New SqlParameter("@snoterima", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noterima))
            cmd.Parameters.Add(New SqlParameter("@dtgldistribusi", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _tgldistribusi))
            ' Warehouse and location codes are declared Char(5), half the width of the numbers and
            ' of updater.
            cmd.Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
            cmd.Parameters.Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
            cmd.Parameters.Add(New SqlParameter("@skdgudang2", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang2))
            cmd.Parameters.Add(New SqlParameter("@skdlokasi2", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi2))
            ' lupdate1 and updater have unchecked setters, so these two may reach the procedure as
            ' null.
            cmd.Parameters.Add(New SqlParameter("@dlupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _lupdate1))
            cmd.Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))

            'membuka koneksi
            _mainConnection.Open()
            cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            'jika terjadi error, maka akan dipanggil class ExceptionManager
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmd.Dispose()
        End Try
    End Function
#End Region

#Region "Update"
    ''' <summary>
    ''' Uses the same parameter list as Insert, sent to spfm_DsPurchaseHD_Update. Keep the two lists
    ''' in step when a header field is added.
    ''' </summary>
    Public Overrides Function Update() As Boolean
        Dim cmd As New SqlCommand
        cmd.CommandText = "spfm_DsPurchaseHD_Update"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = _mainConnection

        Try
            'paramaterisasi property terhadap argument stored procedure
            cmd.Parameters.Add(New SqlParameter("@sNoDsPurchase", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _NoDsPurchase))
            cmd.Parameters.Add(New SqlParameter("@snoterima", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noterima))
            cmd.Parameters.Add(New SqlParameter("@dtgldistribusi", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _tgldistribusi))
            cmd.Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
            cmd.Parameters.Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
            cmd.Parameters.Add(New SqlParameter("@skdgudang2", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang2))
            cmd.Parameters.Add(New SqlParameter("@skdlokasi2", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi2))
            cmd.Parameters.Add(New SqlParameter("@dlupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _lupdate1))
            cmd.Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))

            'membuka koneksi
            _mainConnection.Open()
            cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            'jika terjadi error, maka akan dipanggil class ExceptionManager
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmd.Dispose()
        End Try
    End Function
#End Region

#Region "Delete"
    ''' <summary>
    ''' Deletes by NoDsPurchase alone. This method makes no call on dspurchaseDt.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        Dim cmd As New SqlCommand

        cmd.CommandText = "spfm_DsPurchaseHD_Delete"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = _mainConnection

        Try            'paramaterisasi property terhadap argument stored procedure
            cmd.Parameters.Add(New SqlParameter("@sNoDsPurchase", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _NoDsPurchase))
            'membuka koneksi
            _mainConnection.Open()
            cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            'jika terjadi error, maka akan dipanggil class ExceptionManager
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmd.Dispose()
        End Try
    End Function
#End Region

#Region "Select"
    ''' <summary>
    ''' Follows the same pattern as the detail SelectAll, using spfm_DsPurchaseHD_SelectAll and a
    ''' table named fm_distribusihd. It returns Nothing after an error.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable
        Dim cmd As New SqlCommand
        cmd.CommandText = "spfm_DsPurchaseHD_SelectAll"
        cmd.CommandType = CommandType.StoredProcedure

        Dim dtbResult As New DataTable("fm_distribusihd")
        Dim adapter As New SqlDataAdapter(cmd)
        cmd.Connection = _mainConnection

        Try
            'membuka koneksi
            _mainConnection.Open()
            adapter.Fill(dtbResult)
            Return dtbResult
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmd.Dispose()
            adapter.Dispose()
        End Try
    End Function

#End Region

#Region "Select Max"
    ''' <summary>
    ''' Reads the highest stored number for the given date from spfm_DsPurchaseHD_GetMaxNoDsPurchase
    ''' and returns the next one as DS, then the two-digit year of tglTrans, then a six-digit
    ''' sequence. The year comes from tglTrans, not from the stored number, and only the last six
    ''' characters of the maximum are parsed.
    ''' </summary>
    Public ReadOnly Property NewTransactionNumber(ByVal tglTrans As DateTime) As SqlString
        Get
            'Membuat objek command
            Dim cmd As New SqlCommand
            Dim strLastNo As String
            Dim strNewNo As String
            Dim sstr As New StringBuilder

            'Menentukan stored procedure yang digunakan oleh command'
            cmd.CommandText = "spfm_DsPurchaseHD_GetMaxNoDsPurchase"
            'Menentukan type dari commandText dimana ada 2 : storedProcedure dan Text'
            cmd.CommandType = CommandType.StoredProcedure
            'Membuat objek pendampingan data dengan menyimpan dalam memory'
            Dim dtbResult As New DataTable("fm_dspurchasehd")
            Dim adapter As New SqlDataAdapter(cmd)
            cmd.Connection = _mainConnection

            Try
                'Parameterisasi nilai property terhadap parameter stored procedure'
                cmd.Parameters.Add(New SqlParameter("@datgltrans", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, tglTrans))

                'Membuka koneksi'
                _mainConnection.Open()
                'Mengambil data ke dalam DataTable'
                adapter.Fill(dtbResult)

                ' If no row comes back, the If is skipped and the getter ends without a Return, so
                ' the caller gets the SqlString default rather than a number. The same happens
                ' after a published exception.
                If dtbResult.Rows.Count > 0 Then
                    ' Reads the NoDsPurchaseMax column of the first row as a String. A blank or
                    ' whitespace-only value is treated as starting a new sequence.
                    strLastNo = CType(dtbResult.Rows(0)("NoDsPurchaseMax"), String)
                    If (Len(Trim(strLastNo)) > 0) Then
                        ' Example: a maximum of DS + YY + 000041 gives 000041 from Right, which
                        ' CInt turns into 41; adding one gives 42, and format 0##### pads it to
                        ' 000042, so the result is DS + YY + 000042. A maximum ending in 999999
                        ' yields 1000000, seven digits, which makes an eleven-character number.
                        ' Non-numeric trailing characters make CInt throw, and that error is
                        ' published.
                        strNewNo = "DS" & Format(tglTrans, "yy") & Format(CInt(Right(strLastNo.Trim, 6)) + 1, "0#####")
                    Else
                        ' An empty maximum starts the sequence at 000001 under the year of
                        ' tglTrans.
                        strNewNo = "DS" & Format(tglTrans, "yy") & Format(1, "0#####")
                    End If

                    Return New SqlString(strNewNo)
                End If

            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                ' Closes and disposes on every path, including the early Return of the new number.
                _mainConnection.Close()
                cmd.Dispose()
                adapter.Dispose()
            End Try
        End Get
    End Property
#End Region

#Region "Properties"
    ''' <summary>
    ''' The setter rejects null but does not check length, although the commands declare this value
    ''' Char(10).
    ''' </summary>
    Public Property NoDsPurchase() As SqlString
        Get
            Return _NoDsPurchase
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("NoDsPurchase", "NoDsPurchase can't be NULL")
            End If
            _NoDsPurchase = Value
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
    Public Property tgldistribusi() As SqlDateTime
        Get
            Return _tgldistribusi
        End Get
        Set(ByVal Value As SqlDateTime)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("tgldistribusi", "tgldistribusi can't be NULL")
            End If
            _tgldistribusi = Value
        End Set
    End Property

    Public Property kdgudang() As SqlString

        Get
            Return _kdgudang
        End Get

        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("kdgudang", "gudang can't be NULL")
            End If
            _kdgudang = Value
        End Set

    End Property

    Public Property kdlokasi() As SqlString

        Get
            Return _kdlokasi
        End Get

        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("kdlokasi", "lokasi can't be NULL")
            End If
            _kdlokasi = Value
        End Set

    End Property

    Public Property kdgudang2() As SqlString

        Get
            Return _kdgudang2
        End Get

        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("kdgudang2", "gudang2 can't be NULL")
            End If
            _kdgudang2 = Value
        End Set

    End Property

    Public Property kdlokasi2() As SqlString

        Get
            Return _kdlokasi2
        End Get

        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("kdlokasi2", "kdlokasi2 can't be NULL")
            End If
            _kdlokasi2 = Value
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

    ''' <summary>
    ''' updater and lupdate1 have no null check, unlike the identifying header fields.
    ''' </summary>
    Public Property updater() As SqlString
        Get
            Return _updater
        End Get
        Set(ByVal Value As SqlString)
            _updater = Value
        End Set

    End Property
    Public Property lupdate1() As SqlDateTime
        Get
            Return _lupdate1
        End Get
        Set(ByVal Value As SqlDateTime)
            _lupdate1 = Value
        End Set
    End Property


#End Region
End Class
End Namespace
