Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.Common
Imports DRAVANIX.SystemFrameWork
Imports System.Text

Namespace BussinessRules
''' <summary>
''' Header of a receivable payment, keyed by Notrans. Its writes report True on success, or publish
''' the exception and return False. It also builds the next payment number through its default
''' property.
''' </summary>
Public Class ByrPiutangCHD
    Inherits BRInteractionBase

#Region " Class Member Declarations "
    Private _posting As SqlBoolean
    ''' <summary>
    ''' Like all SqlTypes fields these start Null and go to the procedures as SQL NULL until set.
    ''' _nokb is the only one whose property accepts Null.
    ''' </summary>
    Private _novoucher, _norek, _updater, _nogiro, _kdCustomer, _notrans, _kdBayar, _kdbank, _nokb As SqlString
    Private _lupdate1, _tglvoucher, _tgl As SqlDateTime
#End Region

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Stores the string through the inherited ConnectionString property. Every method below opens
    ''' and closes _mainConnection, which comes from the base class.
    ''' </summary>
    Public Sub New(ByVal strConnectionString As String)
        ConnectionString = strConnectionString
    End Sub

    ''' <summary>
    ''' Insert and Update send the same thirteen parameters, so a new header column has to be added
    ''' to both.
    ''' </summary>
    Public Overrides Function Insert() As Boolean
        Dim cmdToExecute As SqlCommand = New SqlCommand

        ' The procedure's parameter names must match the names added below, because the command is
        ' called by name as a stored procedure.
        cmdToExecute.CommandText = "dbo.[spfm_HdByrPiutangC_Insert]"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute.Connection = _mainConnection
        Try
            With cmdToExecute
                ' The constructor arguments are name, type, size, direction, nullable flag,
                ' precision, scale, source column, row version and value. The False nullable flag
                ' is only metadata, so a Null field is still sent as SQL NULL. The source column
                ' and row version matter only with a data adapter.
                .Parameters.Add(New SqlParameter("@notrans", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _notrans))
                ' _tgl is exposed only through the read-only Tgl property.
                .Parameters.Add(New SqlParameter("@tgl", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tgl))
                ' For character parameters, a value longer than the given Size is cut to that
                ' length when it is sent. This applies to @kdCustomer (10), @kdBayar and @kdbank
                ' (5), @norek and @novoucher (20), and @nogiro (15).
                .Parameters.Add(New SqlParameter("@kdCustomer", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdCustomer))
                .Parameters.Add(New SqlParameter("@kdBayar", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdBayar))
                .Parameters.Add(New SqlParameter("@kdbank", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdbank))
                .Parameters.Add(New SqlParameter("@norek", SqlDbType.Char, 20, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _norek))
                .Parameters.Add(New SqlParameter("@novoucher", SqlDbType.Char, 20, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _novoucher))
                .Parameters.Add(New SqlParameter("@tglvoucher", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tglvoucher))
                .Parameters.Add(New SqlParameter("@nogiro", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nogiro))
                ' Posting is sent as a bit.
                .Parameters.Add(New SqlParameter("@posting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _posting))
                ' Lupdate1 is sent exactly as the caller set it. Nothing here stamps the current
                ' time, so a caller that never assigns it sends SQL NULL.
                .Parameters.Add(New SqlParameter("@lupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _lupdate1))
                .Parameters.Add(New SqlParameter("@updater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))
                ' This is the only VarChar parameter. The other code fields are fixed-length Char.
                .Parameters.Add(New SqlParameter("@nokb", SqlDbType.VarChar, 20, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nokb))

                ' Open throws if the connection was left open, and that is published as a failed
                ' call. Each method opens and closes the connection itself, so separate header and
                ' detail calls are separate executions.
                _mainConnection.Open()
                ' The affected-row count is discarded. A procedure that inserts nothing without
                ' raising an error still makes Insert return True.
                .ExecuteNonQuery()
                ' This line is reached only after ExecuteNonQuery returns. On any exception the
                ' function keeps its default value, False.
                Insert = True
            End With
        Catch ex As Exception
            'Manage Exception with ExceptionManager
            ExceptionManager.Publish(ex)
        Finally
            ' Finally runs on both success and failure, so the connection is closed for the next
            ' call. Calling Close on a SqlConnection that never opened does not throw.
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try
    End Function

    Public Overrides Function Update() As Boolean
        Dim cmdToExecute As SqlCommand = New SqlCommand

        cmdToExecute.CommandText = "dbo.[spfm_HdByrPiutangC_Update]"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute.Connection = _mainConnection
        Try
            With cmdToExecute
                .Parameters.Add(New SqlParameter("@notrans", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _notrans))
                .Parameters.Add(New SqlParameter("@tgl", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tgl))
                .Parameters.Add(New SqlParameter("@kdCustomer", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdCustomer))
                .Parameters.Add(New SqlParameter("@kdBayar", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdBayar))
                .Parameters.Add(New SqlParameter("@kdbank", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdbank))
                .Parameters.Add(New SqlParameter("@norek", SqlDbType.Char, 20, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _norek))
                .Parameters.Add(New SqlParameter("@novoucher", SqlDbType.Char, 20, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _novoucher))
                .Parameters.Add(New SqlParameter("@tglvoucher", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tglvoucher))
                .Parameters.Add(New SqlParameter("@nogiro", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nogiro))
                .Parameters.Add(New SqlParameter("@posting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _posting))
                .Parameters.Add(New SqlParameter("@lupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _lupdate1))
                .Parameters.Add(New SqlParameter("@updater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))
                .Parameters.Add(New SqlParameter("@nokb", SqlDbType.VarChar, 20, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nokb))

                _mainConnection.Open()
                .ExecuteNonQuery()
                ' True means only that the procedure ran without error. It does not mean that a
                ' row with this Notrans existed.
                Update = True
            End With
        Catch ex As Exception
            'Manage Exception with ExceptionManager
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try
    End Function

    Public Overrides Function Delete() As Boolean
        Dim cmdToExecute As SqlCommand = New SqlCommand

        cmdToExecute.CommandText = "dbo.[spfm_HdByrPiutangC_Delete]"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute.Connection = _mainConnection
        Try
            With cmdToExecute
                .Parameters.Add(New SqlParameter("@notrans", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _notrans))
                _mainConnection.Open()
                .ExecuteNonQuery()
                Delete = True
            End With
        Catch ex As Exception
            'Manage Exception with ExceptionManager
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Fills a fresh table named fm_HdByrPiutangC on each call. If an exception is published, the
    ''' function returns Nothing rather than an empty table, so callers must check for Nothing.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand

        cmdToExecute.CommandText = "dbo.[spfm_HdByrPiutangC_SelectAll]"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        Dim resultTable As DataTable = New DataTable("fm_HdByrPiutangC")
        ' The adapter holds a reference to the command, so the Connection assigned on the next
        ' line is the one Fill uses.
        Dim da As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
        cmdToExecute.Connection = _mainConnection
        Try
            ' The connection is opened explicitly. Fill leaves an already-open connection open,
            ' which is why the Finally block closes it.
            _mainConnection.Open()
            da.Fill(resultTable)
            SelectAll = resultTable
        Catch ex As Exception
            'Manage Exception with ExceptionManager
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
            ' The command and the adapter are both disposed. The returned DataTable stays usable
            ' because it no longer depends on either of them.
            da.Dispose()
        End Try
    End Function

    Public Function DeleteByNoTransaksi() As Boolean
        Dim cmdToExecute As SqlCommand = New SqlCommand

        ' Keys on the same @notrans value as Delete but goes through a different procedure.
        cmdToExecute.CommandText = "dbo.[spfm_ByrPenjC_DeleteByNoBukti]"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute.Connection = _mainConnection
        Try
            With cmdToExecute
                .Parameters.Add(New SqlParameter("@notrans", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _notrans))
                _mainConnection.Open()
                .ExecuteNonQuery()
                ' As with Delete, the success flag does not tell whether any rows were removed.
                DeleteByNoTransaksi = True
            End With
        Catch ex As Exception
            'Manage Exception with ExceptionManager
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' This is the class's default property, so instance(someDate) calls it directly. It only
    ''' computes a number; it does not assign Notrans, so the caller must set Notrans from the
    ''' result. Two calls made before the first number is saved read the same maximum and return the
    ''' same number.
    ''' </summary>
    Default Public ReadOnly Property NewTransactionNumber(ByVal tglTrans As Date) As SqlString
        Get
            Dim cmdToExecute As SqlCommand = New SqlCommand
            Dim strError As String
            Dim tBuktiTerakhir As String
            Dim noTrans As New StringBuilder()

            cmdToExecute.CommandText = "spfm_ByrPenjCHd_GetMaxNoBukti"
            cmdToExecute.CommandType = CommandType.StoredProcedure

            ' The table is local to this call and only its first row is read.
            Dim resultTable As DataTable = New DataTable("fm_hd")
            Dim da As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)

            cmdToExecute.Connection = _mainConnection
            Try
                ' The same date drives both the lookup and the yy part of the prefix.
                cmdToExecute.Parameters.Add(New SqlParameter("@datgltrans", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, tglTrans))

                _mainConnection.Open()
                da.Fill(resultTable)
                ' If the procedure returns no row, the Get ends without a Return and the property
                ' yields Nothing. An exception also ends in Nothing, after it is published.
                If resultTable.Rows.Count > 0 Then
                    ' The column must be named noBuktiMax, or Item throws. If the procedure
                    ' returns a database NULL here, converting it to String throws. The Catch then
                    ' publishes the exception and the property yields Nothing, not a number ending
                    ' in 000001.
                    tBuktiTerakhir = resultTable.Rows(0).Item("noBuktiMax")
                    ' An empty or blank maximum starts the sequence at 000001.
                    If Len(Trim(tBuktiTerakhir)) > 0 Then
                        noTrans.Append("BC")
                        ' The format "yy" gives the last two digits of tglTrans's year. So every
                        ' number built here is "BC", then those two digits, then the running part.
                        noTrans.Append(Format(tglTrans, "yy"))
                        ' Takes the last six characters of the trimmed maximum and adds one. For
                        ' example, a maximum ending in "000041" gives 42, formatted as "000042".
                        ' Those six characters must be numeric or CInt throws. After 999999 the
                        ' running part becomes 1000000, which is seven digits, so the result is
                        ' eleven characters long.
                        noTrans.Append(Format(CInt(Right(tBuktiTerakhir.Trim, 6)) + 1, "0#####"))
                    Else
                        noTrans.Append("BC")
                        noTrans.Append(Format(tglTrans, "yy"))
                        ' Format(1, "0#####") pads to six digits, giving "000001". Together with
                        ' "BC" and the two-digit year, the result is ten characters, which matches
                        ' the Char(10) size of @notrans.
                        noTrans.Append(Format(1, "0#####"))
                    End If
                    ' The return happens inside Try, so the Finally block below still closes the
                    ' connection before the value reaches the caller.
                    Return New SqlString(noTrans.ToString)
                End If
            Catch ex As Exception
                'Manage Exception with ExceptionManager
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
                da.Dispose()
            End Try
        End Get
    End Property

#Region " Class Property Declarations "

    ''' <summary>
    ''' Notrans is the key used by Update, Delete and DeleteByNoTransaksi. It must be assigned
    ''' before any of them is called, or they send SQL NULL.
    ''' </summary>
    Public Property [Notrans]() As SqlString
        Get
            Return _notrans
        End Get
        Set(ByVal Value As SqlString)
            ' A Null assignment throws ArgumentOutOfRangeException and leaves the previous value
            ' in place. KdCustomer, KdBayar, Kdbank, Norek, Novoucher, Tglvoucher, Nogiro,
            ' Posting, Lupdate1 and Updater use the same guard.
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Notrans", "Notrans can't be NULL")
            Else
                _notrans = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' There is no setter, so _tgl cannot be assigned through this class's properties.
    ''' </summary>
    Public ReadOnly Property [Tgl]() As SqlDateTime
        Get
            Return _tgl
        End Get
    End Property

    ''' <summary>
    ''' Sent as Char(10). Assigning a value does not trim or check its length, so anything longer is
    ''' cut when it is sent.
    ''' </summary>
    Public Property [KdCustomer]() As SqlString
        Get
            Return _kdCustomer
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("KdCustomer", "KdCustomer can't be NULL")
            Else
                _kdCustomer = Value
            End If
        End Set
    End Property

    Public Property [KdBayar]() As SqlString
        Get
            Return _kdBayar
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("KdBayar", "KdBayar can't be NULL")
            Else
                _kdBayar = Value
            End If
        End Set
    End Property

    Public Property [Kdbank]() As SqlString
        Get
            Return _kdbank
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Kdbank", "Kdbank can't be NULL")
            Else
                _kdbank = Value
            End If
        End Set
    End Property

    Public Property [Norek]() As SqlString
        Get
            Return _norek
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Norek", "Norek can't be NULL")
            Else
                _norek = Value
            End If
        End Set
    End Property

    Public Property [Novoucher]() As SqlString
        Get
            Return _novoucher
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Novoucher", "Novoucher can't be NULL")
            Else
                _novoucher = Value
            End If
        End Set
    End Property

    Public Property [Tglvoucher]() As SqlDateTime
        Get
            Return _tglvoucher
        End Get
        Set(ByVal Value As SqlDateTime)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Tglvoucher", "Tglvoucher can't be NULL")
            Else
                _tglvoucher = Value
            End If
        End Set
    End Property

    Public Property [Nogiro]() As SqlString
        Get
            Return _nogiro
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Nogiro", "Nogiro can't be NULL")
            Else
                _nogiro = Value
            End If
        End Set
    End Property

    Public Property [Posting]() As SqlBoolean
        Get
            Return _posting
        End Get
        Set(ByVal Value As SqlBoolean)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Posting", "Posting can't be NULL")
            Else
                _posting = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Because of the Null guard, a caller can overwrite this timestamp but cannot clear it.
    ''' </summary>
    Public Property [Lupdate1]() As SqlDateTime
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

    Public Property [Updater]() As SqlString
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

    Public Property noKb() As SqlString
        Get
            Return _nokb
        End Get
        Set(ByVal Value As SqlString)
            _nokb = Value
        End Set
    End Property

#End Region

End Class
End Namespace
