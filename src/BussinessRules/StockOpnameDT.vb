' Wraps the stored procedures for stock-count (stock opname) detail lines. Each method builds a
' stored-procedure SqlCommand on the inherited _mainConnection, binds arguments from the fields,
' opens the connection, runs the call and closes it in Finally. Callers must set the needed
' properties first, because the methods read their arguments from fields rather than from
' parameters. Exceptions are passed to ExceptionManager.Publish and not rethrown, so a failed call
' returns the function's default: False for Boolean methods and Nothing for DataTable methods. The
' default property builds the next adjustment number from the highest number the database reports.
Imports System.Data.SqlClient
Imports DRAVANIX.Common
Imports DRAVANIX.Medinfras.Common
Namespace BussinessRules
    ''' <summary>
    ''' Holds one stock-count detail line. Most setters reject a Null value with
    ''' ArgumentOutOfRangeException, but Group, Expired, StOpname, Posting and Koreksi accept any
    ''' value.
    ''' </summary>
    Public Class StockOpnameDT
        Inherits BRInteractionBase

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Stores the connection string on the base class. Every method below opens and closes
        ''' _mainConnection itself, once per call.
        ''' </summary>
        Public Sub New(ByVal strConnectionString As String)
            ConnectionString = strConnectionString
        End Sub

        ''' <summary>
        ''' SqlTypes fields start as their Null value until a setter assigns them. After that, the
        ''' Null checks in most setters stop them from returning to Null.
        ''' </summary>
        Dim _noBukti, _kdgudang, _Group, _kdlokasi As SqlTypes.SqlString
        Dim _kdbarang, _satadjust, _ketadjust, _ketopname, _status As SqlTypes.SqlString
        Dim _updater, _satnow, _nama As SqlTypes.SqlString
        Dim _page, _nmbarang, _satuan, _nostockopname As SqlTypes.SqlString
        Dim _Qty, _qtynow, _harganow As SqlTypes.SqlDouble
        Dim _tglOpname, _expired, _lupdate1, _datgadjust As SqlTypes.SqlDateTime
        Dim _stopname As SqlTypes.SqlBoolean
        Dim _posting As SqlTypes.SqlBoolean
        Dim _koreksi As SqlTypes.SqlBoolean
        Dim _Ex As System.Exception

        ''' <summary>
        ''' Returns the search-list rows for the document number in _noBukti. The adapter wraps the
        ''' same _sqlCmd, so the parameter must be added before Fill runs.
        ''' </summary>
        Public Function SelectForSearchList() As DataTable
            Dim _sqlCmd As New SqlCommand
            _sqlCmd.CommandText = "spfm_StockOpname_ListSearch"
            _sqlCmd.CommandType = CommandType.StoredProcedure

            Dim myTable As New DataTable("fm_StockOpnameDT")
            Dim myDataAdapter As New SqlDataAdapter(_sqlCmd)
            _sqlCmd.Connection = _mainConnection
            Try

                ' The document number is bound as Char with size 10, so a value longer than 10
                ' characters is cut to that size when it is sent.
                _sqlCmd.Parameters.Add(New SqlParameter("@nobukti", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noBukti))
                _mainConnection.Open()
                myDataAdapter.Fill(myTable)
                ' The Finally block still runs after this Return and closes the connection. The
                ' filled DataTable is disconnected, so the caller can still use it.
                Return myTable

            Catch _Ex As Exception
                ' After publishing, control falls out of the function, and the caller receives
                ' Nothing instead of a table.
                ExceptionManager.Publish(_Ex)
            Finally
                _mainConnection.Close()
                _sqlCmd.Dispose()
                myDataAdapter.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Returns the posting-status rows for page _page of document _noBukti. Both parameters
        ''' take their SQL type from the SqlString values.
        ''' </summary>
        Public Function SelectPagePosting() As DataTable
            Dim _sqlCmd As New SqlCommand
            _sqlCmd.CommandText = "spfm_StockOpname_CheckPosting"
            _sqlCmd.CommandType = CommandType.StoredProcedure

            Dim myTable As New DataTable("fm_stockopnamedt")
            Dim myDataAdapter As New SqlDataAdapter(_sqlCmd)
            _sqlCmd.Connection = _mainConnection
            Try
                _sqlCmd.Parameters.Add(New SqlParameter("@nobukti", _noBukti))
                _sqlCmd.Parameters.Add(New SqlParameter("@page", _page))
                _mainConnection.Open()
                myDataAdapter.Fill(myTable)
                Return myTable

            Catch _Ex As Exception
                ExceptionManager.Publish(_Ex)
            Finally
                _mainConnection.Close()
                _sqlCmd.Dispose()
                myDataAdapter.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Saves one counted line: document number, item, unit, counted quantity, page, adjustment
        ''' date, user, correction flag and count number. A result of True only means the procedure
        ''' finished without an exception. On failure the exception is published and the default
        ''' False is returned.
        ''' </summary>
        Public Overrides Function Insert() As Boolean
            Dim _Error As SqlTypes.SqlBoolean
            Dim _Outpar As SqlClient.SqlParameter
            Dim _sqlCmd As New SqlCommand
            _sqlCmd.CommandText = "spfm_StockOpnameDt_Insert"
            _sqlCmd.CommandType = CommandType.StoredProcedure

            Dim myTable As New DataTable("fm_stockopnameDt")
            Dim myDataAdapter As New SqlDataAdapter(_sqlCmd)
            _sqlCmd.Connection = _mainConnection
            Try
                ' @Ret receives the initial value of the local _Error as an input. Nothing is read
                ' back from the procedure.
                _sqlCmd.Parameters.Add(New SqlParameter("@Ret", _Error))
                _sqlCmd.Parameters.Add(New SqlParameter("@nobukti", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noBukti))
                ' Item and unit codes use the same fixed Char(10) binding as the document number,
                ' so longer codes are cut to 10 characters.
                _sqlCmd.Parameters.Add(New SqlParameter("@kdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdbarang))
                _sqlCmd.Parameters.Add(New SqlParameter("@satuan", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _satuan))
                _sqlCmd.Parameters.Add(New SqlParameter("@qty", _Qty))
                _sqlCmd.Parameters.Add(New SqlParameter("@page", _page))
                _sqlCmd.Parameters.Add(New SqlParameter("@datgadjust", _datgadjust))
                _sqlCmd.Parameters.Add(New SqlParameter("@updater", _updater))
                ' Koreksi has no Null check, so this flag may arrive as Null if it was never set.
                _sqlCmd.Parameters.Add(New SqlParameter("@koreksi", _koreksi))
                _sqlCmd.Parameters.Add(New SqlParameter("@NoStockOpname", _nostockopname))
                _mainConnection.Open()
                _sqlCmd.ExecuteNonQuery()
                Return True

            Catch _Ex As Exception
                ExceptionManager.Publish(_Ex)
            Finally
                _mainConnection.Close()
                _sqlCmd.Dispose()
                myDataAdapter.Dispose()
            End Try
        End Function

        Public Function InsertKoreksi() As Boolean
            Dim _Error As SqlTypes.SqlBoolean
            Dim _Outpar As SqlClient.SqlParameter
            Dim _sqlCmd As New SqlCommand
            _sqlCmd.CommandText = "spfm_InsertKoreksiStockOpaname"
            _sqlCmd.CommandType = CommandType.StoredProcedure

            Dim myTable As New DataTable("fm_stockopnameDt")
            Dim myDataAdapter As New SqlDataAdapter(_sqlCmd)
            _sqlCmd.Connection = _mainConnection
            Try
                _sqlCmd.Parameters.Add(New SqlParameter("@nobukti", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noBukti))
                _sqlCmd.Parameters.Add(New SqlParameter("@kdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _kdbarang))
                _sqlCmd.Parameters.Add(New SqlParameter("@StockInput", _Qty))
                _sqlCmd.Parameters.Add(New SqlParameter("@user", _updater))
                _sqlCmd.Parameters.Add(New SqlParameter("@NoStockOpname", _nostockopname))

                _mainConnection.Open()
                _sqlCmd.ExecuteNonQuery()
                Return True

            Catch _Ex As Exception
                ExceptionManager.Publish(_Ex)
            Finally
                _mainConnection.Close()
                _sqlCmd.Dispose()
                myDataAdapter.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Reports whether count _nostockopname is posted. The answer comes from the first column
        ''' of the first row the procedure returns.
        ''' </summary>
        Public Function IsItemPosting() As Boolean
            Dim _Outpar As SqlClient.SqlParameter
            Dim _sqlCmd As New SqlCommand
            _sqlCmd.CommandText = "IsItemPostingForStockOpname"
            _sqlCmd.CommandType = CommandType.StoredProcedure

            Dim myTable As New DataTable("fm_stockopnameDt")
            Dim myDataAdapter As New SqlDataAdapter(_sqlCmd)
            _sqlCmd.Connection = _mainConnection
            Try
                _sqlCmd.Parameters.Add(New SqlParameter("@NoStockOpname", _nostockopname))
                _mainConnection.Open()
                _sqlCmd.ExecuteNonQuery()
                myDataAdapter.Fill(myTable)
                ' No rows counts as not posted. A numeric cell converts through CType, so 1 gives
                ' True and 0 gives False. A DBNull cell fails the cast; the exception is published
                ' and the function falls out with False.
                If myTable.Rows.Count > 0 Then
                    Return CType(myTable.Rows(0)(0), Boolean)
                Else
                    Return False
                End If
            Catch _Ex As Exception
                ExceptionManager.Publish(_Ex)
            Finally
                _mainConnection.Close()
                _sqlCmd.Dispose()
                myDataAdapter.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Returns whatever the procedure reports for page _page of document _noBukti, and the
        ''' caller inspects the rows. AddWithValue infers the SQL type from each SqlString value,
        ''' unlike the fixed Char(10) binding used in the other methods.
        ''' </summary>
        Public Function SelectPageIsCountStarted() As DataTable
            Dim _sqlCmd As New SqlCommand
            _sqlCmd.CommandText = "spfm_StockOpname_CheckCountStarted"
            _sqlCmd.CommandType = CommandType.StoredProcedure

            Dim myTable As New DataTable("spfm_StockOpname_CheckCountStarted")
            Dim myDataAdapter As New SqlDataAdapter(_sqlCmd)
            _sqlCmd.Connection = _mainConnection
            Try
                _sqlCmd.Parameters.AddWithValue("@nobukti", _noBukti)
                _sqlCmd.Parameters.AddWithValue("@page", _page)
                _mainConnection.Open()
                myDataAdapter.Fill(myTable)
                Return myTable

            Catch _Ex As Exception
                ExceptionManager.Publish(_Ex)
            Finally
                _mainConnection.Close()
                _sqlCmd.Dispose()
                myDataAdapter.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Same shape as SelectPageIsCountStarted, with the same two arguments, but it calls the
        ''' procedure that checks whether counting on the page has stopped.
        ''' </summary>
        Public Function SelectPageIsCountStoped() As DataTable
            Dim _sqlCmd As New SqlCommand
            _sqlCmd.CommandText = "spfm_StockOpname_CheckCountStoped"
            _sqlCmd.CommandType = CommandType.StoredProcedure

            Dim myTable As New DataTable("spfm_StockOpname_CheckCountStoped")
            Dim myDataAdapter As New SqlDataAdapter(_sqlCmd)
            _sqlCmd.Connection = _mainConnection
            Try
                _sqlCmd.Parameters.AddWithValue("@nobukti", _noBukti)
                _sqlCmd.Parameters.AddWithValue("@page", _page)
                _mainConnection.Open()
                myDataAdapter.Fill(myTable)
                Return myTable

            Catch _Ex As Exception
                ExceptionManager.Publish(_Ex)
            Finally
                _mainConnection.Close()
                _sqlCmd.Dispose()
                myDataAdapter.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Declared as the default property, so an instance can be indexed with (prefix, flag,
        ''' date). It asks for the highest existing number for the prefix and date, then builds the
        ''' next one from three parts: the trimmed prefix, the two-digit year of tglTrans, and a
        ''' counter padded to six digits.
        ''' </summary>
        Default Public ReadOnly Property NewTransactionNumber(ByVal awalan As String, ByVal stopname As [Boolean], ByVal tglTrans As DateTime) As SqlTypes.SqlString
            Get
                Dim str As String
                Dim strnew As String
                Dim _sqlCmd As New SqlCommand
                Dim _sb As New System.Text.StringBuilder

                _sqlCmd.CommandText = "spfm_stockOpnameHD_GetMaxNoAdjust_checklist"
                _sqlCmd.CommandType = CommandType.StoredProcedure

                Dim myTable As New DataTable("fm_StockOpnameHD")
                Dim myDataAdapter As New SqlDataAdapter(_sqlCmd)
                _sqlCmd.Connection = _mainConnection
                Try
                    _sqlCmd.Parameters.Add(New SqlParameter("@datgltrans", tglTrans))
                    _sqlCmd.Parameters.Add(New SqlParameter("@snobukti", awalan))

                    _mainConnection.Open()
                    myDataAdapter.Fill(myTable)

                    ' When no rows come back, the Try block ends without a Return and the property
                    ' yields the default SqlString. The same happens after a published exception.
                    If myTable.Rows.Count > 0 Then
                        str = CStr(myTable.Rows(0)("noAdjustMax"))
                        If Len(Trim(str)) > 0 Then
                            ' Only the last six characters of the stored maximum are parsed as the
                            ' counter. For example, a maximum ending in 000041 gives 41 + 1 = 42,
                            ' formatted as 000042. At 999999 the next value formats as 1000000,
                            ' which is seven digits. A tail that is not numeric makes CInt throw,
                            ' and the exception is caught.
                            strnew = Trim(awalan) & Format(tglTrans, "yy") & Format(CInt(Microsoft.VisualBasic.Right(str, 6)) + 1, "0#####")
                        Else
                            ' A blank or whitespace-only maximum starts the sequence at 000001 for
                            ' that prefix and year.
                            strnew = Trim(awalan) & Format(tglTrans, "yy") & Format(1, "0#####")
                        End If
                        Return New SqlTypes.SqlString(strnew)
                    End If
                Catch ex As Exception
                    ExceptionManager.Publish(ex)
                Finally
                    _mainConnection.Close()
                    _sqlCmd.Dispose()
                    myDataAdapter.Dispose()
                End Try
            End Get
        End Property

        Public Property NoBukti() As SqlTypes.SqlString
            Get
                Return _noBukti
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                ' Null is refused here. An empty SqlString is not Null, so it passes this check.
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("NoBukti", "NoBukti can't be NULL")
                Else
                    _noBukti = Value
                End If
            End Set
        End Property

        Public Property TglOpname() As SqlTypes.SqlDateTime
            Get
                Return _tglOpname
            End Get
            Set(ByVal Value As SqlTypes.SqlDateTime)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("tglOpname", "tglOpname can't be NULL")
                Else
                    _tglOpname = Value
                End If
            End Set
        End Property

        Public Property KdGudang() As SqlTypes.SqlString
            Get
                Return _kdgudang
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdGudang", "KdGudang can't be NULL")
                Else
                    _kdgudang = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Accepts Null with no check, unlike most properties here.
        ''' </summary>
        Public Property [Group]() As SqlTypes.SqlString
            Get
                Return _Group
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                _Group = Value
            End Set
        End Property

        Public Property KdLokasi() As SqlTypes.SqlString
            Get
                Return _kdlokasi
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdLokasi", "KdLokasi can't be NULL")
                Else
                    _kdlokasi = Value
                End If
            End Set
        End Property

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

        Public Property Qty() As SqlTypes.SqlDouble
            Get
                Return _Qty
            End Get
            Set(ByVal Value As SqlTypes.SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Qty", "Qty can't be NULL")
                Else
                    _Qty = Value
                End If
            End Set
        End Property

        Public Property SatAdjust() As SqlTypes.SqlString
            Get
                Return _satadjust
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("SatAdjust", "SatAdjust can't be NULL")
                Else
                    _satadjust = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Accepts Null, so a line with no expiry date can be stored.
        ''' </summary>
        Public Property Expired() As SqlTypes.SqlDateTime
            Get
                Return _expired
            End Get
            Set(ByVal Value As SqlTypes.SqlDateTime)
                _expired = Value
            End Set

        End Property

        Public Property KetAdjust() As SqlTypes.SqlString
            Get
                Return _ketadjust
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KetAdjust", "KetAdjust can't be NULL")
                Else
                    _ketadjust = Value
                End If
            End Set
        End Property

        Public Property KetOpname() As SqlTypes.SqlString
            Get
                Return _ketopname
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KetOpname", "KetOpname can't be NULL")
                Else
                    _ketopname = Value
                End If
            End Set
        End Property

        Public Property Status() As SqlTypes.SqlString
            Get
                Return _status
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Status", "Status can't be NULL")
                Else
                    _status = Value
                End If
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

        ''' <summary>
        ''' Accepts Null with no check.
        ''' </summary>
        Public Property StOpname() As SqlTypes.SqlBoolean
            Get
                Return _stopname
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                _stopname = Value
            End Set
        End Property

        Public Property QtyNow() As SqlTypes.SqlDouble
            Get
                Return _qtynow
            End Get
            Set(ByVal Value As SqlTypes.SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("QtyNow", "QtyNow can't be NULL")
                Else
                    _qtynow = Value
                End If
            End Set
        End Property

        Public Property SatNow() As SqlTypes.SqlString
            Get
                Return _satnow
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("SatNow", "SatNow can't be NULL")
                Else
                    _satnow = Value
                End If
            End Set
        End Property

        Public Property HargaNow() As SqlTypes.SqlDouble
            Get
                Return _harganow
            End Get
            Set(ByVal Value As SqlTypes.SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("HargaNow", "HargaNow can't be NULL")
                Else
                    _harganow = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Accepts Null with no check.
        ''' </summary>
        Public Property Posting() As SqlTypes.SqlBoolean
            Get
                Return _posting
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                _posting = Value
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

        Public Property Nama() As SqlTypes.SqlString
            Get
                Return _nama
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Nama", "Nama can't be NULL")
                Else
                    _nama = Value
                End If
            End Set
        End Property

        Public Property Page() As SqlTypes.SqlString
            Get
                Return _page
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Page", "Page can't be NULL")
                Else
                    _page = Value
                End If
            End Set
        End Property

        Public Property NmBarang() As SqlTypes.SqlString
            Get
                Return _nmbarang
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("NmBarang", "NmBarang can't be NULL")
                Else
                    _nmbarang = Value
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

        Public Property Koreksi() As SqlTypes.SqlBoolean
            Get
                Return _koreksi
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                _koreksi = Value
            End Set
        End Property

        Public Property DaTgAdjust() As SqlTypes.SqlDateTime
            Get
                Return _datgadjust
            End Get
            Set(ByVal Value As SqlTypes.SqlDateTime)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("datgadjust", "datgadjust can't be NULL")
                Else
                    _datgadjust = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' The count number used by Insert, InsertKoreksi and IsItemPosting. The name passed to the
        ''' exception contains spaces.
        ''' </summary>
        Public Property NoStockOpname() As SqlTypes.SqlString
            Get
                Return _nostockopname
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("No Stock Opname", "No Stock Opname can't be NULL")
                Else
                    _nostockopname = Value
                End If
            End Set
        End Property
    End Class
End Namespace
