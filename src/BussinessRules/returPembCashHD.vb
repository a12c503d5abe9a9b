' Holds one return header record as nullable SqlTypes fields and moves it to and from the database
' through stored procedures: Insert, Update and Delete send the fields as parameters, SelectOne
' reads a row back into them, and NewTransactionNumber builds the next return number for a date.
' Every method uses the inherited _mainConnection, opening it just before its single command and
' closing it in Finally, so it is never left open between calls. A caller sets noRetur before
' SelectOne or Delete, and can take a number from NewTransactionNumber to assign to noRetur before
' Insert. Database errors are published through ExceptionManager instead of being thrown to the
' caller.
Imports System.Text
Imports DRAVANIX.Common

Namespace BussinessRules

    Public Class returPembCashHD

        Inherits BRInteractionBase

#Region "Class Member Declarations"
        ''' <summary>
        ''' Each field keeps the default value of its SqlTypes structure, which is Null, until a
        ''' property setter or SelectOne fills it. An unset field therefore reaches the stored
        ''' procedures as a Null value.
        ''' </summary>
        Private _noretur, _kdsupplier, _nobpb, _kdgudang, _kdlokasi, _catatan, _deal, _usrinsert, _usrupdate As SqlTypes.SqlString
        Private _tglretur, _tglupdate, _tglinsert As SqlTypes.SqlDateTime
        ''' <summary>
        ''' _posting is filled by SelectOne and exposed by Posting, but Insert and Update never send
        ''' it. _postingtrm is sent only by Update.
        ''' </summary>
        Private _ppn, _posting, _postingtrm As SqlTypes.SqlBoolean
        Private _fppn As SqlTypes.SqlDouble
#End Region
        ''' <summary>
        ''' Leaves ConnectionString unset, unlike the overload below, so the caller must supply it
        ''' through the base class before any database method runs.
        ''' </summary>
        Public Sub New()
        End Sub
        Public Sub New(ByVal strConnectionString As String)
            Me.ConnectionString = strConnectionString
        End Sub
        ''' <summary>
        ''' Returns True only after ExecuteNonQuery completes. On any exception the error is
        ''' published, execution falls out of the Try without a Return, and the function yields
        ''' False, the default for Boolean.
        ''' </summary>
        Public Overrides Function Insert() As Boolean
            Dim SqlCmd As SqlClient.SqlCommand = New SqlClient.SqlCommand
            ' Sends twelve parameters. tglinsert, tglupdate, posting and postingtrm are not among
            ' them, so setting those properties has no effect on an insert.
            SqlCmd.CommandText = "spfm_ReturCashHD_Insert"
            SqlCmd.CommandType = CommandType.StoredProcedure
            SqlCmd.Connection = _mainConnection

            Try
                SqlCmd.Parameters.Add(New SqlClient.SqlParameter("@noretur", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noretur))
                SqlCmd.Parameters.Add(New SqlClient.SqlParameter("@kdsupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdsupplier))
                ' The DateTime parameter is declared with precision 23 and scale 3. The string
                ' parameters are fixed at Char size 10, except catatan, which is NVarChar size 50.
                SqlCmd.Parameters.Add(New SqlClient.SqlParameter("@tglretur", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _tglretur))
                SqlCmd.Parameters.Add(New SqlClient.SqlParameter("@nobpb", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nobpb))
                SqlCmd.Parameters.Add(New SqlClient.SqlParameter("@kdgudang", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdgudang))
                SqlCmd.Parameters.Add(New SqlClient.SqlParameter("@kdlokasi", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdlokasi))
                SqlCmd.Parameters.Add(New SqlClient.SqlParameter("@catatan", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _catatan))
                SqlCmd.Parameters.Add(New SqlClient.SqlParameter("@ppn", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _ppn))
                SqlCmd.Parameters.Add(New SqlClient.SqlParameter("@fppn", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _fppn))
                SqlCmd.Parameters.Add(New SqlClient.SqlParameter("@deal", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _deal))
                SqlCmd.Parameters.Add(New SqlClient.SqlParameter("@usrinsert", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _usrinsert))
                SqlCmd.Parameters.Add(New SqlClient.SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _usrupdate))

                ' The connection is opened inside the Try, so a failure to open is published and
                ' returns False like any other error. Close in Finally then runs on a connection
                ' that was never opened.
                _mainConnection.Open()
                SqlCmd.ExecuteNonQuery()
                Return True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                ' Closing here releases the shared connection on both success and failure, so the
                ' next method on this instance can open it again. Disposing the command does not
                ' dispose the connection it points to.
                _mainConnection.Close()
                SqlCmd.Dispose()
            End Try

        End Function
        Public Overrides Function Update() As Boolean
            Dim SqlCmd As SqlClient.SqlCommand = New SqlClient.SqlCommand
            SqlCmd.CommandText = "spfm_ReturCashHD_Update"
            SqlCmd.CommandType = CommandType.StoredProcedure
            SqlCmd.Connection = _mainConnection

            Try
                SqlCmd.Parameters.Add(New SqlClient.SqlParameter("@noretur", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noretur))
                SqlCmd.Parameters.Add(New SqlClient.SqlParameter("@kdsupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdsupplier))
                SqlCmd.Parameters.Add(New SqlClient.SqlParameter("@tglretur", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _tglretur))
                SqlCmd.Parameters.Add(New SqlClient.SqlParameter("@nobpb", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _nobpb))
                SqlCmd.Parameters.Add(New SqlClient.SqlParameter("@kdgudang", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdgudang))
                SqlCmd.Parameters.Add(New SqlClient.SqlParameter("@kdlokasi", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdlokasi))
                SqlCmd.Parameters.Add(New SqlClient.SqlParameter("@catatan", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _catatan))
                SqlCmd.Parameters.Add(New SqlClient.SqlParameter("@ppn", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _ppn))
                SqlCmd.Parameters.Add(New SqlClient.SqlParameter("@fppn", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _fppn))
                SqlCmd.Parameters.Add(New SqlClient.SqlParameter("@deal", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _deal))
                SqlCmd.Parameters.Add(New SqlClient.SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _usrupdate))
                SqlCmd.Parameters.Add(New SqlClient.SqlParameter("@postingtrm", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _postingtrm))

                _mainConnection.Open()
                SqlCmd.ExecuteNonQuery()
                Return True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                SqlCmd.Dispose()
            End Try

        End Function
        Public Overrides Function Delete() As Boolean
            Dim SqlCmd As SqlClient.SqlCommand = New SqlClient.SqlCommand
            SqlCmd.CommandText = "spfm_ReturCashHD_Delete"
            SqlCmd.CommandType = CommandType.StoredProcedure
            SqlCmd.Connection = _mainConnection

            Try
                SqlCmd.Parameters.Add(New SqlClient.SqlParameter("@noretur", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noretur))

                _mainConnection.Open()
                SqlCmd.ExecuteNonQuery()
                Return True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                SqlCmd.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Loads the row of the current noRetur into the fields. Returns the table, empty when no
        ''' row matches, or Nothing when an error was published.
        ''' </summary>
        Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
            ' The lookup key is the current _noretur, so noRetur must be set first.
            Dim table As DataTable = ExecuteTable("spfm_ReturCashHD_SelectOne", New SqlClient.SqlParameter("@noretur", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noretur))
            ' Only the first row is read. A DBNull column is skipped rather than cleared, so its
            ' field keeps whatever value it held before the call, possibly one left over from an
            ' earlier load. tglinsert and tglupdate are never read here.
            If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                With table.Rows(0)
                    If Not IsDBNull(.Item("noretur")) Then _noretur = CStr(.Item("noretur"))
                    If Not IsDBNull(.Item("kdsupplier")) Then _kdsupplier = CStr(.Item("kdsupplier"))
                    ' CDate yields a Date, which converts implicitly to SqlDateTime. CStr, CBool
                    ' and CDbl on the neighbouring lines convert the same way to SqlString,
                    ' SqlBoolean and SqlDouble.
                    If Not IsDBNull(.Item("tglretur")) Then _tglretur = CDate(.Item("tglretur"))
                    If Not IsDBNull(.Item("nobpb")) Then _nobpb = CStr(.Item("nobpb"))
                    If Not IsDBNull(.Item("kdgudang")) Then _kdgudang = CStr(.Item("kdgudang"))
                    If Not IsDBNull(.Item("kdlokasi")) Then _kdlokasi = CStr(.Item("kdlokasi"))
                    If Not IsDBNull(.Item("catatan")) Then _catatan = CStr(.Item("catatan"))
                    If Not IsDBNull(.Item("ppn")) Then _ppn = CBool(.Item("ppn"))
                    If Not IsDBNull(.Item("fppn")) Then _fppn = CDbl(.Item("fppn"))
                    If Not IsDBNull(.Item("deal")) Then _deal = CStr(.Item("deal"))
                    If Not IsDBNull(.Item("usrinsert")) Then _usrinsert = CStr(.Item("usrinsert"))
                    If Not IsDBNull(.Item("usrupdate")) Then _usrupdate = CStr(.Item("usrupdate"))
                    If Not IsDBNull(.Item("postingtrm")) Then _postingtrm = CBool(.Item("postingtrm"))
                    If Not IsDBNull(.Item("posting")) Then _posting = CBool(.Item("posting"))
                End With
            End If
            Return table
        End Function

        ''' <summary>
        ''' As the Default property, it can be read as obj(date). The stored procedure is given the
        ''' date and returns the highest existing number in a column named noReturMax, and the next
        ''' number is built from that value.
        ''' </summary>
        Default Public ReadOnly Property NewTransactionNumber(ByVal tglTrans As DateTime) As SqlTypes.SqlString
            Get
                ' A new adapter and command are created on every read and disposed in Finally, so
                ' repeated reads do not hold resources beyond the call.
                Dim adapter As SqlClient.SqlDataAdapter
                Dim params As SqlTypes.SqlString
                Dim sqlCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand
                Dim noBs, StNoBs As String
                Dim lsl As New StringBuilder
                sqlCommand.CommandText = "spfm_ReturCashHD_GetMaxNoRetur"
                sqlCommand.CommandType = CommandType.StoredProcedure

                ' The table name only labels the in-memory DataTable. The procedure's result set
                ' decides which columns it holds.
                Dim oTable As New DataTable("lg_hdreturcash")
                adapter = New SqlClient.SqlDataAdapter(sqlCommand)
                sqlCommand.Connection = _mainConnection
                Try
                    ' The plain DateTime argument is passed straight through as the parameter
                    ' value.
                    sqlCommand.Parameters.Add(New SqlClient.SqlParameter("@datgltrans", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, tglTrans))
                    _mainConnection.Open()
                    adapter.Fill(oTable)
                    ' If the procedure returns no rows, Nothing is returned. For this structure
                    ' type, that is a Null SqlString, so callers should test IsNull rather than
                    ' compare with Nothing.
                    If oTable.Rows.Count > 0 Then
                        ' A DBNull noReturMax makes CStr throw. The exception is published, and
                        ' the property falls out of the Try and returns the Null default.
                        noBs = CStr(oTable.Rows(0)("noReturMax"))
                        ' An empty or all-blank maximum starts the counter at 1, giving RT, the
                        ' two-digit year, then 000001.
                        If Len(Trim(noBs)) > 0 Then
                            ' The last six characters are parsed as an integer and incremented.
                            ' They are padded to six digits because the leftmost 0 in the pattern
                            ' sets the minimum width. For example, a maximum ending in 000123
                            ' yields RT, the two-digit year of tglTrans, then 000124. A tail that
                            ' is not numeric makes CInt throw, which is published and yields a
                            ' Null result. A counter at 999999 becomes 1000000, which is seven
                            ' digits.
                            StNoBs = "RT" & Format(tglTrans, "yy") & Format(CInt(Microsoft.VisualBasic.Right(noBs, 6)) + 1, "0#####")
                        Else
                            StNoBs = "RT" & Format(tglTrans, "yy") & Format(1, "0#####")
                        End If

                        ' Wraps the built string so it can be assigned directly to noRetur, whose
                        ' setter rejects only Null.
                        Dim str1 As New SqlTypes.SqlString(StNoBs)
                        params = str1
                        Return params

                    Else
                        Return Nothing
                    End If
                Catch ex As Exception
                    ExceptionManager.Publish(ex)
                Finally
                    ' The connection is closed whether Fill succeeded or not, matching the other
                    ' database methods.
                    _mainConnection.Close()
                    sqlCommand.Dispose()
                    adapter.Dispose()
                End Try
            End Get
        End Property
        ''' <summary>
        ''' The next return number for tglTrans, the same as Me(tglTrans).
        ''' </summary>
        Public Function GenerateRetur(ByVal tglTrans As DateTime) As SqlTypes.SqlString
            ' Reads the Default property with the same date, so it has the same Null result on no
            ' rows or on error.
            Return NewTransactionNumber(tglTrans)
        End Function

        ''' <summary>
        ''' noRetur is both the key for SelectOne, Update and Delete and a value sent by Insert.
        ''' </summary>
        Public Property noRetur() As SqlTypes.SqlString
            Get
                Return _noretur
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                ' Every setter in this class follows this rule: a Null value raises
                ' ArgumentOutOfRangeException naming the property, and the field is left
                ' unchanged. A field can therefore be Null only if it was never assigned, or if
                ' SelectOne found DBNull and skipped it.
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("noRetur", "noRetur can't be NULL")
                Else
                    _noretur = Value
                End If
            End Set
        End Property
        Public Property kdSupplier() As SqlTypes.SqlString
            Get
                Return _kdsupplier
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("kdSupplier", "kdSupplier can't be NULL")
                Else
                    _kdsupplier = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Sent to the procedures as a DateTime parameter with scale 3.
        ''' </summary>
        Public Property tglRetur() As SqlTypes.SqlDateTime
            Get
                Return _tglretur
            End Get
            Set(ByVal Value As SqlTypes.SqlDateTime)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("tglRetur", "tglRetur can't be NULL")
                Else
                    _tglretur = Value
                End If
            End Set
        End Property
        Public Property noBPB() As SqlTypes.SqlString
            Get
                Return _nobpb
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("noBPB", "noBPB can't be NULL")
                Else
                    _nobpb = Value
                End If
            End Set
        End Property
        Public Property kdGudang() As SqlTypes.SqlString
            Get
                Return _kdgudang
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("kdGudang", "kdGudang can't be NULL")
                Else
                    _kdgudang = Value
                End If
            End Set
        End Property
        Public Property kdLokasi() As SqlTypes.SqlString
            Get
                Return _kdlokasi
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("kdLokasi", "kdLokasi can't be NULL")
                Else
                    _kdlokasi = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Insert and Update declare catatan as NVarChar with size 50, unlike the Char size 10 used
        ''' for the other strings.
        ''' </summary>
        Public Property Catatan() As SqlTypes.SqlString
            Get
                Return _catatan
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Catatan", "Catatan can't be NULL")
                Else
                    _catatan = Value
                End If
            End Set
        End Property
        Public Property Deal() As SqlTypes.SqlString
            Get
                Return _deal
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Deal", "Deal can't be NULL")
                Else
                    _deal = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Sent to the procedures as a Bit parameter.
        ''' </summary>
        Public Property Ppn() As SqlTypes.SqlBoolean
            Get
                Return _ppn
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Ppn", "Ppn can't be NULL")
                Else
                    _ppn = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Sent as a Float parameter of size 8.
        ''' </summary>
        Public Property FPpn() As SqlTypes.SqlDouble
            Get
                Return _fppn
            End Get
            Set(ByVal Value As SqlTypes.SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("FPpn", "FPpn can't be NULL")
                Else
                    _fppn = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' No method in this class reads or sends this value, so it only carries whatever the
        ''' caller assigns.
        ''' </summary>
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
        ''' <summary>
        ''' Like tglUpdate, it is held only in memory. Insert, Update and SelectOne do not touch it.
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
        ''' <summary>
        ''' Sent by both Insert and Update, so it should be set before either call.
        ''' </summary>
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
        ''' <summary>
        ''' Filled by SelectOne but sent by neither Insert nor Update, so changing it here does not
        ''' change the database row.
        ''' </summary>
        Public Property Posting() As SqlTypes.SqlBoolean
            Get
                Return _posting
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Posting", "Posting can't be NULL")
                Else
                    _posting = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Sent only by Update, as a Bit parameter. Insert leaves it out, and SelectOne reads it
        ''' back when the column is not DBNull.
        ''' </summary>
        Public Property PostingTrm() As SqlTypes.SqlBoolean
            Get
                Return _postingtrm
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("PostingTrm", "PostingTrm can't be NULL")
                Else
                    _postingtrm = Value
                End If
            End Set
        End Property
    End Class
End Namespace
