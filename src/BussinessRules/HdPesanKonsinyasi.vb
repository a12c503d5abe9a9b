' Maps one header row of a consignment purchase order to stored procedures and ad hoc SQL on the
' inherited connection. Callers set the order fields through the properties and then call Insert,
' Update, Delete or UpdatePosting, which copy those fields into command parameters; the query
' methods return DataTables instead. Each method opens the shared connection itself and closes it
' in Finally, so calls must not overlap and the connection must be closed on entry, since opening
' an already open SqlConnection throws. Errors are caught and published, so callers get False or
' Nothing rather than an exception. NewTransactionNumber builds the next order number, and
' GetPesanKonsinyasiPerNoRetur also loads Nopesan for later calls.
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.Common
Imports System.Text

Namespace BussinessRules


    ''' <summary>
    ''' Holds one order header in memory; the fields below are its only state, and every command
    ''' reads them at call time, so set the properties before calling a method.
    ''' </summary>
    Public Class HdPesanKonsinyasi
        Inherits BRInteractionBase

#Region "Class Member Declarations"
        ''' <summary>
        ''' SqlString and the other SqlTypes can carry SQL NULL, so an unset field is sent as NULL
        ''' rather than as an empty value or zero.
        ''' </summary>
        Private _nopesan, _kdsupplier, _catatan, _updater As SqlTypes.SqlString
        Private _tglpesan, _tglkirim, _lupdate As SqlTypes.SqlDateTime
        Private _ppn, _posting As SqlTypes.SqlBoolean
        Private _fppn As SqlDouble
        Private _counterdt As SqlTypes.SqlGuid
        Private _referenceNo As SqlTypes.SqlString
#End Region

#Region "Constructors"
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Only stores the connection string on the base class; the connection object used below
        ''' comes from there.
        ''' </summary>
        Public Sub New(ByVal strConnectionString As String)
            Me.ConnectionString = strConnectionString
        End Sub
#End Region

#Region "Class Methods"
        ''' <summary>
        ''' Sends the same ten header fields as Update, all taken from the properties; Counterdt and
        ''' ReferenceNo are not sent.
        ''' </summary>
        Public Overrides Function Insert() As Boolean
            Dim oCommand As SqlCommand = New SqlCommand

            'call the stored procedure
            oCommand.CommandText = "spfm_PesanKonsinyasiHD_Insert"
            oCommand.CommandType = CommandType.StoredProcedure

            'assign the connection to the command object
            oCommand.Connection = _mainConnection

            ' Parameter names must match the stored procedure's declared parameters, so renaming
            ' one here needs the same change in the procedure.
            Try
                'add parameters for the insert stored procedure
                oCommand.Parameters.Add("@snopesan", _nopesan)
                oCommand.Parameters.Add("@skdsupplier", _kdsupplier)
                oCommand.Parameters.Add("@tglpesan", _tglpesan)
                oCommand.Parameters.Add("@tglkirim", _tglkirim)
                oCommand.Parameters.Add("@scatatan", _catatan)
                oCommand.Parameters.Add("@ppn", _ppn)
                oCommand.Parameters.Add("@fppn", _fppn)
                oCommand.Parameters.Add("@posting", _posting)
                oCommand.Parameters.Add("@lupdate", _lupdate)
                oCommand.Parameters.Add("@supdater", _updater)

                'open the connection and execute the insert stored procedure
                _mainConnection.Open()
                oCommand.ExecuteNonQuery()

                ' Reached only when ExecuteNonQuery does not throw; the affected row count is not
                ' checked, so True does not prove that a row was written.
                Return True
            Catch ex As Exception
                ' After publishing, control leaves the Try without a Return, so the function
                ' returns the Boolean default False.
                ExceptionManager.Publish(ex)
            Finally
                'close the main connection
                _mainConnection.Close()
                oCommand.Dispose()
            End Try

        End Function

        Public Overrides Function Update() As Boolean
            Dim oCommand As SqlCommand = New SqlCommand

            'call the stored procedure
            oCommand.CommandText = "spfm_PesanKonsinyasiHD_Update"
            oCommand.CommandType = CommandType.StoredProcedure

            'assign the connection to the command object
            oCommand.Connection = _mainConnection

            Try
                'add parameters for the update stored procedure
                oCommand.Parameters.Add("@snopesan", _nopesan)
                oCommand.Parameters.Add("@skdsupplier", _kdsupplier)
                oCommand.Parameters.Add("@tglpesan", _tglpesan)
                oCommand.Parameters.Add("@tglkirim", _tglkirim)
                oCommand.Parameters.Add("@scatatan", _catatan)
                oCommand.Parameters.Add("@ppn", _ppn)
                oCommand.Parameters.Add("@fppn", _fppn)
                oCommand.Parameters.Add("@posting", _posting)
                oCommand.Parameters.Add("@lupdate", _lupdate)
                oCommand.Parameters.Add("@supdater", _updater)

                'open the connection and execute the update stored procedure
                _mainConnection.Open()
                oCommand.ExecuteNonQuery()

                Return True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                'close the main connection
                _mainConnection.Close()
                oCommand.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Only Nopesan is needed; every other field is ignored, so set Nopesan before calling.
        ''' </summary>
        Public Overrides Function Delete() As Boolean

            Dim oCommand As SqlCommand = New SqlCommand

            'call the stored procedure
            oCommand.CommandText = "spfm_PesanKonsinyasiHD_Delete"
            oCommand.CommandType = CommandType.StoredProcedure

            'assign the connection to the command object
            oCommand.Connection = _mainConnection

            Try
                'add parameters for the delete stored procedure
                oCommand.Parameters.Add("@snopesan", _nopesan)

                'open the connection and execute the delete stored procedure
                _mainConnection.Open()
                oCommand.ExecuteNonQuery()

                Return True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                'close the main connection
                _mainConnection.Close()
                oCommand.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Reads no fields, so it can be called on a fresh instance; on failure it returns Nothing
        ''' rather than an empty table.
        ''' </summary>
        Public Overrides Function SelectAll() As DataTable

            Dim oCommand As SqlCommand = New SqlCommand
            Dim oDataSet As DataTable

            'call the stored procedure
            oCommand.CommandText = "spfm_PesanKonsinyasiHD_SelectAll"
            oCommand.CommandType = CommandType.StoredProcedure

            'assign the dataset with the name fm_hdPesankonsinyasi
            oDataSet = New DataTable("fm_hdPesanKonsinyasi")

            'create an instance of the adapter
            Dim oAdapter As SqlDataAdapter = New SqlDataAdapter(oCommand)

            'assign the connection to the command object
            oCommand.Connection = _mainConnection

            Try

                'open the connection and fill the adapter with the select command
                _mainConnection.Open()
                ' Fill runs while the connection is open; the Return below still passes through
                ' Finally, which closes the connection and disposes the command and adapter, but
                ' the filled DataTable stays usable.
                oAdapter.Fill(oDataSet)
                Return oDataSet

            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally

                'close the main connection
                _mainConnection.Close()
                oCommand.Dispose()
                oAdapter.Dispose()

            End Try

        End Function

        ''' <summary>
        ''' Lists the consignment receipts that reference order Nopesan, limited to posted receipt
        ''' headers, so unposted receipts are left out.
        ''' </summary>
        Public Function GetPenerimaanKonsinyasiPerNoPesan() As DataTable

            Dim oCommand As SqlCommand = New SqlCommand
            Dim oDataSet As DataTable

            ' SELECT * over the join returns the columns of both tables, so column names shared by
            ' detail and header appear twice in the result.
            oCommand.CommandText = "SELECT * FROM fm_dtkonsinyasi d INNER JOIN fm_hdkonsinyasi h ON d.noterima = h.noterima WHERE d.nopesan = @nopesan AND h.posting=1"
            oCommand.CommandType = CommandType.Text
            oDataSet = New DataTable("GetPenerimaanKonsinyasiPerNoPesan")
            Dim oAdapter As SqlDataAdapter = New SqlDataAdapter(oCommand)
            oCommand.Connection = _mainConnection

            ' AddWithValue takes the SqlString as it is, so a null Nopesan is sent as SQL NULL and
            ' "d.nopesan = NULL" matches no rows.
            Try
                'add parameters for the select command
                oCommand.Parameters.AddWithValue("@nopesan", _nopesan)

                'open the connection and fill the adapter with the select command
                _mainConnection.Open()
                oAdapter.Fill(oDataSet)
                Return oDataSet

            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally

                'close the main connection
                _mainConnection.Close()
                oCommand.Dispose()
                oAdapter.Dispose()

            End Try

        End Function

        ''' <summary>
        ''' Changes only posting, lupdate and updater on the row for Nopesan, leaving every other
        ''' header column untouched.
        ''' </summary>
        Public Function UpdatePosting() As Boolean
            Dim oCommand As SqlCommand = New SqlCommand

            'set the update command
            oCommand.CommandText = "UPDATE fm_hdPesanKonsinyasi SET posting=@posting, lupdate=GETDATE(), updater=@updater WHERE nopesan=@nopesan"
            ' The SQL stamps lupdate with the server's GETDATE(), so the Lupdate property is
            ' ignored here, unlike in Insert and Update.
            oCommand.CommandType = CommandType.Text

            'assign the connection to the command object
            oCommand.Connection = _mainConnection

            Try
                'add parameters for the update command
                oCommand.Parameters.AddWithValue("@nopesan", _nopesan)
                ' Posting must hold a value; a null SqlBoolean is sent as NULL and writes NULL
                ' into the posting column.
                oCommand.Parameters.AddWithValue("@posting", _posting)
                oCommand.Parameters.AddWithValue("@updater", _updater)

                'open the connection and execute the update command
                _mainConnection.Open()
                oCommand.ExecuteNonQuery()

                Return True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                'close the main connection
                _mainConnection.Close()
                oCommand.Dispose()
            End Try
        End Function


#End Region

        ''' <summary>
        ''' The consignment order that return ReferenceNo was made for; the first row fills Nopesan.
        ''' </summary>
        Public Function GetPesanKonsinyasiPerNoRetur() As DataTable
            ' ExecuteTable is called with one parameter built from ReferenceNo; Nothing from it is
            ' passed straight back to the caller.
            Dim table As DataTable = ExecuteTable("spfm_PesanKonsinyasiHD_GetByNoRetur", New SqlParameter("@referenceno", _referenceNo))
            ' Nopesan is overwritten only when a row comes back; otherwise it keeps its earlier
            ' value, so a caller cannot tell from Nopesan alone that the lookup found nothing.
            If table IsNot Nothing AndAlso table.Rows.Count > 0 Then _nopesan = ProcessNull.GetString(table.Rows(0)("nopesan"))
            Return table
        End Function

#Region "Class Property Declarations"

        Public Property Counterdt() As SqlTypes.SqlGuid
            Get
                Return (_counterdt)
            End Get
            Set(ByVal Value As SqlTypes.SqlGuid)
                _counterdt = Value
            End Set
        End Property

        Public Property Nopesan() As SqlTypes.SqlString
            Get
                Return (_nopesan)
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                _nopesan = Value
            End Set
        End Property

        Public Property Kdsupplier() As SqlTypes.SqlString
            Get
                Return (_kdsupplier)
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                _kdsupplier = Value
            End Set
        End Property

        Public Property Tglpesan() As SqlTypes.SqlDateTime
            Get
                Return (_tglpesan)
            End Get
            Set(ByVal Value As SqlTypes.SqlDateTime)
                _tglpesan = Value
            End Set
        End Property

        Public Property Tglkirim() As SqlTypes.SqlDateTime
            Get
                Return (_tglkirim)
            End Get
            Set(ByVal Value As SqlTypes.SqlDateTime)
                _tglkirim = Value
            End Set
        End Property

        Public Property Catatan() As SqlTypes.SqlString
            Get
                Return (_catatan)
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                _catatan = Value
            End Set
        End Property

        Public Property Ppn() As SqlTypes.SqlBoolean
            Get
                Return (_ppn)
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                _ppn = Value
            End Set
        End Property

        Public Property FPPn() As SqlDouble
            Get
                Return (_fppn)
            End Get
            Set(ByVal Value As SqlDouble)
                _fppn = Value
            End Set
        End Property

        ''' <summary>
        ''' Sent by Insert and Update, and the only value UpdatePosting writes besides updater.
        ''' </summary>
        Public Property Posting() As SqlTypes.SqlBoolean
            Get
                Return (_posting)
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                _posting = Value
            End Set
        End Property

        Public Property Lupdate() As SqlTypes.SqlDateTime
            Get
                Return (_lupdate)
            End Get
            Set(ByVal Value As SqlTypes.SqlDateTime)
                _lupdate = Value
            End Set
        End Property

        Public Property Updater() As SqlTypes.SqlString
            Get
                Return (_updater)
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                _updater = Value
            End Set
        End Property

        ''' <summary>
        ''' Used only as the lookup key in GetPesanKonsinyasiPerNoRetur; no insert or update command
        ''' sends it.
        ''' </summary>
        Public Property ReferenceNo() As SqlTypes.SqlString
            Get
                Return (_referenceNo)
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                _referenceNo = Value
            End Set
        End Property

        ''' <summary>
        ''' Works as a query despite being a property: each read opens the connection, asks the
        ''' stored procedure for the highest number for tglTrans and builds the next one as "PK",
        ''' the two-digit year of tglTrans and six digits.
        ''' </summary>
        Public ReadOnly Property NewTransactionNumber(ByVal tglTrans As Date) As SqlTypes.SqlString
            Get
                Dim oCommand As SqlCommand = New SqlCommand
                Dim oValue As String
                Dim oNewNo As String

                Dim strRightNo As StringBuilder = New StringBuilder

                'call the stored procedure
                oCommand.CommandText = "spfm_PesanKonsinyasiHD_GetMaxNoPesan"
                oCommand.CommandType = CommandType.StoredProcedure

                'assign the dataset with the name fm_hdPesankonsinyasi
                Dim oDataSet As DataTable = New DataTable("fm_hdPesanKonsinyasi")
                'create an instance of the adapter
                Dim oAdapter As SqlDataAdapter = New SqlDataAdapter(oCommand)

                'assign the connection to the command object
                oCommand.Connection = _mainConnection

                Try
                    'add parameters for the get max number stored procedure
                    oCommand.Parameters.Add("@datgltrans", tglTrans)

                    'open the connection and fill the adapter with the select command
                    _mainConnection.Open()
                    ' The procedure is expected to return a column named noPesanMax in its first
                    ' row; a different column name makes Item throw, which is caught below.
                    oAdapter.Fill(oDataSet)

                    ' With no rows the Get ends without a Return, so the property yields Nothing,
                    ' just as it does after an exception.
                    If oDataSet.Rows.Count > 0 Then
                        ' Item returns Object; a DBNull value here cannot be converted to String,
                        ' so that case goes to the Catch as well.
                        oValue = oDataSet.Rows(0).Item("noPesanMax")

                        'If data exists
                        If Len(Trim(oValue)) > 0 Then
                            ' Takes the last six characters as the counter, so for a maximum
                            ' ending "000041" CInt gives 41, plus one is 42, and "0#####" pads it
                            ' to "000042". Past 999999 the result has seven digits, and a
                            ' non-numeric tail makes CInt throw.
                            oNewNo = "PK" + Format(tglTrans, "yy") + Format(CInt(Microsoft.VisualBasic.Right(oValue.Trim, 6)) + 1, "0#####")
                        Else
                            'if data not exists
                            oNewNo = "PK" + Format(tglTrans, "yy") + Format(1, "0#####")
                        End If

                        ' The number is only computed, not reserved, so two callers reading before
                        ' either one inserts get the same value.
                        Return New SqlTypes.SqlString(oNewNo)
                    End If
                Catch ex As Exception
                    ' Publishing swallows the exception, so a conversion error or a failing stored
                    ' procedure both show up to the caller as Nothing.
                    ExceptionManager.Publish(ex)
                Finally

                    'close the main connection
                    _mainConnection.Close()
                    oCommand.Dispose()
                    oAdapter.Dispose()
                End Try
            End Get
        End Property
#End Region

    End Class

End Namespace
