' Maps one record of the fm_hdpenjc data onto typed SqlTypes fields and moves it to and from SQL
' Server through stored procedures, using a ten-character Nobukti as the key. Callers fill the
' fields through the properties, then call Insert, Update, Void or one of the deletes. Each of
' these builds a fresh command from the fields, opens the inherited _mainConnection, runs the
' command and closes the connection again. SelectOne goes the other way, copying the row found for
' the current Nobukti back into the fields. NewTransactionNumber builds the next document number
' from the highest number the database reports. A trailing group of properties with no null checks
' holds further values that callers can set freely.
Imports System
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports DRAVANIX.Common
Imports DRAVANIX.SystemFrameWork
Imports System.Text


Namespace BussinessRules
''' <summary>
''' No public method here lets a database error escape: each failure is passed to
''' ExceptionManager.Publish. The method then falls through to its end, giving False for the Boolean
''' methods and Nothing for the table methods.
''' </summary>
Public Class penjcHd
    Inherits BRInteractionBase


    Public Sub New()

    End Sub


    ''' <summary>
    ''' Stores the connection string on the inherited ConnectionString property; the parameterless
    ''' constructor leaves that property as the base class sets it.
    ''' </summary>
    Public Sub New(ByVal strConnectionString As String)
        ConnectionString = strConnectionString
    End Sub

    ''' <summary>
    ''' Sends all fifteen stored fields as input parameters, with the same names and types as
    ''' Update, so a column change must be made in both methods.
    ''' </summary>
    Public Overrides Function Insert() As Boolean
        Dim SQLCmd As SqlClient.SqlCommand = New SqlClient.SqlCommand
        SQLCmd.CommandText = "dbo.[spfm_hdpenjc_Insert]"
        SQLCmd.CommandType = CommandType.StoredProcedure
        SQLCmd.Connection = _mainConnection
        Try
            ' Parameters are bound by name, so their order does not matter to the procedure. Sizes
            ' follow the column widths, e.g. Char 20 for @nofpajak and Char 10 for @nobukti. The
            ' Proposed row version and empty source column only matter to a data adapter; here the
            ' value is given directly.
            SQLCmd.Parameters.Add(New SqlClient.SqlParameter("@nofpajak", SqlDbType.Char, 20, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nofpajak))
            ' Precision 23 and scale 3 are the digit counts of the SQL datetime type; the field
            ' value is passed as it stands.
            SQLCmd.Parameters.Add(New SqlClient.SqlParameter("@tglfpajak", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _tglfpajak))
            SQLCmd.Parameters.Add(New SqlClient.SqlParameter("@ppn", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _ppn))
            SQLCmd.Parameters.Add(New SqlClient.SqlParameter("@keterangan", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _keterangan))
            SQLCmd.Parameters.Add(New SqlClient.SqlParameter("@lupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _lupdate1))
            SQLCmd.Parameters.Add(New SqlClient.SqlParameter("@updater", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _updater))
            SQLCmd.Parameters.Add(New SqlClient.SqlParameter("@batal", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _batal))
            SQLCmd.Parameters.Add(New SqlClient.SqlParameter("@nobukti", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nobukti))
            SQLCmd.Parameters.Add(New SqlClient.SqlParameter("@tgl", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _tgl))
            SQLCmd.Parameters.Add(New SqlClient.SqlParameter("@kdCustomer", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdCustomer))
            SQLCmd.Parameters.Add(New SqlClient.SqlParameter("@kdLokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdLokasi))
            SQLCmd.Parameters.Add(New SqlClient.SqlParameter("@kdGudang", SqlDbType.Char, 5, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdGudang))
            ' Posting, Fppn and noSp are the only fields sent here whose setters accept null, so
            ' these three may reach the procedure as SQL NULL.
            SQLCmd.Parameters.Add(New SqlClient.SqlParameter("@posting", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _posting))
            SQLCmd.Parameters.Add(New SqlClient.SqlParameter("@fppn", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _fppn))
            SQLCmd.Parameters.Add(New SqlClient.SqlParameter("@nosp", SqlDbType.VarChar, 20, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nosp))
            ' The connection is opened only after every parameter is built, so a failure while
            ' adding parameters skips the Open. The Finally block still calls Close, which does
            ' nothing on a closed connection.
            _mainConnection.Open()
            SQLCmd.ExecuteNonQuery()
            ' Returning inside the Try still runs the Finally block before control leaves, so the
            ' connection is closed on success as well as on failure.
            Return True
        Catch ex As Exception
            ' After publishing, control leaves the Catch and reaches End Function without a
            ' Return, so the caller gets False.
            ExceptionManager.Publish(ex)
        Finally
            ' _mainConnection is shared by every method of the instance. If it is already open
            ' when another method calls Open, that call throws and is published, so calls on one
            ' instance must not overlap.
            _mainConnection.Close()
            SQLCmd.Dispose() 'dispose commad setelah digunakan
        End Try
    End Function

    Public Overrides Function Update() As Boolean
        Dim SQLCmd As SqlClient.SqlCommand = New SqlClient.SqlCommand
        SQLCmd.CommandText = "dbo.[spfm_hdpenjc_Update]"
        SQLCmd.CommandType = CommandType.StoredProcedure
        SQLCmd.Connection = _mainConnection
        Try
            SQLCmd.Parameters.Add(New SqlClient.SqlParameter("@nofpajak", SqlDbType.Char, 20, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nofpajak))
            SQLCmd.Parameters.Add(New SqlClient.SqlParameter("@tglfpajak", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _tglfpajak))
            SQLCmd.Parameters.Add(New SqlClient.SqlParameter("@ppn", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _ppn))
            SQLCmd.Parameters.Add(New SqlClient.SqlParameter("@keterangan", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _keterangan))
            SQLCmd.Parameters.Add(New SqlClient.SqlParameter("@lupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _lupdate1))
            SQLCmd.Parameters.Add(New SqlClient.SqlParameter("@updater", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _updater))
            SQLCmd.Parameters.Add(New SqlClient.SqlParameter("@batal", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _batal))
            SQLCmd.Parameters.Add(New SqlClient.SqlParameter("@nobukti", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nobukti))
            SQLCmd.Parameters.Add(New SqlClient.SqlParameter("@tgl", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _tgl))
            SQLCmd.Parameters.Add(New SqlClient.SqlParameter("@kdCustomer", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdCustomer))
            SQLCmd.Parameters.Add(New SqlClient.SqlParameter("@kdLokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdLokasi))
            SQLCmd.Parameters.Add(New SqlClient.SqlParameter("@kdGudang", SqlDbType.Char, 5, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdGudang))
            SQLCmd.Parameters.Add(New SqlClient.SqlParameter("@posting", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _posting))
            SQLCmd.Parameters.Add(New SqlClient.SqlParameter("@fppn", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _fppn))
            SQLCmd.Parameters.Add(New SqlClient.SqlParameter("@nosp", SqlDbType.VarChar, 20, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nosp))
            _mainConnection.Open()
            SQLCmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            SQLCmd.Dispose() 'dispose commad setelah digunakan
        End Try
    End Function

    Public Function Void() As Boolean
        Dim SQLCmd As SqlClient.SqlCommand = New SqlClient.SqlCommand
        SQLCmd.CommandText = "dbo.[spfm_PenjC_Void]"
        SQLCmd.CommandType = CommandType.StoredProcedure
        SQLCmd.Connection = _mainConnection
        Try
            SQLCmd.Parameters.Add(New SqlClient.SqlParameter("@batal", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _batal))
            SQLCmd.Parameters.Add(New SqlClient.SqlParameter("@nobukti", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nobukti))
            _mainConnection.Open()
            SQLCmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            SQLCmd.Dispose() 'dispose commad setelah digunakan
        End Try
    End Function

    Public Overrides Function Delete() As Boolean
        Dim SQLCmd As SqlClient.SqlCommand = New SqlClient.SqlCommand
        SQLCmd.CommandText = "dbo.[spfm_hdpenjc_Delete]"
        SQLCmd.CommandType = CommandType.StoredProcedure
        SQLCmd.Connection = _mainConnection
        Try
            SQLCmd.Parameters.Add(New SqlClient.SqlParameter("@nobukti", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nobukti))
            _mainConnection.Open()
            SQLCmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            SQLCmd.Dispose() 'dispose commad setelah digunakan
        End Try
    End Function

    Public Function DeleteByNoBukti() As Boolean
        Dim SQLCmd As SqlClient.SqlCommand = New SqlClient.SqlCommand
        SQLCmd.CommandText = "dbo.[spfm_PenjC_DeleteByNoBukti]"
        SQLCmd.CommandType = CommandType.StoredProcedure
        SQLCmd.Connection = _mainConnection
        Try
            SQLCmd.Parameters.Add(New SqlClient.SqlParameter("@nobukti", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nobukti))
            _mainConnection.Open()
            ' Returns True once the procedure runs without error, even if no row matched, because
            ' the affected-row count from ExecuteNonQuery is not checked.
            SQLCmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            SQLCmd.Dispose() 'dispose commad setelah digunakan
        End Try
    End Function

    Public Overrides Function SelectAll() As DataTable
        Dim SQLCmd As SqlClient.SqlCommand = New SqlClient.SqlCommand
        SQLCmd.CommandText = "dbo.[spfm_hdpenjc_SelectAll]"
        SQLCmd.CommandType = CommandType.StoredProcedure

        Dim myDataTable As DataTable = New DataTable("fm_hdpenjc")
        ' The adapter wraps the same command object, so the connection attached to SQLCmd after
        ' this line is the one Fill uses.
        Dim myDataAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(SQLCmd)

        SQLCmd.Connection = _mainConnection
        Try
            _mainConnection.Open()
            ' Fill is given an already opened connection, so it leaves that connection open and
            ' the Finally block closes it. The table carries whatever columns the procedure
            ' returns.
            myDataAdapter.Fill(myDataTable)
            Return myDataTable
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            SQLCmd.Dispose() 'dispose commad setelah digunakan
            myDataAdapter.Dispose() 'dispose data adapter setelah digunakan
        End Try
    End Function

    ''' <summary>
    ''' Loads the row of the current Nobukti into the fields. Returns the table, empty when no row
    ''' matches, or Nothing when an error was published.
    ''' </summary>
    Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        ' The key parameter is built from the current _nobukti, so Nobukti must be set before the
        ' call; the base helper runs the procedure and supplies the table.
        Dim table As DataTable = ExecuteTable("dbo.[spfm_hdpenjc_SelectOne]", New SqlClient.SqlParameter("@nobukti", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nobukti))
        ' Only the first row is read. A missing table or an empty result leaves every field
        ' unchanged.
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            With table.Rows(0)
                ' Each column is copied only when it is not DBNull, so a NULL in the database
                ' keeps whatever the field held before, possibly from an earlier record. Writing
                ' to the fields directly also skips the setters' null checks.
                If Not IsDBNull(.Item("nofpajak")) Then _nofpajak = CStr(.Item("nofpajak"))
                If Not IsDBNull(.Item("tglfpajak")) Then _tglfpajak = CDate(.Item("tglfpajak"))
                If Not IsDBNull(.Item("ppn")) Then _ppn = CDbl(.Item("ppn"))
                If Not IsDBNull(.Item("keterangan")) Then _keterangan = CStr(.Item("keterangan"))
                If Not IsDBNull(.Item("lupdate1")) Then _lupdate1 = CDate(.Item("lupdate1"))
                If Not IsDBNull(.Item("updater")) Then _updater = CStr(.Item("updater"))
                If Not IsDBNull(.Item("batal")) Then _batal = CBool(.Item("batal"))
                ' Nobukti is replaced by the value the database returns; for a Char(10) column
                ' that value comes back padded with spaces to ten characters.
                If Not IsDBNull(.Item("nobukti")) Then _nobukti = CStr(.Item("nobukti"))
                If Not IsDBNull(.Item("tgl")) Then _tgl = CDate(.Item("tgl"))
                If Not IsDBNull(.Item("kdCustomer")) Then _kdCustomer = CStr(.Item("kdCustomer"))
                If Not IsDBNull(.Item("kdLokasi")) Then _kdLokasi = CStr(.Item("kdLokasi"))
                If Not IsDBNull(.Item("kdGudang")) Then _kdGudang = CStr(.Item("kdGudang"))
                If Not IsDBNull(.Item("posting")) Then _posting = CBool(.Item("posting"))
                If Not IsDBNull(.Item("fppn")) Then _fppn = CBool(.Item("fppn"))
                If Not IsDBNull(.Item("nosp")) Then _nosp = CStr(.Item("nosp"))
            End With
        End If
        Return table
    End Function

    '================================================================================
    ' Properties
    '================================================================================

    Private _nofpajak As SqlTypes.SqlString
    ''' <summary>
    ''' This setter, and each setter down to KdGudang, rejects a null value by throwing
    ''' ArgumentOutOfRangeException and leaves the stored field untouched.
    ''' </summary>
    Public Property Nofpajak() As SqlTypes.SqlString
        Get
            Return _nofpajak
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Nofpajak", "Nofpajak can't be NULL")
            Else
                _nofpajak = Value
            End If
        End Set
    End Property
    Private _tglfpajak As SqlTypes.SqlDateTime
    Public Property Tglfpajak() As SqlTypes.SqlDateTime
        Get
            Return _tglfpajak
        End Get
        Set(ByVal Value As SqlTypes.SqlDateTime)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Tglfpajak", "Tglfpajak can't be NULL")
            Else
                _tglfpajak = Value
            End If
        End Set
    End Property
    Private _ppn As SqlTypes.SqlDouble
    Public Property Ppn() As SqlTypes.SqlDouble
        Get
            Return _ppn
        End Get
        Set(ByVal Value As SqlTypes.SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Ppn", "Ppn can't be NULL")
            Else
                _ppn = Value
            End If
        End Set
    End Property
    Private _keterangan As SqlTypes.SqlString
    Public Property Keterangan() As SqlTypes.SqlString
        Get
            Return _keterangan
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Keterangan", "Keterangan can't be NULL")
            Else
                _keterangan = Value
            End If
        End Set
    End Property
    Private _lupdate1 As SqlTypes.SqlDateTime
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
    Private _updater As SqlTypes.SqlString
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
    ''' <summary>
    ''' Void sends this flag together with Nobukti; because the setter rejects null, it can only be
    ''' set to true or false.
    ''' </summary>
    Private _batal As SqlTypes.SqlBoolean
    Public Property Batal() As SqlTypes.SqlBoolean
        Get
            Return _batal
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Batal", "Batal can't be NULL")
            Else
                _batal = Value
            End If
        End Set
    End Property
    Private _nobukti As SqlTypes.SqlString
    Public Property Nobukti() As SqlTypes.SqlString
        Get
            Return _nobukti
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Nobukti", "Nobukti can't be NULL")
            Else
                _nobukti = Value
            End If
        End Set
    End Property
    Private _tgl As SqlTypes.SqlDateTime
    Public Property Tgl() As SqlTypes.SqlDateTime
        Get
            Return _tgl
        End Get
        Set(ByVal Value As SqlTypes.SqlDateTime)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Tgl", "Tgl can't be NULL")
            Else
                _tgl = Value
            End If
        End Set
    End Property
    Private _kdCustomer As SqlTypes.SqlString
    Public Property KdCustomer() As SqlTypes.SqlString
        Get
            Return _kdCustomer
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("KdCustomer", "KdCustomer can't be NULL")
            Else
                _kdCustomer = Value
            End If
        End Set
    End Property
    Private _kdLokasi As SqlTypes.SqlString
    Public Property KdLokasi() As SqlTypes.SqlString
        Get
            Return _kdLokasi
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("KdLokasi", "KdLokasi can't be NULL")
            Else
                _kdLokasi = Value
            End If
        End Set
    End Property
    Private _kdGudang As SqlTypes.SqlString
    Public Property KdGudang() As SqlTypes.SqlString
        Get
            Return _kdGudang
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("KdGudang", "KdGudang can't be NULL")
            Else
                _kdGudang = Value
            End If
        End Set
    End Property

    Private _posting As SqlTypes.SqlBoolean
    ''' <summary>
    ''' Unlike the fields above, Posting accepts null, and Insert and Update pass that value on
    ''' unchanged.
    ''' </summary>
    Public Property Posting() As SqlTypes.SqlBoolean
        Get
            Return _posting
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            _posting = Value
        End Set
    End Property

    Private _fppn As SqlTypes.SqlBoolean
    Public Property Fppn() As SqlTypes.SqlBoolean
        Get
            Return _fppn
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            _fppn = Value
        End Set
    End Property


    ''' <summary>
    ''' As the class's default property, it runs whenever an instance is indexed by a date, as
    ''' obj(dt), and each such read queries the database again.
    ''' </summary>
    Default Public ReadOnly Property NewTransactionNumber(ByVal tglTrans As DateTime) As SqlTypes.SqlString
        Get
            Dim SQLCmd As SqlClient.SqlCommand = New SqlClient.SqlCommand
            SQLCmd.CommandText = "spfm_PenjCHd_GetMaxNoBukti"
            SQLCmd.CommandType = CommandType.StoredProcedure

            Dim myDataTable As DataTable = New DataTable("fm_hdpenjc")
            Dim myDataAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(SQLCmd)
            Dim maxStr As String
            Dim NoBuktiMax As String
            Dim sb As StringBuilder = New StringBuilder

            SQLCmd.Connection = _mainConnection
            Try
                ' The transaction date is the only input the procedure receives; its year also
                ' forms part of the prefix built below.
                SQLCmd.Parameters.Add(New SqlClient.SqlParameter("@datgltrans", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, tglTrans))
                _mainConnection.Open()
                myDataAdapter.Fill(myDataTable)

                If myDataTable.Rows.Count > 0 Then
                    ' Reads noBuktiMax from the first row. A DBNull there fails this conversion
                    ' and goes to the Catch, leaving the default return.
                    NoBuktiMax = CType(myDataTable.Rows(0).Item("noBuktiMax"), String)
                    If Len(Trim(NoBuktiMax)) > 0 Then
                        ' Builds the result from SC, then the two-digit year of tglTrans, then the
                        ' last six characters of the maximum plus one, padded to six digits by
                        ' 0#####. A maximum ending in 000123 gives 124, formatted as 000124, so
                        ' the result is ten characters long, matching @nobukti. Trailing
                        ' characters that are not digits make CInt throw, which the Catch
                        ' publishes.
                        maxStr = "SC" + Format(tglTrans, "yy") + Format((CInt(Right(NoBuktiMax.Trim, 6)) + 1), "0#####")
                    Else
                        ' A blank maximum starts the sequence at 000001 under the same SC-and-year
                        ' prefix.
                        maxStr = "SC" + Format(tglTrans, "yy") + Format(1, "0#####")
                    End If
                    Return New SqlTypes.SqlString(maxStr)
                End If
                ' Reached when the procedure returns no rows; Exit Property hands back the default
                ' SqlString value, the same result as after a published exception.
                Exit Property
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                SQLCmd.Dispose() 'dispose commad setelah digunakan
                myDataAdapter.Dispose() 'dispose data adapter setelah digunakan
            End Try
        End Get
    End Property

    ''' <summary>
    ''' This property and the ones after it through hprDt have no null check and are not among the
    ''' parameters any command in this class sends; they only hold what a caller sets.
    ''' </summary>
    Private _counterdt As SqlTypes.SqlGuid
    Public Property Counterdt() As SqlTypes.SqlGuid
        Get
            Return _counterdt
        End Get
        Set(ByVal value As SqlTypes.SqlGuid)
            _counterdt = value
        End Set
    End Property

    Private _kdbarangdt As SqlTypes.SqlString
    Public Property kdBarangDt() As SqlTypes.SqlString
        Get
            Return _kdbarangdt
        End Get
        Set(ByVal value As SqlTypes.SqlString)
            _kdbarangdt = value
        End Set
    End Property

    Private _nmdesc1 As SqlTypes.SqlString
    Public Property nmDesc1() As SqlTypes.SqlString
        Get
            Return _nmdesc1
        End Get
        Set(ByVal value As SqlTypes.SqlString)
            _nmdesc1 = value
        End Set
    End Property

    Private _satuandt As SqlTypes.SqlString
    Public Property satuanDt() As SqlTypes.SqlString
        Get
            Return _satuandt
        End Get
        Set(ByVal value As SqlTypes.SqlString)
            _satuandt = value
        End Set
    End Property

    Private _satuankc As SqlTypes.SqlString
    Public Property satuanKc() As SqlTypes.SqlString
        Get
            Return _satuankc
        End Get
        Set(ByVal value As SqlTypes.SqlString)
            _satuankc = value
        End Set
    End Property

    Private _satuanbs As SqlTypes.SqlString
    Public Property satuanBs() As SqlTypes.SqlString
        Get
            Return _satuanbs
        End Get
        Set(ByVal value As SqlTypes.SqlString)
            _satuanbs = value
        End Set
    End Property


    Private _qtydt As SqlTypes.SqlDouble
    ''' <summary>
    ''' SqlDouble here, like faktorDt and diskonDt below, stores a binary floating-point value, so
    ''' decimal fractions may not be exact.
    ''' </summary>
    Public Property qtyDt() As SqlTypes.SqlDouble
        Get
            Return _qtydt
        End Get
        Set(ByVal value As SqlTypes.SqlDouble)
            _qtydt = value
        End Set
    End Property

    Private _faktordt As SqlTypes.SqlDouble
    Public Property faktorDt() As SqlTypes.SqlDouble
        Get
            Return _faktordt
        End Get
        Set(ByVal value As SqlTypes.SqlDouble)
            _faktordt = value
        End Set
    End Property


    Private _diskondt As SqlTypes.SqlDouble
    Public Property diskonDt() As SqlTypes.SqlDouble
        Get
            Return _diskondt
        End Get
        Set(ByVal value As SqlTypes.SqlDouble)
            _diskondt = value
        End Set
    End Property

    ''' <summary>
    ''' SqlMoney keeps a fixed four decimal places, unlike the SqlDouble values above, so amounts
    ''' stored here avoid floating-point rounding.
    ''' </summary>
    Private _hargadt As SqlTypes.SqlMoney
    Public Property hargaDt() As SqlTypes.SqlMoney
        Get
            Return _hargadt
        End Get
        Set(ByVal value As SqlTypes.SqlMoney)
            _hargadt = value
        End Set
    End Property

    Private _hprdt As SqlTypes.SqlMoney
    Public Property hprDt() As SqlTypes.SqlMoney
        Get
            Return _hprdt
        End Get
        Set(ByVal value As SqlTypes.SqlMoney)
            _hprdt = value
        End Set
    End Property

    'penjc SPOS
    Private _nosp As SqlTypes.SqlString
    Public Property noSp() As SqlTypes.SqlString
        Get
            Return _nosp
        End Get
        Set(ByVal value As SqlTypes.SqlString)
            _nosp = value
        End Set
    End Property

End Class

End Namespace
