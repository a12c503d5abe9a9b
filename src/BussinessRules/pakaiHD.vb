' Reads and writes header records through stored procedures named spfm_PemakaianHD_*, with the
' record's values held in private fields. Properties fill those fields and refuse Null. Insert,
' Update, Delete and SelectAll each open the shared _mainConnection, run one procedure and close
' the connection again. Errors are handed to ExceptionManager.Publish, not rethrown, so callers
' see False or Nothing instead of an exception. The default property builds the next number, and
' InsertFromKontrol uses that number, then Insert, then one procedure call per row.
' UpdateKeterangan has its own connection and wraps a header update and an optional history write
' in a single transaction.
Imports System.Data.SqlTypes
Imports System.Data
Imports System.Text
Imports System.Data.SqlClient
Imports DRAVANIX.Common
Namespace BussinessRules
    Public Class pakaiHD
        Inherits BRInteractionBase
        ''' <summary>
        ''' Each field holds one column value of the current header; every property setter except
        ''' Posting's rejects Null before storing.
        ''' </summary>
        Private _nopakai As SqlString
        Private _kdpemakai As SqlString
        Private _kdgudang As SqlString
        Private _keterangan As SqlString
        Private _updater As SqlString
        Private _tgpakai As SqlDateTime
        Private _lupdate1 As SqlDateTime
        Private _posting As SqlBoolean
        ''' <summary>
        ''' Assigned only by InsertFromKontrol, to the number it generated, so callers can read it
        ''' back afterwards through NewPemakaianNumber.
        ''' </summary>
        Private _NewPemakaianNumber As String

        Public Sub New()
            ' Empty 
        End Sub
        Public Sub New(ByVal strConnectionString As String)
            ' The command methods below use _mainConnection rather than this string directly.
            ConnectionString = strConnectionString
        End Sub

        ' Insert method
        Public Overrides Function Insert() As Boolean

            ' A new command is built per call and disposed in Finally, while the connection object
            ' is shared with the other methods.
            Dim cmdToExecute As SqlCommand = New SqlCommand

            cmdToExecute.CommandText = "spfm_PemakaianHD_Insert"

            ' Mark the Command as a SPROC
            cmdToExecute.CommandType = CommandType.StoredProcedure

            cmdToExecute.Connection = _mainConnection

            ' Add Parameters to SPROC
            Try
                ' Seven values go to the procedure: number, date, user code, warehouse code,
                ' description, last-update stamp and updater; Posting is not among them.
                cmdToExecute.Parameters.Add(New SqlParameter("@snopakai", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nopakai))
                ' DateTime parameters carry precision 23 and scale 3, the shape of a SQL Server
                ' datetime value.
                cmdToExecute.Parameters.Add(New SqlParameter("@datgpakai", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tgpakai))
                cmdToExecute.Parameters.Add(New SqlParameter("@skdpemakai", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdpemakai))
                cmdToExecute.Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
                cmdToExecute.Parameters.Add(New SqlParameter("@sketerangan", SqlDbType.Char, 75, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _keterangan))
                cmdToExecute.Parameters.Add(New SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _lupdate1))
                cmdToExecute.Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))

                ' Execute the command
                _mainConnection.Open()
                ' ExecuteNonQuery's row count is ignored, so success means only that the procedure
                ' raised no error.
                cmdToExecute.ExecuteNonQuery()
                ' Finally still runs after this Return, so the connection is closed on success
                ' too; after a caught exception the function reaches its end without a Return and
                ' yields False, the Boolean default.
                Return True
            Catch ex As Exception
                ' some error occured.      
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
        End Function
        ' Update method
        Public Overrides Function Update() As Boolean

            ' Same flow and the same seven parameters as Insert; only the procedure name differs.
            Dim cmdToExecute As SqlCommand = New SqlCommand

            cmdToExecute.CommandText = "spfm_PemakaianHD_Update"

            ' Mark the Command as a SPROC
            cmdToExecute.CommandType = CommandType.StoredProcedure

            cmdToExecute.Connection = _mainConnection

            ' Add Parameters to SPROC
            Try
                cmdToExecute.Parameters.Add(New SqlParameter("@snopakai", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nopakai))
                cmdToExecute.Parameters.Add(New SqlParameter("@datgpakai", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tgpakai))
                cmdToExecute.Parameters.Add(New SqlParameter("@skdpemakai", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdpemakai))
                cmdToExecute.Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
                cmdToExecute.Parameters.Add(New SqlParameter("@sketerangan", SqlDbType.Char, 75, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _keterangan))
                cmdToExecute.Parameters.Add(New SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _lupdate1))
                cmdToExecute.Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))

                ' Execute the command
                _mainConnection.Open()
                ' As in Insert, True means no exception was raised, whether or not any row matched
                ' the number.
                cmdToExecute.ExecuteNonQuery()
                Return True
            Catch ex As Exception
                ' some error occured.      
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
        End Function
        Public Function UpdateKeterangan() As Boolean
            ' This connection is built from HisConfiguration.ConnectionString, not from
            ' _mainConnection, so the transaction below is independent of the shared connection
            ' the other methods open and close.
            Dim conn As SqlConnection = New SqlConnection(HisConfiguration.ConnectionString)
            Dim cmdToExecuteHeader As SqlCommand = New SqlCommand
            Dim cmdToExecuteHistory As SqlCommand = New SqlCommand
            With cmdToExecuteHeader
                .CommandText = "spfm_PemakaianHD_UpdateKeterangan"
                .CommandType = CommandType.StoredProcedure
                .Connection = conn

                ' Six values go to the header procedure; _kdgudang is not among them.
                .Parameters.Add(New SqlParameter("@snopakai", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nopakai))
                .Parameters.Add(New SqlParameter("@datgpakai", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tgpakai))
                .Parameters.Add(New SqlParameter("@skdpemakai", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdpemakai))
                .Parameters.Add(New SqlParameter("@sketerangan", SqlDbType.Char, 75, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _keterangan))
                .Parameters.Add(New SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _lupdate1))
                .Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))
            End With
            ' The history command gets the same values as the header except the description and the updater.
            With cmdToExecuteHistory
                .CommandText = "spfm_PemakaianHD_UpdateHistory"
                .CommandType = CommandType.StoredProcedure
                .Connection = conn

                .Parameters.Add(New SqlParameter("@snopakai", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nopakai))
                .Parameters.Add(New SqlParameter("@datgpakai", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tgpakai))
                .Parameters.Add(New SqlParameter("@skdpemakai", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdpemakai))
                .Parameters.Add(New SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _lupdate1))
            End With
            ' The connection is opened and the transaction begun before the Try, so an error at
            ' this stage reaches the caller directly instead of being published and rolled back.
            conn.Open()
            Dim objTrans As SqlTransaction = Nothing
            objTrans = conn.BeginTransaction
            ' Both commands must be enlisted in the transaction, because SqlClient refuses to run
            ' a command on a connection with a pending transaction unless the command carries it.
            cmdToExecuteHeader.Transaction = objTrans
            cmdToExecuteHistory.Transaction = objTrans
            Try
                cmdToExecuteHeader.ExecuteNonQuery()
                ' The history write runs only when the setting ubahhis for the current application
                ' equals the string "1"; any other value commits the header change alone.
                If Methods.GetSettingParameter("ubahhis", HisConfiguration.AppId) = "1" Then
                    cmdToExecuteHistory.ExecuteNonQuery()
                End If
                ' On success the header change and, if enabled, the history row are committed
                ' together; on any exception in either command both are rolled back and the
                ' function returns False.
                objTrans.Commit()
                Return True
            Catch ex As Exception
                objTrans.Rollback()
                ExceptionManager.Publish(ex)
            Finally
                cmdToExecuteHeader.Dispose()
                cmdToExecuteHistory.Dispose()
                conn.Close()
                ' The transaction is disposed after commit or rollback has already run, once the
                ' connection it belongs to has been closed.
                objTrans.Dispose()
                objTrans = Nothing
            End Try

        End Function
        ' Delete method
        Public Overrides Function Delete() As Boolean

            ' Delete sends only the number, so the procedure identifies the record by that value
            ' alone.
            Dim cmdToExecute As SqlCommand = New SqlCommand

            cmdToExecute.CommandText = "spfm_PemakaianHD_Delete"

            ' Mark the Command as a SPROC
            cmdToExecute.CommandType = CommandType.StoredProcedure

            cmdToExecute.Connection = _mainConnection

            ' Add Parameters to SPROC
            Try
                cmdToExecute.Parameters.Add(New SqlParameter("@snopakai", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nopakai))

                ' Execute the command
                _mainConnection.Open()
                ' As elsewhere, True means only that no exception was raised, even if no record
                ' had that number.
                cmdToExecute.ExecuteNonQuery()
                Return True
            Catch ex As Exception
                ' some error occured.      
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try

        End Function

        ' Select all method
        Public Overrides Function SelectAll() As DataTable

            ' Unlike the other commands, this one has no parameters, so the procedure decides
            ' which rows come back.
            Dim cmdToExecute As SqlCommand = New SqlCommand

            cmdToExecute.CommandText = "spfm_PemakaianHD_SelectAll"

            ' Mark the Command as a SPROC
            cmdToExecute.CommandType = CommandType.StoredProcedure

            ' The table name fm_hdpakai is the name of the returned DataTable; the column set is
            ' whatever the procedure selects.
            Dim myResult As DataTable = New DataTable("fm_hdpakai")

            Dim myAdapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)

            cmdToExecute.Connection = _mainConnection

            ' Execute the command
            Try
                ' The connection is opened before Fill, so Fill leaves it open and the Finally
                ' block closes it; on an exception the function returns Nothing.
                _mainConnection.Open()
                myAdapter.Fill(myResult)
                Return myResult
            Catch ex As Exception
                ' some error occured.
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
                myAdapter.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Makes a usage document dated <paramref name="tgl"/> under <paramref name="user"/> from
        ''' the summed request lines in <paramref name="rows"/> (warehouse and user unit from the
        ''' first line): a new number in NewPemakaianNumber, the header, then its lines in one
        ''' transaction. False when the header or the lines could not be saved.
        ''' </summary>
        Public Function InsertFromKontrol(ByVal rows As DataTable, ByVal tgl As Date, ByVal user As String) As Boolean
            ' An empty table stops here, before a number is generated or anything is written.
            If rows.Rows.Count = 0 Then Return False
            ' Me(tgl) invokes the default property NewTransactionNumber, which queries the current
            ' maximum and adds one, so the number is computed before the header insert in a
            ' separate round trip.
            _NewPemakaianNumber = Me(tgl).Value
            _nopakai = _NewPemakaianNumber
            _tgpakai = tgl
            ' Warehouse and user codes are taken only from the first row; ProcessNull.GetString
            ' reads these columns, which may be DBNull.
            _kdgudang = ProcessNull.GetString(rows.Rows(0)("kdgudang"))
            _kdpemakai = ProcessNull.GetString(rows.Rows(0)("kdpemakai"))
            _keterangan = String.Empty
            ' The update stamp is the local machine time at the moment of the call, not tgl.
            _lupdate1 = Date.Now
            _updater = user
            ' Insert opens and closes _mainConnection on its own, so the header is written before
            ' any line, and a failed header means no line procedure is called.
            If Not Insert() Then Return False
            ' Every row goes to the line procedure together with the new number and the user as
            ' extra parameters, which ties each line to the header just inserted.
            Return ExecuteEachRow("spfm_PemakaianDT_InsertFromKontrol", rows, New SqlParameter("@nopakai", _nopakai), New SqlParameter("@updater", user))
        End Function

        Public ReadOnly Property NewPemakaianNumber() As String

            Get
                Return _NewPemakaianNumber
            End Get
        End Property

        ''' <summary>
        ''' Returns the next header number for a transaction date: "PK", the date's two-digit year,
        ''' then a six-digit sequence one past the maximum the procedure reports for that date.
        ''' </summary>
        Default Public ReadOnly Property NewTransactionNumber(ByVal tglTrans As DateTime) As SqlString
            Get
                Dim cmdToExecute As SqlCommand = New SqlCommand
                Dim myAdapter As SqlDataAdapter
                Dim s As String
                Dim no_trans As String
                Dim sSQLCmd As New StringBuilder
                cmdToExecute.CommandText = "spfm_PemakaianHD_GetMaxNoPakai"

                ' Mark the Command as a SPROC
                cmdToExecute.CommandType = CommandType.StoredProcedure

                Dim myResult As DataTable = New DataTable("fm_hdpakai")

                myAdapter = New SqlDataAdapter(cmdToExecute)

                cmdToExecute.Connection = _mainConnection

                ' Execute the command
                Try
                    ' The date is the only input to the procedure, and only its year appears in
                    ' the prefix built below.
                    cmdToExecute.Parameters.Add(New SqlParameter("@datgltrans", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, tglTrans))
                    _mainConnection.Open()
                    myAdapter.Fill(myResult)
                    ' With no result row, or after a caught exception, the getter ends without a
                    ' Return, so the caller gets the default SqlString value rather than a number.
                    If myResult.Rows.Count > 0 Then
                        ' Only the first row's noPakaiMax column is read, converted to String.
                        no_trans = CType(myResult.Rows(0)("noPakaiMax"), String)

                        ' Trim makes a blank or space-padded maximum count as empty, so numbering
                        ' then starts at 1.
                        If Len(Trim(no_trans)) > 0 Then
                            ' Worked example: a maximum of "PK..000123" gives Right(...,6) =
                            ' "000123", CInt gives 123, plus 1 is 124, and Format with "0#####"
                            ' pads it to "000124", so the result is "PK" + yy + "000124". A
                            ' sequence past 999999 gives seven digits. If the last six characters
                            ' are not numeric, CInt throws, and the error is published.
                            s = "PK" + Format(tglTrans, "yy") + Format(CInt(Right(no_trans.Trim, 6)) + 1, "0#####")
                        Else
                            ' First number for an empty maximum: "PK" + yy + "000001".
                            s = "PK" + Format(tglTrans, "yy") + Format(1, "0#####")
                        End If

                        ' Returning here still runs Finally, so the shared connection is closed
                        ' before the caller uses the number in Insert.
                        Return New SqlString(s)
                    End If
                Catch ex As Exception
                    ' some error occured.      
                    ExceptionManager.Publish(ex)
                Finally
                    _mainConnection.Close()
                    cmdToExecute.Dispose()
                    myAdapter.Dispose()
                End Try
            End Get
        End Property
        Public Property NoPakai() As SqlString
            Get
                Return _nopakai
            End Get
            Set(ByVal Value As SqlString)
                ' Every guarded setter throws ArgumentOutOfRangeException on Null, so a Null can
                ' reach these fields only if they are never set.
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("NoPakai", "NoPakai can't be NULL")
                End If
                _nopakai = Value
            End Set
        End Property
        Public Property tgpakai() As SqlDateTime
            Get
                Return _tgpakai
            End Get
            Set(ByVal Value As SqlDateTime)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("tgpakai", "tgpakai can't be NULL")
                End If
                _tgpakai = Value
            End Set
        End Property
        Public Property KdPemakai() As SqlString
            Get
                Return _kdpemakai
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdPemakai", "KdPemakai can't be NULL")
                End If
                _kdpemakai = Value
            End Set
        End Property
        Public Property KdGudang() As SqlString
            Get
                Return _kdgudang
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdGudang", "KdGudang can't be NULL")
                End If
                _kdgudang = Value
            End Set
        End Property
        Public Property Keterangan() As SqlString
            Get
                Return _keterangan
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Keterangan", "Keterangan can't be NULL")
                End If
                _keterangan = Value
            End Set
        End Property
        Public Property Posting() As SqlBoolean
            Get
                Return _posting
            End Get
            Set(ByVal Value As SqlBoolean)
                ' Posting is the one property that accepts Null without a check.
                _posting = Value
            End Set
        End Property
        Public Property Lupdate1() As SqlDateTime
            Get
                Return _lupdate1
            End Get
            Set(ByVal Value As SqlDateTime)
                ' The same Null rule holds for the update stamp, although InsertFromKontrol fills
                ' this field directly without going through the property.
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Lupdate1", "Lupdate1 can't be NULL")
                End If
                _lupdate1 = Value
            End Set
        End Property
        Public Property Updater() As SqlString
            Get
                Return _updater
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Updater", "Updater can't be NULL")
                End If
                _updater = Value
            End Set
        End Property

    End Class

End Namespace
