' Holds one header record in typed SqlTypes fields and moves it to and from SQL Server through the
' spfm_ReturPenjCHD_* stored procedures. Callers set the fields through the properties and then
' call one method. Insert and Update send ten of the fields as parameters, Delete sends only
' NoRetur, and SelectAll returns whatever rows the select procedure yields as a DataTable. Each
' database method opens the inherited _mainConnection, runs one command and closes the connection
' again in Finally. Errors are passed to ExceptionManager.Publish instead of being rethrown, so
' callers only see a False, Nothing or null result. The default NewTransactionNumber property
' builds the next number from the highest existing one the procedure reports for a given date.
Imports System.Data.SqlClient
Imports System.Text
Imports DRAVANIX.Common

Namespace BussinessRules
    Public Class returPenjCHD
        Inherits BRInteractionBase
#Region "Class Member Declarations"
        ''' <summary>
        ''' Fields that are never assigned keep the SqlTypes default, which is a null value, so
        ''' their properties return null until they are set.
        ''' </summary>
        Private _noretur, _kdcustomer, _nobukti, _kdgudang, _kdlokasi, _catatan, _updater As SqlTypes.SqlString
        ''' <summary>
        ''' _lupdate1, like _posting below, is only stored and returned by its property; no method
        ''' in this class sends it to the database.
        ''' </summary>
        Private _tglretur, _lupdate1 As SqlTypes.SqlDateTime
        Private _posting, _ppn As SqlTypes.SqlBoolean
        Private _fppn As SqlTypes.SqlDouble
#End Region
        Public Sub New()
            'Constructor
        End Sub
        Public Sub New(ByVal strConnectionString As String)
            ' Hands the string to the inherited ConnectionString property; the database methods
            ' below work through _mainConnection, which is also inherited.
            Me.ConnectionString = strConnectionString
        End Sub
        ''' <summary>
        ''' Returns True once the insert procedure runs without error. On any exception, including a
        ''' failed Open, the error is published, Finally closes the connection and disposes the
        ''' command, and the function reaches its end without a Return, so it yields False.
        ''' </summary>
        Public Overrides Function Insert() As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spfm_ReturPenjCHD_Insert"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection
            Try
                ' SqlClient binds stored-procedure parameters by name, so each name must match the
                ' procedure's declared parameter. The sourceColumn and DataRowVersion arguments
                ' only matter to a data adapter and have no effect on this direct call.
                cmdToExecute.Parameters.Add(New SqlParameter("@snoretur", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noretur))
                cmdToExecute.Parameters.Add(New SqlParameter("@skdcustomer", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdcustomer))
                cmdToExecute.Parameters.Add(New SqlParameter("@datglretur", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tglretur))
                cmdToExecute.Parameters.Add(New SqlParameter("@snobukti", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))
                cmdToExecute.Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
                cmdToExecute.Parameters.Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
                cmdToExecute.Parameters.Add(New SqlParameter("@scatatan", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _catatan))
                cmdToExecute.Parameters.Add(New SqlParameter("@bppn", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _ppn))
                cmdToExecute.Parameters.Add(New SqlParameter("@fppn", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _fppn))
                cmdToExecute.Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))
                _mainConnection.Open()
                cmdToExecute.ExecuteNonQuery()
                Return True
            Catch e As Exception
                ExceptionManager.Publish(e)
            Finally
                ' This runs on success and on failure alike; the Return True above still completes
                ' after the Finally block has closed the connection.
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
        End Function
        ''' <summary>
        ''' Sends the same ten parameters as Insert, in the same order, to the update procedure.
        ''' Success and failure are handled exactly as in Insert: True when the procedure runs,
        ''' otherwise the error is published and False is returned.
        ''' </summary>
        Public Overrides Function Update() As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spfm_ReturPenjCHD_Update"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection
            Try
                cmdToExecute.Parameters.Add(New SqlParameter("@snoretur", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noretur))
                cmdToExecute.Parameters.Add(New SqlParameter("@skdcustomer", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdcustomer))
                cmdToExecute.Parameters.Add(New SqlParameter("@datglretur", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tglretur))
                cmdToExecute.Parameters.Add(New SqlParameter("@snobukti", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))
                cmdToExecute.Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
                cmdToExecute.Parameters.Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
                cmdToExecute.Parameters.Add(New SqlParameter("@scatatan", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _catatan))
                cmdToExecute.Parameters.Add(New SqlParameter("@bppn", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _ppn))
                cmdToExecute.Parameters.Add(New SqlParameter("@fppn", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _fppn))
                cmdToExecute.Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))
                _mainConnection.Open()
                cmdToExecute.ExecuteNonQuery()
                Return True
            Catch e As Exception
                ExceptionManager.Publish(e)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
        End Function
        ''' <summary>
        ''' Only NoRetur needs to be set, because every other field is ignored. The method returns
        ''' True whenever the procedure runs, even if no row matched, because the affected-row count
        ''' from ExecuteNonQuery is discarded.
        ''' </summary>
        Public Overrides Function Delete() As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spfm_ReturPenjCHD_Delete"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection
            Try
                cmdToExecute.Parameters.Add(New SqlParameter("@snoretur", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noretur))
                _mainConnection.Open()
                cmdToExecute.ExecuteNonQuery()
                Return True
            Catch e As Exception
                ExceptionManager.Publish(e)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Fills a new DataTable with the select procedure's result; fm_hdreturpenjC is only the
        ''' DataTable's own name. On error the exception is published and the function ends without
        ''' a Return, yielding Nothing, so callers must check for Nothing before reading rows.
        ''' </summary>
        Public Overrides Function SelectAll() As DataTable
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spfm_ReturPenjCHD_SelectAll"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            Dim aTable As DataTable = New DataTable("fm_hdreturpenjC")
            Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
            cmdToExecute.Connection = _mainConnection
            Try
                _mainConnection.Open()
                ' Because the connection was opened explicitly, Fill uses it as it is and leaves
                ' it open; the Finally block is what closes it.
                adapter.Fill(aTable)
                Return aTable
            Catch e As Exception
                ExceptionManager.Publish(e)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
                adapter.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Default indexed property, so obj(someDate) returns the next number for that date. It
        ''' passes the date to spfm_ReturPenjCHD_GetMaxNoRetur and reads the noReturMax column of
        ''' the first returned row. It then returns RC, the two-digit year of tglTrans, and a
        ''' six-digit counter one above the last six characters of that maximum.
        ''' </summary>
        Default Public ReadOnly Property NewTransactionNumber(ByVal tglTrans As DateTime) As SqlTypes.SqlString
            Get
                Dim cmdToExecute As SqlCommand = New SqlCommand
                cmdToExecute.CommandText = "spfm_ReturPenjCHD_GetMaxNoRetur"
                cmdToExecute.CommandType = CommandType.StoredProcedure
                Dim aTable As DataTable = New DataTable("fm_hdreturpenjC")
                Dim strMaxNumber As String
                Dim strNewNumber As String
                Dim strNumberRelease As New StringBuilder

                Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)

                cmdToExecute.Connection = _mainConnection

                Try
                    cmdToExecute.Parameters.Add(New SqlParameter("@datgltrans", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, tglTrans))

                    _mainConnection.Open()

                    adapter.Fill(aTable)

                    ' If the procedure returns no rows, control skips to Finally and the getter
                    ' ends without a Return, yielding the default SqlString, which is null. The
                    ' same happens after a published exception, for instance when the
                    ' six-character suffix is not numeric.
                    If aTable.Rows.Count > 0 Then
                        strMaxNumber = aTable.Rows(0).Item("noReturMax")
                        ' A blank or whitespace-only maximum starts the counter at 1, giving RC,
                        ' the year digits and 000001.
                        If Len(Trim(strMaxNumber)) > 0 Then
                            ' Example: noReturMax "RC99000041  " trims to RC99000041. Its last six
                            ' characters, 000041, become 41, plus one gives 42, and the format
                            ' 0##### pads that to 000042. The year digits placed after RC come
                            ' from tglTrans, not from the stored maximum.
                            strNewNumber = "RC" + Format(tglTrans, "yy") + Format(CInt(Microsoft.VisualBasic.Right(strMaxNumber.Trim, 6)) + 1, "0#####")
                        Else
                            strNewNumber = "RC" + Format(tglTrans, "yy") + Format(1, "0#####")
                        End If
                        Return New SqlTypes.SqlString(strNewNumber)
                    End If
                Catch e As Exception
                    ExceptionManager.Publish(e)
                Finally
                    _mainConnection.Close()
                    cmdToExecute.Dispose()
                    adapter.Dispose()
                End Try
            End Get
        End Property

#Region "Class Property Declarations"

        Public Property NoRetur() As SqlTypes.SqlString
            Get
                Return _noretur
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                ' Each setter written this way throws ArgumentOutOfRangeException, not
                ' ArgumentNullException, for a null value and keeps the old value. This check
                ' matters most here, because NoRetur is the only parameter Delete sends.
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("NoRetur", "NoRetur can't be NULL")
                Else
                    _noretur = Value
                End If
            End Set
        End Property

        Public Property KdCustomer() As SqlTypes.SqlString
            Get
                ' _kdCustomer differs from the declared _kdcustomer only in letter case, which VB
                ' ignores, so both names refer to the same field that Insert and Update send.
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

        Public Property TglRetur() As SqlTypes.SqlDateTime
            Get
                Return _tglretur
            End Get
            Set(ByVal Value As SqlTypes.SqlDateTime)
                If Value.IsNull Then
                    ' The message text spells Tglretur differently from the parameter name
                    ' TglRetur.
                    Throw New ArgumentOutOfRangeException("TglRetur", "Tglretur can't be NULL")
                Else
                    _tglRetur = Value
                End If
            End Set
        End Property

        Public Property NoBukti() As SqlTypes.SqlString
            Get
                Return _nobukti
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("NoBukti", "NoBukti can't be NULL")
                Else
                    _noBukti = Value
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
                    _kdGudang = Value
                End If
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
                    _kdLokasi = Value
                End If
            End Set
        End Property


        Public Property Catatan() As SqlTypes.SqlString
            Get
                Return _catatan
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                ' Catatan rejects null, but Insert and Update declare its parameter as Char of
                ' size 5, not 10 like the number fields.
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Catatan", "Catatan can't be NULL")
                Else
                    _catatan = Value
                End If
            End Set
        End Property

        Public Property Ppn() As SqlTypes.SqlBoolean
            Get
                Return _ppn
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                ' Unlike most setters, this one accepts a null SqlBoolean, and Insert and Update
                ' then pass that null value as @bppn.
                _ppn = Value
            End Set
        End Property

        Public Property Fppn() As SqlTypes.SqlDouble
            Get
                Return _fppn
            End Get
            Set(ByVal Value As SqlTypes.SqlDouble)
                ' A null Fppn is rejected here, but a value that was never assigned is still the
                ' null default when Insert or Update builds @fppn.
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Fppn", "Fppn can't be NULL")
                Else
                    _fppn = Value
                End If
            End Set
        End Property

        Public Property Lupdate1() As SqlTypes.SqlDateTime
            Get
                Return _lupdate1
            End Get
            Set(ByVal Value As SqlTypes.SqlDateTime)
                ' The null check applies even though Lupdate1 is never sent to any procedure by
                ' this class.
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
                ' Updater is sent as @supdater by Insert and Update, so it should be set before
                ' either is called.
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Updater", "Updater can't be NULL")
                Else
                    _updater = Value
                End If
            End Set
        End Property

        Public Property Posting() As SqlTypes.SqlBoolean
            Get
                Return _posting
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                ' Posting accepts null and, like Lupdate1, is not passed to any procedure by this
                ' class.
                _posting = Value
            End Set
        End Property

#End Region
    End Class
End Namespace
