' Holds one detail row's values in SqlTypes fields and moves them to and from the database through
' stored procedures. Callers fill the fields through the property setters, then call Insert,
' Update, Delete, DeleteByNoTerima or SelectAll. Each call builds its own command on the inherited
' _mainConnection, opens the connection, runs the procedure, and closes it in Finally. Failures
' are caught and published, never rethrown: the method then returns False or Nothing, and any
' SqlException is kept for the Exception property. Because the calls share one connection object,
' they are meant to run one at a time on an instance.
Imports DRAVANIX.Common
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Namespace BussinessRules
    ''' <summary>
    ''' The inherited base declares Insert, Update, Delete and SelectAll, which this class
    ''' overrides, and supplies _mainConnection and ConnectionString.
    ''' </summary>
    Public Class FakturDT
        Inherits BRInteractionBase


#Region " SqlMember Property "

        ''' <summary>
        ''' A SqlTypes structure left at its default value is Null. The setters below reject only
        ''' later Null assignments, so a field never set stays Null and is sent to the procedure as
        ''' a database NULL.
        ''' </summary>
        Private _novoucher As SqlString
        Private _noterima As SqlString
        Private _nofpajak As SqlString
        Private _tglfpajak As SqlString
        Private _nofaktur As SqlString
        Private _keterangan As SqlString
        Private _tanggal As SqlDateTime
        Private _jumlah As SqlMoney
        Private _diskondt As SqlMoney
        Private _diskon As SqlMoney
        Private _ppn As SqlMoney
        Private _retur As SqlMoney
        Private _meterai As SqlMoney
        Private _total As SqlMoney
        Private _ongkos As SqlMoney
        Private _uangmuka As SqlMoney
        Private _ppntf As SqlBoolean
        Private _notaretur As SqlBoolean
        Private _fppntf As SqlDouble
        Private _MeteraiTF As SqlDouble
        Private _diskonpctf As SqlDouble
        Private _diskonrptf As SqlDouble

#End Region

#Region " Additional Member "

        ''' <summary>
        ''' Written only inside the Catch blocks, so after a successful call it still holds whatever
        ''' the last failed call stored.
        ''' </summary>
        Private _Ex As SqlException
        Private _NewTFNumber As String

#End Region

#Region " Constructors Method "

        ''' <summary>
        ''' Leaves ConnectionString to whatever the base constructor sets.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' VB calls the parameterless base constructor implicitly before this assignment, so the
        ''' base setup still runs.
        ''' </summary>
        Public Sub New(ByVal strConnectionString As String)
            ConnectionString = strConnectionString
        End Sub

#End Region

#Region " Insert,Update,Delete,Select "

        ''' <summary>
        ''' Returns True only when ExecuteNonQuery finishes without throwing. On any exception the
        ''' Catch block has no Return, so the function ends with the Boolean default False.
        ''' </summary>
        Public Overrides Function Insert() As Boolean

            Dim _cmd As New SqlCommand
            _cmd.CommandText = "spfm_TukarFakturDT_Insert"
            _cmd.CommandType = CommandType.StoredProcedure
            _cmd.Connection = _mainConnection

            Try
                ' Only the name, type, size, precision, scale and the final value argument matter
                ' here. Source column and DataRowVersion are read only by DataAdapter updates, and
                ' this command is executed directly.
                _cmd.Parameters.Add(New SqlParameter("@snovoucher", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _novoucher))
                _cmd.Parameters.Add(New SqlParameter("@snoterima", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noterima))
                _cmd.Parameters.Add(New SqlParameter("@snofpajak", SqlDbType.Char, 20, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nofpajak))
                _cmd.Parameters.Add(New SqlParameter("@stglfpajak", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _tglfpajak))
                _cmd.Parameters.Add(New SqlParameter("@snofaktur", SqlDbType.Char, 20, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nofaktur))
                ' Precision 23 and scale 3 describe SQL datetime; a value outside the SqlDateTime
                ' range cannot reach this point, because SqlDateTime itself refuses to hold it.
                _cmd.Parameters.Add(New SqlParameter("@datanggal", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tanggal))
                ' Every Money parameter uses size 8, precision 19 and scale 4, the layout of SQL
                ' money, so SqlMoney values pass without conversion.
                _cmd.Parameters.Add(New SqlParameter("@fjumlah", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _jumlah))
                _cmd.Parameters.Add(New SqlParameter("@fdiskondt", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _diskondt))
                _cmd.Parameters.Add(New SqlParameter("@fdiskon", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _diskon))
                _cmd.Parameters.Add(New SqlParameter("@fppn", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _ppn))
                _cmd.Parameters.Add(New SqlParameter("@fretur", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _retur))
                _cmd.Parameters.Add(New SqlParameter("@fmeterai", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _meterai))
                _cmd.Parameters.Add(New SqlParameter("@ongkos", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _ongkos))
                _cmd.Parameters.Add(New SqlParameter("@uangmuka", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _uangmuka))
                _cmd.Parameters.Add(New SqlParameter("@ftotal", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _total))
                _cmd.Parameters.Add(New SqlParameter("@sketerangan", SqlDbType.Char, 30, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _keterangan))
                ' This is the last of the 17 parameters, and Update sends the same list. The names
                ' must match the procedure's declared parameters, because the command binds them
                ' by name.
                _cmd.Parameters.Add(New SqlParameter("@bnotaretur", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _notaretur))

                ' Opening here, inside Try, means an Open failure is caught like any execution
                ' error, and Finally still runs Close and Dispose.
                _mainConnection.Open()
                _cmd.ExecuteNonQuery()
                Return True
            Catch e As Exception
                ' TryCast yields Nothing for any exception that is not a SqlException. For
                ' example, an InvalidOperationException from Open leaves _Ex as Nothing, and the
                ' call still returns False.
                _Ex = TryCast(e, SqlException)
                ExceptionManager.Publish(e)
            Finally
                ' Close runs on both paths, so the shared connection is returned closed whether
                ' the procedure succeeded or threw.
                _mainConnection.Close()
                _cmd.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Follows the same open, execute, close pattern as Insert and returns False on failure for
        ''' the same reason. How the row to change is matched is decided by the procedure, not here.
        ''' </summary>
        Public Overrides Function Update() As Boolean

            Dim _cmd As New SqlCommand
            _cmd.CommandText = "spfm_TukarFakturDT_Update"
            _cmd.CommandType = CommandType.StoredProcedure
            _cmd.Connection = _mainConnection

            Try

                ' Sends the full field set, so any field never assigned goes to the procedure as
                ' NULL instead of keeping its stored value.
                _cmd.Parameters.Add(New SqlParameter("@snovoucher", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _novoucher))
                _cmd.Parameters.Add(New SqlParameter("@snoterima", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noterima))
                _cmd.Parameters.Add(New SqlParameter("@snofpajak", SqlDbType.Char, 20, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nofpajak))
                _cmd.Parameters.Add(New SqlParameter("@stglfpajak", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _tglfpajak))
                _cmd.Parameters.Add(New SqlParameter("@snofaktur", SqlDbType.Char, 20, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nofaktur))
                _cmd.Parameters.Add(New SqlParameter("@datanggal", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tanggal))
                _cmd.Parameters.Add(New SqlParameter("@fjumlah", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _jumlah))
                _cmd.Parameters.Add(New SqlParameter("@fdiskondt", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _diskondt))
                _cmd.Parameters.Add(New SqlParameter("@fdiskon", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _diskon))
                _cmd.Parameters.Add(New SqlParameter("@fppn", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _ppn))
                _cmd.Parameters.Add(New SqlParameter("@fretur", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _retur))
                _cmd.Parameters.Add(New SqlParameter("@fmeterai", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _meterai))
                _cmd.Parameters.Add(New SqlParameter("@ongkos", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _ongkos))
                _cmd.Parameters.Add(New SqlParameter("@uangmuka", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _uangmuka))
                _cmd.Parameters.Add(New SqlParameter("@ftotal", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _total))
                _cmd.Parameters.Add(New SqlParameter("@sketerangan", SqlDbType.Char, 30, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _keterangan))
                _cmd.Parameters.Add(New SqlParameter("@bnotaretur", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _notaretur))

                _mainConnection.Open()
                _cmd.ExecuteNonQuery()
                Return True

            Catch e As Exception
                _Ex = TryCast(e, SqlException)
                ExceptionManager.Publish(e)
            Finally
                _mainConnection.Close()
                _cmd.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Sends only the voucher value. The procedure alone decides which rows that value removes.
        ''' </summary>
        Public Overrides Function Delete() As Boolean
            Dim _cmd As New SqlCommand
            _cmd.CommandText = "spfm_TukarFakturDT_Delete"
            _cmd.CommandType = CommandType.StoredProcedure
            _cmd.Connection = _mainConnection

            Try
                ' If NoVoucher was never set, _novoucher is Null and the procedure receives NULL
                ' here.
                _cmd.Parameters.Add(New SqlParameter("@snovoucher", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _novoucher))

                _mainConnection.Open()
                _cmd.ExecuteNonQuery()
                Return True
            Catch e As Exception
                _Ex = TryCast(e, SqlException)
                ExceptionManager.Publish(e)
            Finally
                _mainConnection.Close()
                _cmd.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Unlike Delete, this call passes both the voucher and the NoTerima value, so both fields
        ''' should be set before calling.
        ''' </summary>
        Public Function DeleteByNoTerima() As Boolean
            Dim _cmd As New SqlCommand
            _cmd.CommandText = "spfm_TukarFakturDT_DeleteByNoTerima"
            _cmd.CommandType = CommandType.StoredProcedure
            _cmd.Connection = _mainConnection

            Try
                ' Both parameter values are read from fields filled through the NoVoucher and
                ' NoTerima setters, so those setters should run first.
                _cmd.Parameters.Add(New SqlParameter("@snovoucher", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _novoucher))
                _cmd.Parameters.Add(New SqlParameter("@snoterima", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noterima))

                _mainConnection.Open()
                _cmd.ExecuteNonQuery()
                Return True
            Catch e As Exception
                _Ex = TryCast(e, SqlException)
                ExceptionManager.Publish(e)
            Finally
                _mainConnection.Close()
                _cmd.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Returns the filled table on success. On failure the Catch block has no Return, so the
        ''' caller receives Nothing and must check for it before reading rows.
        ''' </summary>
        Public Overrides Function SelectAll() As DataTable
            Dim _cmd As New SqlCommand
            _cmd.CommandText = "spfm_TukarFakturDT_SelectAll"
            _cmd.CommandType = CommandType.StoredProcedure
            ' The table name is fixed, so callers that look the table up by name in a DataSet get
            ' this name.
            Dim oTable As New DataTable("fm_dtfaktur")
            ' The adapter uses _cmd as its SelectCommand, so assigning the connection on the next
            ' line, after construction, still takes effect before Fill.
            Dim oAdapter As New SqlDataAdapter(_cmd)
            _cmd.Connection = _mainConnection
            Try
                _mainConnection.Open()
                ' Fill leaves an already open connection open, which is why Finally closes it
                ' explicitly.
                oAdapter.Fill(oTable)
                Return oTable
            Catch e As Exception
                _Ex = TryCast(e, SqlException)
                ExceptionManager.Publish(e)
            Finally
                _mainConnection.Close()
                _cmd.Dispose()
                ' Disposing the adapter does not affect the table already returned, since the rows
                ' were copied into oTable by Fill.
                oAdapter.Dispose()
            End Try
        End Function

#End Region

#Region " Additional Property "

        Public ReadOnly Property NewTFNumber() As String
            Get
                Return _NewTFNumber
            End Get
        End Property

        ''' <summary>
        ''' This and the other guarded setters throw ArgumentOutOfRangeException for a Null value
        ''' and leave the old value in place. A caller that maps database NULLs onto these
        ''' properties must handle the exception or skip the assignment.
        ''' </summary>
        Public Property NoVoucher() As SqlString
            Get
                Return _novoucher
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("NoVoucher", "NoVoucher can't be NULL")
                Else
                    _novoucher = Value
                End If
            End Set
        End Property

        Public Property NoTerima() As SqlString
            Get
                Return _noterima
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("NoTerima", "NoTerima can't be NULL")
                Else
                    _noterima = Value
                End If
            End Set
        End Property

        Public Property NoFPajak() As SqlString
            Get
                Return _nofpajak
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("NoFPajak", "NoFPajak can't be NULL")
                Else
                    _nofpajak = Value
                End If
            End Set
        End Property

        Public Property TglFPajak() As SqlString
            Get
                Return _tglfpajak
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("TglFPajak", "TglFPajak can't be NULL")
                Else
                    _tglfpajak = Value
                End If
            End Set
        End Property

        Public Property NoFaktur() As SqlString
            Get
                Return _nofaktur
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("NoFaktur", "NoFaktur can't be NULL")
                Else
                    _nofaktur = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' The Null check runs only on assignment; a Tanggal never set stays Null and is sent as
        ''' NULL by Insert and Update.
        ''' </summary>
        Public Property Tanggal() As SqlDateTime
            Get
                Return _tanggal
            End Get
            Set(ByVal Value As SqlDateTime)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Tanggal", "Tanggal can't be NULL")
                Else
                    _tanggal = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' SqlMoney already limits the value to the money range, so this setter checks only for
        ''' Null.
        ''' </summary>
        Public Property Jumlah() As SqlMoney
            Get
                Return _jumlah
            End Get
            Set(ByVal Value As SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Jumlah", "Jumlah can't be NULL")
                Else
                    _jumlah = Value
                End If
            End Set
        End Property

        Public Property DiskonDT() As SqlMoney
            Get
                Return _diskondt
            End Get
            Set(ByVal Value As SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("DiskonDT", "DiskonDT can't be NULL")
                Else
                    _diskondt = Value
                End If
            End Set
        End Property

        Public Property Diskon() As SqlMoney
            Get
                Return _diskon
            End Get
            Set(ByVal Value As SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Diskon", "Diskon can't be NULL")
                Else
                    _diskon = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' The double-typed properties here and below reject Null like the money ones, but their
        ''' fields do not appear in any parameter list of this class.
        ''' </summary>
        Public Property DiskonpcTF() As SqlDouble
            Get
                Return _diskonpctf
            End Get
            Set(ByVal Value As SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("DiskonpcTF", "DiskonpcTF can't be NULL")
                Else
                    _diskonpctf = Value
                End If
            End Set
        End Property

        Public Property DiskonRpTF() As SqlDouble
            Get
                Return _diskonrptf
            End Get
            Set(ByVal Value As SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("DiskonrpTF", "DiskonrpTF can't be NULL")
                Else
                    _diskonrptf = Value
                End If
            End Set
        End Property

        Public Property PPn() As SqlMoney
            Get
                Return _ppn
            End Get
            Set(ByVal Value As SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("PPn", "PPn can't be NULL")
                Else
                    _ppn = Value
                End If
            End Set
        End Property

        Public Property Retur() As SqlMoney
            Get
                Return _retur
            End Get
            Set(ByVal Value As SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Retur", "Retur can't be NULL")
                Else
                    _retur = Value
                End If
            End Set
        End Property

        Public Property Meterai() As SqlMoney
            Get
                Return _meterai
            End Get
            Set(ByVal Value As SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Meterai", "Meterai can't be NULL")
                Else
                    _meterai = Value
                End If
            End Set
        End Property

        Public Property Total() As SqlMoney
            Get
                Return _total
            End Get
            Set(ByVal Value As SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Total", "Total can't be NULL")
                Else
                    _total = Value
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

        ''' <summary>
        ''' Unlike most setters, this one accepts Null, so PPnTF can be cleared back to Null after
        ''' being set.
        ''' </summary>
        Public Property PPnTF() As SqlBoolean
            Get
                Return _ppntf
            End Get
            Set(ByVal Value As SqlBoolean)
                _ppntf = Value
            End Set
        End Property

        Public Property FPPnTF() As SqlDouble
            Get
                Return _fppntf
            End Get
            Set(ByVal Value As SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("FPPnTF", "FPPnTF can't be NULL")
                Else
                    _fppntf = Value
                End If
            End Set
        End Property

        Public Property MeteraiTF() As SqlDouble
            Get
                Return _MeteraiTF
            End Get
            Set(ByVal Value As SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("MeteraiTF", "MeteraiTF can't be NULL")
                Else
                    _MeteraiTF = Value
                End If
            End Set
        End Property

        Public Property NotaRetur() As SqlBoolean
            Get
                Return _notaretur
            End Get
            Set(ByVal Value As SqlBoolean)
                _notaretur = Value
            End Set
        End Property

        ''' <summary>
        ''' Lower-case names are kept as declared, and the exception message uses the same spelling.
        ''' </summary>
        Public Property ongkos() As SqlMoney
            Get
                Return _ongkos
            End Get
            Set(ByVal Value As SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("ongkos", "ongkos can't be NULL")
                Else
                    _ongkos = Value
                End If
            End Set
        End Property

        Public Property uangmuka() As SqlMoney
            Get
                Return _uangmuka
            End Get
            Set(ByVal Value As SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("uangmuka", "uangmuka can't be NULL")
                Else
                    _uangmuka = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Returns the SqlException from the latest failed call, or Nothing if that failure was of
        ''' another type or if no call has failed yet.
        ''' </summary>
        Public ReadOnly Property Exception() As System.Exception
            Get
                Return _Ex
            End Get
        End Property

#End Region

    End Class
End Namespace
