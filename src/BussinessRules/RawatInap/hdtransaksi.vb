' Reads and writes one transaction header record, keyed by a voucher number (nobukti) and tied to
' a registration number (noreg), entirely through stored procedures. Callers fill the properties
' and then call Insert, Update or Delete; each method builds one command on the inherited
' _mainConnection, opens it, runs the procedure and closes it in Finally. SelectAll and
' SelectByNoReg return DataTables, and NewNoBukti derives the next voucher number from the highest
' one already stored for the transaction date held in _tglTrans. Errors are published through
' ExceptionManager and not rethrown, so callers learn of failure only from the return value.
Imports DRAVANIX.Medinfras
Imports System.Data
Imports System.Data.SqlClient
Imports DRAVANIX.Common
Imports DRAVANIX.Medinfras.Common
Imports DRAVANIX.Medinfras.Common.[Function]
Imports DRAVANIX.Medinfras.DataAccessLayer


Namespace BussinessRules.RawatInap
    ''' <summary>
    ''' Keeps its values in SqlTypes fields so that unset values stay SQL null; the property setters
    ''' below refuse null, so a field is non-null only after it has been assigned.
    ''' </summary>
    Public Class hdtransaksi
        Inherits BRInteractionBase
        Private _nobukti As SqlTypes.SqlString
        Private _noreg As SqlTypes.SqlString
        ''' <summary>
        ''' Sent as a five-character Char parameter, so it holds a short time text rather than a
        ''' DateTime.
        ''' </summary>
        Private _jamtrans As SqlTypes.SqlString
        Private _usrupdate As SqlTypes.SqlString
        Private _usrinsert As SqlTypes.SqlString
        Private _tglUpdate As SqlTypes.SqlDateTime
        ''' <summary>
        ''' Read by Insert, Update and NewNoBukti; in this class it is exposed only through the
        ''' read-only TglTrans property.
        ''' </summary>
        Private _tglTrans As SqlTypes.SqlDateTime

        ''' <summary>
        ''' Leaves ConnectionString as the base class sets it.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Stores the connection string on the inherited ConnectionString member before any command
        ''' runs.
        ''' </summary>
        Public Sub New(ByVal strConnectionString As String)
            ConnectionString = strConnectionString
        End Sub

#Region "Insert, Update and Delete Method"
        ''' <summary>
        ''' Sends voucher number, registration number, time, date and inserting user; TglUpdate and
        ''' Usrupdate are not passed here.
        ''' </summary>
        Public Overrides Function Insert() As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spri_hdtransaksi_insert"
            cmdToExecute.CommandType = CommandType.StoredProcedure

            cmdToExecute.Connection = _mainConnection

            Try
                ' Each parameter is built from its current field value, so every property must be
                ' set before the call or SQL null is sent.
                cmdToExecute.Parameters.Add(New SqlParameter("@nobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))
                cmdToExecute.Parameters.Add(New SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noreg))
                cmdToExecute.Parameters.Add(New SqlParameter("@jamtrans", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _jamtrans))
                cmdToExecute.Parameters.Add(New SqlParameter("@tgltrans", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tglTrans))
                cmdToExecute.Parameters.Add(New SqlParameter("@usrinsert", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _usrinsert))

                ' Opening inside Try means a failed Open is also published and ends in a False
                ' return.
                _mainConnection.Open()
                cmdToExecute.ExecuteNonQuery()
                ' Finally still runs after this Return, closing the connection and disposing the
                ' command.
                Return True

            Catch ex As Exception
                ' After publishing, execution falls out of the function, so VB returns the default
                ' Boolean, False.
                ExceptionManager.Publish(ex)
            Finally
                ' Closing an unopened SqlConnection is harmless, so this is fine when Open itself
                ' failed.
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Same parameters as Insert except that the updating user replaces the inserting user.
        ''' </summary>
        Public Overrides Function Update() As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spri_hdtransaksi_update"
            cmdToExecute.CommandType = CommandType.StoredProcedure

            cmdToExecute.Connection = _mainConnection

            Try
                cmdToExecute.Parameters.Add(New SqlParameter("@nobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))
                cmdToExecute.Parameters.Add(New SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noreg))
                cmdToExecute.Parameters.Add(New SqlParameter("@jamtrans", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _jamtrans))
                cmdToExecute.Parameters.Add(New SqlParameter("@tgltrans", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tglTrans))
                cmdToExecute.Parameters.Add(New SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _usrupdate))

                _mainConnection.Open()
                cmdToExecute.ExecuteNonQuery()
                Return True

            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Needs only the voucher number; the other fields may stay unset.
        ''' </summary>
        Public Overrides Function Delete() As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spri_hdtransaksi_delete"
            cmdToExecute.CommandType = CommandType.StoredProcedure

            cmdToExecute.Connection = _mainConnection

            Try
                cmdToExecute.Parameters.Add(New SqlParameter("@nobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))

                _mainConnection.Open()
                cmdToExecute.ExecuteNonQuery()
                Return True

            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
        End Function
#End Region

#Region "Select Collection Method"
        ''' <summary>
        ''' On success it returns the filled table named HdTransaksi; on error the function ends
        ''' without a Return, so the caller receives Nothing.
        ''' </summary>
        Public Overrides Function SelectAll() As DataTable
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spri_hdtransaksi_selectall"
            cmdToExecute.CommandType = CommandType.StoredProcedure

            Dim myDataTable As DataTable = New DataTable("HdTransaksi")
            Dim myDataAdapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)

            cmdToExecute.Connection = _mainConnection

            Try
                ' Opening before Fill keeps the connection open after Fill, so the Finally block
                ' closes it.
                _mainConnection.Open()
                myDataAdapter.Fill(myDataTable)
                Return myDataTable

            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
                myDataAdapter.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Filters on _noreg only, so Noreg must be set first; like SelectAll it yields Nothing
        ''' after a published error.
        ''' </summary>
        Public Function SelectByNoReg() As DataTable
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spri_hdtransaksi_selectbynoreg"
            cmdToExecute.CommandType = CommandType.StoredProcedure

            Dim myDataTable As DataTable = New DataTable("hdtransaksi")
            Dim myDataAdapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)

            cmdToExecute.Connection = _mainConnection

            Try
                cmdToExecute.Parameters.Add(New SqlParameter("@noreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noreg))

                _mainConnection.Open()
                myDataAdapter.Fill(myDataTable)
                Return myDataTable

            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
                myDataAdapter.Dispose()
            End Try
        End Function

#End Region

#Region "Helper Function"

        ''' <summary>
        ''' Builds the next voucher number as six date digits (yyMMdd of _tglTrans) followed by a
        ''' four-digit running counter. For example, if the highest stored number for the date ends
        ''' in 0041, the last four characters parse to 41, adding one gives 42, and Format pads it
        ''' to 0042. The getter opens the connection, so every read costs one database call.
        ''' </summary>
        Public ReadOnly Property NewNoBukti() As SqlTypes.SqlString
            Get

                Dim cmdToExecute As SqlCommand = New SqlCommand
                cmdToExecute.CommandText = "spri_hdtransaksi_maxnobuktibytgltrans"
                cmdToExecute.CommandType = CommandType.StoredProcedure

                Dim strNewNoBukti As String
                Dim myDataTable As DataTable = New DataTable("MaxNoBukti")
                Dim myDataAdapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)

                cmdToExecute.Connection = _mainConnection

                Try
                    ' The procedure looks up the highest voucher number for this transaction date,
                    ' so _tglTrans must hold a value; reading .Value on a null SqlDateTime throws
                    ' and lands in the Catch.
                    cmdToExecute.Parameters.Add(New SqlParameter("@tgltrans", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tglTrans))

                    _mainConnection.Open()
                    myDataAdapter.Fill(myDataTable)


                    ' When no row comes back, or after an error, the getter ends without a Return
                    ' and yields the default SqlString value.
                    If myDataTable.Rows.Count > 0 Then
                        ' ProcessNull.GetString turns a database null in NoBuktiMax into a string
                        ' that the length check below can test.
                        Dim MaxNoBukti As String = ProcessNull.GetString(myDataTable.Rows(0)("NoBuktiMax"))
                        If Len(Trim(MaxNoBukti)) > 0 Then
                            ' Only the last four trimmed characters are parsed with CInt, so a
                            ' suffix that is not numeric throws and is published; a counter of
                            ' 9999 becomes 10000, making the suffix five digits.
                            strNewNoBukti = Format(_tglTrans.Value, "yyMMdd") & Format(CInt(Microsoft.VisualBasic.Right(MaxNoBukti.Trim, 4)) + 1, "0###")
                        Else
                            ' With no stored number for the date, numbering starts at 0001.
                            strNewNoBukti = Format(_tglTrans.Value, "yyMMdd") & Format(1, "0###")
                        End If
                        Return New SqlTypes.SqlString(strNewNoBukti)
                    End If

                Catch ex As Exception
                    ExceptionManager.Publish(ex)

                Finally
                    _mainConnection.Close()
                    cmdToExecute.Dispose()
                    myDataAdapter.Dispose()
                End Try

            End Get
        End Property

#End Region

#Region "Property"
        ''' <summary>
        ''' Like every setter below, it throws ArgumentOutOfRangeException for SQL null instead of
        ''' storing it.
        ''' </summary>
        Public Property Nobukti() As SqlTypes.SqlString
            Get
                Return _nobukti
            End Get
            Set(ByVal value As SqlTypes.SqlString)
                If value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Nobukti", "No.Bukti can't be NULL")
                Else
                    _nobukti = value
                End If
            End Set
        End Property

        Public Property Noreg() As SqlTypes.SqlString
            Get
                Return _noreg
            End Get
            Set(ByVal value As SqlTypes.SqlString)
                If value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Noreg", "No.Registrasi can't be NULL")
                Else
                    _noreg = value
                End If
            End Set
        End Property

        Public Property Jamtrans() As SqlTypes.SqlString
            Get
                Return _jamtrans
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Jamtrans", "Jam Transaksi can't be NULL")
                Else
                    _jamtrans = Value
                End If
            End Set
        End Property

        Public Property Usrupdate() As SqlTypes.SqlString
            Get
                Return _usrupdate
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Usrupdate", "User update can't be NULL")
                Else
                    _usrupdate = Value
                End If
            End Set
        End Property

        Public Property Usrinsert() As SqlTypes.SqlString
            Get
                Return _usrinsert
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Usrinsert", "User insert can't be NULL")
                Else
                    _usrinsert = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Held in _tglUpdate, but none of the commands in this class send it.
        ''' </summary>
        Public Property TglUpdate() As SqlTypes.SqlDateTime
            Get
                Return _tglUpdate
            End Get
            Set(ByVal Value As SqlTypes.SqlDateTime)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("TglUpdate", "Tgl.Update can't be NULL")
                Else
                    _tglUpdate = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Has no setter, so this class changes _tglTrans only through its own code.
        ''' </summary>
        Public ReadOnly Property TglTrans() As SqlTypes.SqlDateTime
            Get
                Return _tglTrans
            End Get
        End Property


#End Region

    End Class
End Namespace
