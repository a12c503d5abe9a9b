' Holds one return-document header record in typed SQL fields and moves it to and from the
' database through stored procedures. Values are set through validating properties, then Insert
' and Update send all eleven fields, Delete sends only the document number, SelectAll fills a
' DataTable, and NewTransactionNumber builds the next document number from the highest one the
' database reports. Every method opens the inherited _mainConnection itself and closes it in
' Finally, so calls on one instance must not overlap. Database failures go to
' ExceptionManager.Publish and are not rethrown; callers see them only as False, Nothing or a Null
' number.
Option Strict Off
Option Explicit On

Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Text
Imports DRAVANIX.Common

Namespace BussinessRules
Public Class returResepOdcHD
    Inherits BRInteractionBase

    ' default constructor
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Stores the connection string on the base class before any database call; the parameterless
    ''' constructor leaves ConnectionString for the caller to set.
    ''' </summary>
    Public Sub New(ByVal strConnectionString As String)
        MyBase.New()
        Me.ConnectionString = strConnectionString
    End Sub

#Region "Class Property Declarations"
    ''' <summary>
    ''' All SqlTypes fields start as Null, because that is the default value of these structures,
    ''' and stay Null until their property is set.
    ''' </summary>
    Private _posting As SqlTypes.SqlBoolean
    Private _ppn As SqlTypes.SqlBoolean
    Private _nobukti As SqlTypes.SqlString
    Private _kdgudang As SqlTypes.SqlString
    Private _kdlokasi As SqlTypes.SqlString
    Private _tipe As SqlTypes.SqlString
    Private _buktirsp As SqlTypes.SqlString
    Private _updater As SqlTypes.SqlString
    Private _tgtrans As SqlTypes.SqlDateTime
    Private _lupdate1 As SqlTypes.SqlDateTime
    Private _fppn As SqlTypes.SqlDouble
#End Region

    ''' <summary>
    ''' oRet starts False and becomes True only when ExecuteNonQuery returns without an exception,
    ''' so False covers both a failed build and a failed execution.
    ''' </summary>
    Public Overrides Function Insert() As Boolean
        Dim oRet As Boolean
        Dim oCommand As SqlCommand = New SqlCommand()
        oCommand.CommandText = "spfm_ReturResepOdcHd_Insert"
        oCommand.CommandType = CommandType.StoredProcedure
        oCommand.Connection = _mainConnection

        Try
            ' Each constructor passes the field itself as the value, so an unset field goes out as
            ' a database NULL; DataRowVersion.Proposed and the empty source column only matter
            ' when an adapter binds parameters to a DataRow, which this call does not do.
            oCommand.Parameters.Add(New SqlParameter("@snobukti", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))
            oCommand.Parameters.Add(New SqlParameter("@datgtrans", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tgtrans))
            oCommand.Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
            oCommand.Parameters.Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
            oCommand.Parameters.Add(New SqlParameter("@stipe", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _tipe))
            oCommand.Parameters.Add(New SqlParameter("@sbuktirsp", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _buktirsp))
            oCommand.Parameters.Add(New SqlParameter("@bppn", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _ppn))
            oCommand.Parameters.Add(New SqlParameter("@ffppn", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _fppn))
            oCommand.Parameters.Add(New SqlParameter("@bposting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _posting))
            oCommand.Parameters.Add(New SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _lupdate1))
            oCommand.Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))

            ' The connection is opened only after all parameters are added; if adding one throws,
            ' Finally still calls Close, which does nothing on a connection that was never opened.
            _mainConnection.Open()
            oCommand.ExecuteNonQuery()
            oRet = True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            oCommand.Dispose()
        End Try

        Return oRet
    End Function

    ''' <summary>
    ''' Sends the same eleven parameters as Insert and differs only in the procedure name, so a
    ''' field added to one method has to be added to the other as well.
    ''' </summary>
    Public Overrides Function Update() As Boolean
        Dim oRet As Boolean
        Dim oCommand As SqlCommand = New SqlCommand()
        oCommand.CommandText = "spfm_ReturResepOdcHd_Update"
        oCommand.CommandType = CommandType.StoredProcedure
        oCommand.Connection = _mainConnection

        Try
            oCommand.Parameters.Add(New SqlParameter("@snobukti", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))
            oCommand.Parameters.Add(New SqlParameter("@datgtrans", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tgtrans))
            oCommand.Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
            oCommand.Parameters.Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
            oCommand.Parameters.Add(New SqlParameter("@stipe", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _tipe))
            oCommand.Parameters.Add(New SqlParameter("@sbuktirsp", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _buktirsp))
            oCommand.Parameters.Add(New SqlParameter("@bppn", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _ppn))
            oCommand.Parameters.Add(New SqlParameter("@ffppn", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _fppn))
            oCommand.Parameters.Add(New SqlParameter("@bposting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _posting))
            oCommand.Parameters.Add(New SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _lupdate1))
            oCommand.Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))


            _mainConnection.Open()
            oCommand.ExecuteNonQuery()
            oRet = True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            oCommand.Dispose()
        End Try

        Return oRet
    End Function

    ''' <summary>
    ''' Sends only _nobukti, so Nobukti must be set first; otherwise a NULL key goes to the
    ''' procedure.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        Dim oRet As Boolean
        Dim oCommand As SqlCommand = New SqlCommand()
        oCommand.CommandText = "spfm_ReturResepOdcHd_Delete"
        oCommand.CommandType = CommandType.StoredProcedure
        oCommand.Connection = _mainConnection

        Try

            oCommand.Parameters.Add(New SqlParameter("@snobukti", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))

            _mainConnection.Open()
            oCommand.ExecuteNonQuery()
            oRet = True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            oCommand.Dispose()
        End Try

        Return oRet
    End Function

    ''' <summary>
    ''' oRet stays Nothing when Open or Fill throws, so callers must check for Nothing before they
    ''' use the table.
    ''' </summary>
    Public Overrides Function SelectAll() As System.Data.DataTable
        Dim oRet As DataTable
        Dim oCommand As SqlCommand = New SqlCommand()
        oCommand.CommandText = "spfm_ReturResepOdcHd_SelectAll"
        oCommand.CommandType = CommandType.StoredProcedure
        ' The table is named so that it can be told apart once placed in a DataSet; the columns
        ' come from whatever the procedure returns.
        Dim oTable As DataTable = New DataTable("fm_hdreturrspodc")
        Dim oAdapter As SqlDataAdapter = New SqlDataAdapter(oCommand)
        oCommand.Connection = _mainConnection

        Try
            _mainConnection.Open()
            oAdapter.Fill(oTable)
            oRet = oTable
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            oCommand.Dispose()
            oAdapter.Dispose()
        End Try

        Return oRet
    End Function
    ''' <summary>
    ''' Builds "RO", then the two-digit year of tglTrans, then a six-digit counter. For example, if
    ''' the maximum returned is "RO24000123" and tglTrans falls in 2024, Right gives "000123", which
    ''' becomes 124, then "000124", so the result is "RO24000124". A blank maximum gives
    ''' "RO24000001".
    ''' </summary>
    Public ReadOnly Property NewTransactionNumber(ByVal tglTrans As DateTime) As SqlString
        Get
            Dim oRet As SqlString
            Dim oCommand As SqlCommand = New SqlCommand()
            Dim oSQLStr As StringBuilder = New StringBuilder
            Dim nospb As String
            Dim zspb As String

            oCommand.CommandText = "spfm_ReturResepOdcHd_GetMaxNoBukti"
            oCommand.CommandType = CommandType.StoredProcedure
            Dim oTable As DataTable = New DataTable("fm_hdreturrspodc")
            Dim oAdapter As SqlDataAdapter = New SqlDataAdapter(oCommand)
            oCommand.Connection = _mainConnection
            Try

                oCommand.Parameters.Add(New SqlParameter("@datgltrans", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, tglTrans))

                _mainConnection.Open()
                oAdapter.Fill(oTable)
                ' With no rows, or after an exception, the Get reaches its end without a Return
                ' and yields a Null SqlString, so callers must test IsNull before using the
                ' number.
                If oTable.Rows.Count > 0 Then
                    ' A DBNull in noBuktiMax makes this cast throw, which is caught, so the result
                    ' is again a Null number rather than the first number of the series.
                    nospb = CType(oTable.Rows(0).Item("noBuktiMax"), String)
                    If Len(Trim(nospb)) > 0 Then
                        ' CInt throws if the last six characters are not digits, and that is
                        ' caught as well. Once the counter reaches 999999, the next value prints
                        ' as seven digits, because the "0#####" format only sets a minimum width.
                        zspb = "RO" + Format$(tglTrans, "yy") + Format$((CInt(Microsoft.VisualBasic.Right(nospb, 6)) + 1), "0#####")

                        oRet = New SqlString(zspb)
                    Else
                        zspb = "RO" + Format$(tglTrans, "yy") + Format$(1, "0#####")
                        oRet = New SqlString(zspb)
                    End If
                    ' Returning from inside Try still runs Finally, so the connection is closed
                    ' and the command and adapter are disposed on this path too.
                    Return oRet
                End If
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                oCommand.Dispose()
                oAdapter.Dispose()
            End Try
        End Get
    End Property

    Public Property Nobukti() As SqlString
        Get
            Return _nobukti
        End Get
        Set(ByVal Value As SqlString)
            ' A Null value raises ArgumentOutOfRangeException and leaves the field unchanged; this
            ' keeps an explicit Null out of the key, though a field that was never set is still
            ' Null.
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Nobukti", "Nobukti can't be NULL")
            Else
                _nobukti = Value
            End If
        End Set
    End Property

    Public Property Tgtrans() As SqlDateTime
        Get
            Return _tgtrans
        End Get
        Set(ByVal Value As SqlDateTime)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Tgtrans", "Tgtrans can't be NULL")
            Else
                _tgtrans = Value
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

    Public Property Tipe() As SqlString
        Get
            Return _tipe
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Tipe", "Tipe can't be NULL")
            Else
                _tipe = Value
            End If
        End Set
    End Property

    Public Property BuktiRsp() As SqlString
        Get
            Return _buktirsp
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Buktirsp", "Buktirsp can't be NULL")
            Else
                _buktirsp = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Unlike most setters, this one accepts Null, which is then passed to the procedures as a NULL
    ''' bit.
    ''' </summary>
    Public Property PPn() As SqlBoolean
        Get
            Return _ppn
        End Get
        Set(ByVal Value As SqlBoolean)

            _ppn = Value
        End Set
    End Property

    ''' <summary>
    ''' The rate is stored as given, with no check on range or sign.
    ''' </summary>
    Public Property FPPn() As SqlDouble
        Get
            Return _fppn
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("FPPn", "FPPn cant be NULL")
            Else
                _fppn = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Accepts Null just like PPn, so an unset or cleared posting flag reaches the database as NULL
    ''' rather than False.
    ''' </summary>
    Public Property Posting() As SqlBoolean
        Get
            Return _posting
        End Get
        Set(ByVal Value As SqlBoolean)

            _posting = Value
        End Set
    End Property
    ''' <summary>
    ''' The setter only refuses Null; nothing in this class fills in the update time automatically,
    ''' so the caller has to supply it before Insert or Update.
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
    ''' The value goes out as a Char parameter of size 10, the same size as the document number.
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
