' Keeps one header row of the fm_hdbebas table in memory and moves it between SQL Server and the
' fields below. Callers fill the typed fields through the properties and call Insert or Update,
' which copy the fields into stored-procedure parameters. SelectOne works the other way, loading
' the row for the current Noresep back into the fields. The smaller methods each handle one part
' of that same row: the coverage limit, a few payer columns, or the three status timestamps. All
' of them use Noresep as the key. Every method that builds its own command opens the inherited
' shared connection, closes it in Finally, and publishes any exception instead of throwing it.
Namespace BussinessRules
    ''' <summary>
    ''' The SqlTypes fields start as their Null values, so a field that is never assigned reaches
    ''' the stored procedures as SQL NULL. The property setters that check IsNull throw
    ''' ArgumentOutOfRangeException straight to the caller, because setters are outside any Try.
    ''' SelectOne skips the setters and writes the fields directly.
    ''' </summary>
    Public Class resepBebasHd
        Inherits BRInteractionBase
        ''' <summary>
        ''' Key for every single-row method: Insert, Update, Delete, SelectOne, the coverage methods
        ''' and the stamping methods all send this value as noresep, so it has to be set or loaded
        ''' before any of them runs.
        ''' </summary>
        Dim _noresep As SqlTypes.SqlString
        Dim _tglresep As SqlTypes.SqlDateTime
        Dim _jamresep As SqlTypes.SqlString
        Dim _shift As SqlTypes.SqlString
        Dim _obatbebas As SqlTypes.SqlBoolean
        Dim _gratis As SqlTypes.SqlBoolean
        Dim _nopegawai As SqlTypes.SqlString
        Dim _hubungan As SqlTypes.SqlString
        Dim _jnsdiskon As SqlTypes.SqlString
        Dim _nama As SqlTypes.SqlString
        Dim _alamat As SqlTypes.SqlString
        Dim _tgllahir As SqlTypes.SqlDateTime
        Dim _umurtahun As SqlTypes.SqlInt16
        Dim _umurbulan As SqlTypes.SqlInt16
        Dim _umurhari As SqlTypes.SqlInt16
        Dim _kdseks As SqlTypes.SqlString
        Dim _dokter As SqlTypes.SqlString
        Dim _dokterluar As SqlTypes.SqlString
        Dim _posting As SqlTypes.SqlBoolean
        Dim _batal As SqlTypes.SqlBoolean
        Dim _lupdate1 As SqlTypes.SqlDateTime
        Dim _updater As SqlTypes.SqlString
        Dim _tiperesep As SqlTypes.SqlString
        Dim _ppn As SqlTypes.SqlBoolean
        Dim _fppn As SqlTypes.SqlDouble
        Dim _kdgudang As SqlTypes.SqlString
        Dim _tipepasien As SqlTypes.SqlString
        Dim _TipePenjualanResep As SqlTypes.SqlString
        Dim _jnjual As SqlTypes.SqlString
        ''' <summary>
        ''' Only reached through the Amount property. No command in this class sends or loads it.
        ''' </summary>
        Dim _amount As SqlTypes.SqlMoney
        ''' <summary>
        ''' Filled by GetCoverageLimit and written back by UpdateCoverageLimit. Insert, Update and
        ''' SelectOne leave it out.
        ''' </summary>
        Dim _coveragelimit As SqlTypes.SqlMoney
        Dim _byrfm As SqlTypes.SqlBoolean
        Dim _keterangan As SqlTypes.SqlString
        Dim _kdinstansi As SqlTypes.SqlString
        Dim _jeniskelamin As SqlTypes.SqlString
        ''' <summary>
        ''' Sent only by Insert. Update has no matching parameter, so calling Update does not pass a
        ''' changed value.
        ''' </summary>
        Dim _selesai As SqlTypes.SqlBoolean
        ''' <summary>
        ''' This field and the four after it are plain .NET types rather than SqlTypes, so they
        ''' start as Nothing or DateTime.MinValue instead of a SQL Null.
        ''' </summary>
        Private _norm As String
        ''' <summary>
        ''' _kdstatus and the three DateTime fields are touched only by their properties. The
        ''' stamping methods change the database columns without refreshing these fields, and
        ''' SelectOne does not load them.
        ''' </summary>
        Private _kdstatus As String
        Private _processDateTime As DateTime
        Private _completedDateTime As DateTime
        Private _takeDateTime As DateTime

        ''' <summary>
        ''' Leaves the inherited connection string unset, so one has to be supplied before any
        ''' method that opens the connection.
        ''' </summary>
        Public Sub New()

        End Sub
        ''' <summary>
        ''' Passes the string to the inherited ConnectionString property before any command is
        ''' built.
        ''' </summary>
        Public Sub New(ByVal strConnectionString As String)

            ConnectionString() = strConnectionString

        End Sub
        ''' <summary>
        ''' Adds the current fields as a new row through spfm_ResepBebasHD_Insert. It returns True
        ''' once the procedure has run, whatever it did. On any error the exception is published and
        ''' the function falls through to its default value, False. Insert sends selesai and norm,
        ''' but not batal, posting, amount, coveragelimit or jeniskelamin.
        ''' </summary>
        Public Overrides Function Insert() As Boolean
            Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand

            ' The procedure name is fixed. Parameters are matched to it by name, so their order in
            ' the collection below does not matter.
            cmdToExecute.CommandText = "spfm_ResepBebasHD_Insert"

            '' mark the command as stored procedure
            cmdToExecute.CommandType = CommandType.StoredProcedure

            '' direct reference to class member variable
            cmdToExecute.Connection = _mainConnection

            Try
                ' Each parameter declares its SQL type and size. A string longer than the declared
                ' Char size is cut to that size when sent, not rejected, so a Noresep longer than
                ' 15 characters would reach the procedure shortened.
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@snoresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), _
                                                "", DataRowVersion.Proposed, _noresep))

                ' Precision 23 and scale 3 are the figures for the SQL datetime type. A
                ' SqlDateTime field still at Null goes out as NULL.
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@datglresep", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), _
                                               "", DataRowVersion.Proposed, _tglresep))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sjamresep", SqlDbType.Char, 4, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), _
                                                "", DataRowVersion.Proposed, _jamresep))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sshift", SqlDbType.Char, 1, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), _
                                                "", DataRowVersion.Proposed, _shift))

                ' Bit parameters take the SqlBoolean fields as they stand, so an ObatBebas that
                ' was never set goes out as NULL rather than 0.
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@bobatbebas", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), _
                                                "", DataRowVersion.Proposed, _obatbebas))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@bgratis", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), _
                                                "", DataRowVersion.Proposed, _gratis))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@snopegawai", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), _
                                               "", DataRowVersion.Proposed, _nopegawai))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@shubungan", SqlDbType.Char, 2, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), _
                                               "", DataRowVersion.Proposed, _hubungan))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sjnsdiskon", SqlDbType.Char, 2, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), _
                                               "", DataRowVersion.Proposed, _jnsdiskon))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@snama", SqlDbType.Char, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), _
                                               "", DataRowVersion.Proposed, _nama))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@salamat", SqlDbType.Char, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), _
                                                "", DataRowVersion.Proposed, _alamat))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@datgllahir", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), _
                                               "", DataRowVersion.Proposed, _tgllahir))

                ' The three Umur parts are sent as separate SmallInt values. Nothing in this class
                ' derives them from Tgllahir, so the caller has to keep them consistent with it.
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@iumurtahun", SqlDbType.SmallInt, 2, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), _
                                               "", DataRowVersion.Proposed, _umurtahun))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@iumurbulan", SqlDbType.SmallInt, 2, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), _
                                               "", DataRowVersion.Proposed, _umurbulan))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@iumurhari", SqlDbType.SmallInt, 2, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), _
                                               "", DataRowVersion.Proposed, _umurhari))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@skdseks", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), _
                                               "", DataRowVersion.Proposed, _kdseks))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sdokter", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), _
                                               "", DataRowVersion.Proposed, _dokter))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sdokterluar", SqlDbType.Char, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), _
                                               "", DataRowVersion.Proposed, _dokterluar))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), _
                                               "", DataRowVersion.Proposed, _lupdate1))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), _
                                               "", DataRowVersion.Proposed, _updater))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@stiperesep", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), _
                                               "", DataRowVersion.Proposed, _tiperesep))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@bppn", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), _
                                               "", DataRowVersion.Proposed, _ppn))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@ffppn", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), _
                                             "", DataRowVersion.Proposed, _fppn))

                ' Kdgudang, Tipepasien and TipePenjualanResep are the parameters flagged nullable
                ' here, and their setters are the ones that accept a Null value.
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), _
                                               "", DataRowVersion.Proposed, _kdgudang))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@stipepasien", SqlDbType.Char, 10, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), _
                            "", DataRowVersion.Proposed, _tipepasien))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sjnjual", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), _
               "", DataRowVersion.Proposed, _jnjual))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@byrfm", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), _
                             "", DataRowVersion.Proposed, _byrfm))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sketerangan", SqlDbType.VarChar, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), _
                             "", DataRowVersion.Proposed, _keterangan))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@skdinstansi", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), _
                             "", DataRowVersion.Proposed, _kdinstansi))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@stipepenjualanresep", SqlDbType.VarChar, 20, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), _
             "", DataRowVersion.Proposed, _TipePenjualanResep))
                ' These two use the short constructor, so the SQL type is inferred from the value:
                ' Bit from the SqlBoolean, and NVarChar from the String _norm.
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@selesai", _selesai))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@norm", _norm))

                ' Open expects the shared connection to be closed. Every method here closes it in
                ' Finally, so calls made one after another on one instance work, but opening an
                ' already open connection throws.
                _mainConnection.Open()
                cmdToExecute.ExecuteNonQuery()

                ' Reached only when ExecuteNonQuery did not throw. The number of affected rows is
                ' never checked.
                Return True

            Catch ex As Exception

                ' Publishing takes the place of a throw, so the caller only sees False and has to
                ' look at the published error for the cause.
                DRAVANIX.Common.ExceptionManager.Publish(ex)

            Finally

                ' Runs whether or not Open succeeded. Closing a connection that never opened has
                ' no effect, and the command is disposed either way.
                _mainConnection.Close()
                cmdToExecute.Dispose()

            End Try
        End Function
        ''' <summary>
        ''' Rewrites the row keyed by Noresep through spfm_ResepBebasHD_Update. It sends the same
        ''' fields as Insert, except that it adds batal and has no selesai parameter. It returns
        ''' True whenever the procedure runs, even if no row matched the key, and False after a
        ''' published error.
        ''' </summary>
        Public Overrides Function Update() As Boolean

            Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand

            cmdToExecute.CommandText = "spfm_ResepBebasHD_Update"

            '' mark the command as stored procedure
            cmdToExecute.CommandType = CommandType.StoredProcedure

            '' direct reference to class member variable
            cmdToExecute.Connection = _mainConnection

            Try
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@snoresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), _
                                                "", DataRowVersion.Proposed, _noresep))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@datglresep", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), _
                                               "", DataRowVersion.Proposed, _tglresep))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sjamresep", SqlDbType.Char, 4, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), _
                                                "", DataRowVersion.Proposed, _jamresep))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sshift", SqlDbType.Char, 1, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), _
                                                "", DataRowVersion.Proposed, _shift))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@bobatbebas", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), _
                                                "", DataRowVersion.Proposed, _obatbebas))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@bgratis", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), _
                                                "", DataRowVersion.Proposed, _gratis))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@snopegawai", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), _
                                               "", DataRowVersion.Proposed, _nopegawai))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@shubungan", SqlDbType.Char, 2, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), _
                                               "", DataRowVersion.Proposed, _hubungan))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sjnsdiskon", SqlDbType.Char, 2, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), _
                                               "", DataRowVersion.Proposed, _jnsdiskon))

                ' @norm sits in the middle here but at the end in Insert. This is harmless because
                ' SqlClient binds stored-procedure parameters by name.
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@norm", _norm))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@snama", SqlDbType.Char, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), _
                                               "", DataRowVersion.Proposed, _nama))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@salamat", SqlDbType.Char, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), _
                                                "", DataRowVersion.Proposed, _alamat))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@datgllahir", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), _
                                               "", DataRowVersion.Proposed, _tgllahir))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@iumurtahun", SqlDbType.SmallInt, 2, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), _
                                               "", DataRowVersion.Proposed, _umurtahun))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@iumurbulan", SqlDbType.SmallInt, 2, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), _
                                               "", DataRowVersion.Proposed, _umurbulan))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@iumurhari", SqlDbType.SmallInt, 2, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), _
                                               "", DataRowVersion.Proposed, _umurhari))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@skdseks", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), _
                                               "", DataRowVersion.Proposed, _kdseks))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sdokter", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), _
                                               "", DataRowVersion.Proposed, _dokter))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sdokterluar", SqlDbType.Char, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), _
                                               "", DataRowVersion.Proposed, _dokterluar))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), _
                                               "", DataRowVersion.Proposed, _lupdate1))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), _
                                               "", DataRowVersion.Proposed, _updater))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@stiperesep", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), _
                                               "", DataRowVersion.Proposed, _tiperesep))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@bppn", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), _
                                               "", DataRowVersion.Proposed, _ppn))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@ffppn", SqlDbType.Float, 8, ParameterDirection.Input, False, CType(38, Byte), CType(0, Byte), _
                                             "", DataRowVersion.Proposed, _fppn))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), _
                                               "", DataRowVersion.Proposed, _kdgudang))


                ' Batal is sent only by this method. Insert never passes it.
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@bbatal", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), _
                                               "", DataRowVersion.Proposed, _batal))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@stipepasien", SqlDbType.Char, 10, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), _
                             "", DataRowVersion.Proposed, _tipepasien))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sjnjual", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), _
               "", DataRowVersion.Proposed, _jnjual))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@byrfm", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), _
                             "", DataRowVersion.Proposed, _byrfm))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sketerangan", SqlDbType.VarChar, 50, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), _
                             "", DataRowVersion.Proposed, _keterangan))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@skdinstansi", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), _
                             "", DataRowVersion.Proposed, _kdinstansi))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@stipepenjualanresep", SqlDbType.VarChar, 20, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), _
             "", DataRowVersion.Proposed, _TipePenjualanResep))

                ' Same open, execute and close order as Insert. Parameters are all built before
                ' the connection opens, so a failure while building them never leaves it open.
                _mainConnection.Open()
                cmdToExecute.ExecuteNonQuery()

                Return True

            Catch ex As Exception

                DRAVANIX.Common.ExceptionManager.Publish(ex)

            Finally

                _mainConnection.Close()
                cmdToExecute.Dispose()

            End Try
        End Function
        ''' <summary>
        ''' Removes the row for the current Noresep through spfm_ResepBebasHD_Delete. Only the key
        ''' is sent, so the other fields need not be loaded first. It returns True when the
        ''' procedure runs, regardless of how many rows it removed.
        ''' </summary>
        Public Overrides Function Delete() As Boolean

            Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand

            cmdToExecute.CommandText = "spfm_ResepBebasHD_Delete"

            '' mark the command as stored procedure
            cmdToExecute.CommandType = CommandType.StoredProcedure

            '' direct reference to class member variable
            cmdToExecute.Connection = _mainConnection

            Try

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@snoresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), _
                                                "", DataRowVersion.Proposed, _noresep))

                _mainConnection.Open()
                cmdToExecute.ExecuteNonQuery()

                Return True

            Catch ex As Exception

                DRAVANIX.Common.ExceptionManager.Publish(ex)

            Finally

                _mainConnection.Close()
                cmdToExecute.Dispose()

            End Try
        End Function

        ''' <summary>
        ''' Asks the transaction-number helper for the next number, passing the shared connection, a
        ''' fixed code and the current Tglresep, so Tglresep has to be set before this call. The
        ''' result is only returned and is not stored in Noresep, so the caller assigns it. On any
        ''' error the exception is published and the initial value of myNewTransactionNo comes back
        ''' unchanged.
        ''' </summary>
        Public Function GetNewNoResep() As String
            Dim myNewTransactionNo As String = ""

            Try
                ' Passed to the helper unchanged. What it selects is decided there.
                Dim _transNo As String = "701"

                ' The connection is handed over unopened and this method neither opens nor closes
                ' it, unlike the other methods.
                myNewTransactionNo = Medinfras.Common.Helper.GenerateTransactionNo(_mainConnection, _transNo, _tglresep)

            Catch ex As Exception
                DRAVANIX.Common.ExceptionManager.Publish(ex)
            End Try

            Return myNewTransactionNo
        End Function

        ''' <summary>
        ''' Reads the coverage limit for the current Noresep with an inline query, keeps it in
        ''' _coveragelimit and also returns the table. For example, a matching row whose column is
        ''' NULL comes back as 0 because of ISNULL. When no row matches, the Else branch stores 0 in
        ''' the field and the returned table is empty. On error nothing is returned, so the result
        ''' is Nothing.
        ''' </summary>
        Public Function GetCoverageLimit() As DataTable
            Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
            Dim adapter As SqlClient.SqlDataAdapter
            cmdToExecute.CommandText = "SELECT ISNULL(coveragelimit,0) as coveragelimit FROM fm_hdbebas WHERE noresep = @noresep"
            cmdToExecute.CommandType = CommandType.Text
            Dim dt As New DataTable("fm_hdbebas")
            ' The adapter is created before Try so that Finally can dispose it even when the fill
            ' fails.
            adapter = New SqlClient.SqlDataAdapter(cmdToExecute)
            cmdToExecute.Connection = _mainConnection
            Try
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@noresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), _
                                               "", DataRowVersion.Proposed, _noresep))

                _mainConnection.Open()
                ' Fill runs the parameterised query. The @noresep value travels as a parameter and
                ' is never joined into the SQL text.
                adapter.Fill(dt)
                If dt.Rows.Count > 0 Then
                    ' Only the first row is read. If the key matched several rows, the others are
                    ' ignored.
                    _coveragelimit = New SqlTypes.SqlString(dt.Rows(0)("coveragelimit"))
                Else
                    _coveragelimit = New SqlTypes.SqlString(0)
                End If

                Return dt
            Catch ex As Exception
                DRAVANIX.Common.ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
                adapter.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Returns every row that spfm_ResepBebasHD_SelectAll yields without touching any field, or
        ''' Nothing after a published error.
        ''' </summary>
        Public Overrides Function SelectAll() As DataTable
            Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand

            cmdToExecute.CommandText = "spfm_ResepBebasHD_SelectAll"

            '' mark the command as stored procedure
            cmdToExecute.CommandType = CommandType.StoredProcedure

            Dim toReturn As New DataTable("fm_hdbebas")

            '' use data adapter to fill the datatable
            Dim adapter As New SqlClient.SqlDataAdapter(cmdToExecute)

            '' direct reference to class member variable
            cmdToExecute.Connection = _mainConnection

            Try

                _mainConnection.Open()
                adapter.Fill(toReturn)

                Return toReturn

            Catch ex As Exception

                DRAVANIX.Common.ExceptionManager.Publish(ex)

            Finally

                _mainConnection.Close()
                cmdToExecute.Dispose()
                adapter.Dispose()

            End Try
        End Function

        ''' <summary>
        ''' Loads the row of the current Noresep into the fields. Returns the table, empty when no
        ''' row matches, or Nothing when an error was published.
        ''' </summary>
        Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
            ' ExecuteTable comes from the base class. The key is sent as a Char(15) parameter
            ' built the same way as in Insert and Update.
            Dim table As DataTable = ExecuteTable("spfm_ResepBebasHD_SelectOne", New SqlClient.SqlParameter("@snoresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, _noresep))
            If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                With table.Rows(0)
                    ' Each column is copied only when it is not DBNull, so a NULL column keeps
                    ' whatever the field held before. Reloading a reused instance can therefore
                    ' leave values from an earlier row in the fields.
                    If Not IsDBNull(.Item("noresep")) Then _noresep = CStr(.Item("noresep"))
                    ' CDate yields a DateTime that widens to SqlDateTime, and CStr a String that
                    ' widens to SqlString. Writing the fields directly skips the null checks in
                    ' the setters.
                    If Not IsDBNull(.Item("tglresep")) Then _tglresep = CDate(.Item("tglresep"))
                    If Not IsDBNull(.Item("jamresep")) Then _jamresep = CStr(.Item("jamresep"))
                    If Not IsDBNull(.Item("shift")) Then _shift = CStr(.Item("shift"))
                    If Not IsDBNull(.Item("obatbebas")) Then _obatbebas = CBool(.Item("obatbebas"))
                    If Not IsDBNull(.Item("gratis")) Then _gratis = CBool(.Item("gratis"))
                    If Not IsDBNull(.Item("nopegawai")) Then _nopegawai = CStr(.Item("nopegawai"))
                    If Not IsDBNull(.Item("hubungan")) Then _hubungan = CStr(.Item("hubungan"))
                    If Not IsDBNull(.Item("jnsdiskon")) Then _jnsdiskon = CStr(.Item("jnsdiskon"))
                    If Not IsDBNull(.Item("nama")) Then _nama = CStr(.Item("nama"))
                    If Not IsDBNull(.Item("alamat")) Then _alamat = CStr(.Item("alamat"))
                    If Not IsDBNull(.Item("tgllahir")) Then _tgllahir = CDate(.Item("tgllahir"))
                    If Not IsDBNull(.Item("umurtahun")) Then _umurtahun = CShort(.Item("umurtahun"))
                    If Not IsDBNull(.Item("umurbulan")) Then _umurbulan = CShort(.Item("umurbulan"))
                    If Not IsDBNull(.Item("umurhari")) Then _umurhari = CShort(.Item("umurhari"))
                    If Not IsDBNull(.Item("kdseks")) Then _kdseks = CStr(.Item("kdseks"))
                    If Not IsDBNull(.Item("dokter")) Then _dokter = CStr(.Item("dokter"))
                    If Not IsDBNull(.Item("dokterluar")) Then _dokterluar = CStr(.Item("dokterluar"))
                    If Not IsDBNull(.Item("lupdate1")) Then _lupdate1 = CDate(.Item("lupdate1"))
                    If Not IsDBNull(.Item("updater")) Then _updater = CStr(.Item("updater"))
                    If Not IsDBNull(.Item("tiperesep")) Then _tiperesep = CStr(.Item("tiperesep"))
                    If Not IsDBNull(.Item("ppn")) Then _ppn = CBool(.Item("ppn"))
                    ' The Float column comes back as Double via CDbl and widens to SqlDouble.
                    If Not IsDBNull(.Item("fppn")) Then _fppn = CDbl(.Item("fppn"))
                    If Not IsDBNull(.Item("kdgudang")) Then _kdgudang = CStr(.Item("kdgudang"))
                    If Not IsDBNull(.Item("tipepasien")) Then _tipepasien = CStr(.Item("tipepasien"))
                    If Not IsDBNull(.Item("jnjual")) Then _jnjual = CStr(.Item("jnjual"))
                    If Not IsDBNull(.Item("byrfm")) Then _byrfm = CBool(.Item("byrfm"))
                    If Not IsDBNull(.Item("keterangan")) Then _keterangan = CStr(.Item("keterangan"))
                    If Not IsDBNull(.Item("kdinstansi")) Then _kdinstansi = CStr(.Item("kdinstansi"))
                    If Not IsDBNull(.Item("tipepenjualanresep")) Then _TipePenjualanResep = CStr(.Item("tipepenjualanresep"))
                    If Not IsDBNull(.Item("selesai")) Then _selesai = CBool(.Item("selesai"))
                    If Not IsDBNull(.Item("norm")) Then _norm = CStr(.Item("norm"))
                    If Not IsDBNull(.Item("batal")) Then _batal = CBool(.Item("batal"))
                    ' posting is the one column read through ProcessNull.GetBoolean instead of the
                    ' DBNull test, so _posting is assigned on every load.
                    _posting = ProcessNull.GetBoolean(.Item("posting"))
                    If Not IsDBNull(.Item("jeniskelamin")) Then _jeniskelamin = CStr(.Item("jeniskelamin"))
                End With
            End If
            Return table
        End Function

        ''' <summary>
        ''' Reports True when spfm_isBayarResepBebas returns at least one row for the given number;
        ''' the row's contents are not read. The argument is trimmed, so a padded value such as
        ''' 'R001   ' is looked up as 'R001'. A Nothing argument makes Trim throw inside Try, the
        ''' error is published, and the result is False, the same as for an empty result.
        ''' </summary>
        Public Function IsResepBebasBayar(ByVal noresep As String) As Boolean
            Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
            Dim isBayar = False
            cmdToExecute.CommandText = "spfm_isBayarResepBebas"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            Dim dt As New DataTable("fm_hdbebas")
            cmdToExecute.Connection = _mainConnection
            Try
                _mainConnection.Open()
                ' Uses the argument rather than the Noresep field, and adds it by name and value,
                ' so its SQL type is inferred from the String.
                cmdToExecute.Parameters.Add("@noresep", noresep.Trim())
                Dim adapter As New SqlClient.SqlDataAdapter(cmdToExecute)
                adapter.Fill(dt)
                ' Any row at all counts as a yes. Zero rows leave isBayar False.
                If dt.Rows.Count > 0 Then isBayar = True
                Return isBayar
            Catch ex As Exception
                DRAVANIX.Common.ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Looks up the posting flag through ispostingresepbebas for the given number rather than
        ''' the Noresep field. With no row, isPosting stays at its default False. A DBNull posting
        ''' value makes CBool throw, which is published and also yields False, so False does not
        ''' tell a missing row, an unposted row and a failure apart.
        ''' </summary>
        Public Function Isterimapostingresepbebas(ByVal Noresep As String) As Boolean
            Dim isPosting As Boolean
            Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
            cmdToExecute.CommandText = "ispostingresepbebas"
            cmdToExecute.CommandType = CommandType.StoredProcedure

            '' Get existing data
            Dim toReturn As New DataTable("fm_hdbebas")

            '' use data adapter to fill the datatable
            Dim adapter As New SqlClient.SqlDataAdapter(cmdToExecute)

            '' direct reference to class member variable
            cmdToExecute.Connection = _mainConnection

            Try

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@noresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), _
                                               "", DataRowVersion.Proposed, Noresep))

                _mainConnection.Open()
                adapter.Fill(toReturn)

                ' Only the first row's posting column is read if the procedure returns several.
                If toReturn.Rows.Count > 0 Then
                    isPosting = CBool(toReturn.Rows(0)("posting"))
                End If

                Return isPosting
            Catch ex As Exception
                DRAVANIX.Common.ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
                adapter.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Returns the rows of spfm_SelectForCetakEtiketBebas for the current Noresep field, so
        ''' Noresep has to be set or loaded first. Returns Nothing after a published error.
        ''' </summary>
        Public Function SelectForCetakEtiketBebas() As DataTable
            Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand

            cmdToExecute.CommandText = "spfm_SelectForCetakEtiketBebas"

            cmdToExecute.CommandType = CommandType.StoredProcedure

            Dim toReturn As New DataTable("spfm_SelectForCetakEtiketBebas")

            '' use data adapter to fill the datatable
            Dim adapter As New SqlClient.SqlDataAdapter(cmdToExecute)

            '' direct reference to class member variable
            cmdToExecute.Connection = _mainConnection

            Try
                ' Added by name and value only, so the SQL type comes from the SqlString value
                ' rather than the Char(15) used by the other methods.
                cmdToExecute.Parameters.Add("@noresep", _noresep)
                _mainConnection.Open()
                adapter.Fill(toReturn)

                Return toReturn

            Catch ex As Exception

                DRAVANIX.Common.ExceptionManager.Publish(ex)

            Finally

                _mainConnection.Close()
                cmdToExecute.Dispose()
                adapter.Dispose()

            End Try
        End Function

        ''' <summary>
        ''' Sends just the key, Updater, Tipepasien and KdInstansi to
        ''' spfm_ResepBebasHD_UpdatePenjaminBayar, so these columns can change without passing the
        ''' whole row through Update. Tipepasien may be Null because its setter has no check.
        ''' Updater and KdInstansi go out as NULL unless they were set or loaded first. Returns True
        ''' when the procedure runs.
        ''' </summary>
        Public Function UpdatePenjaminBayar() As Boolean
            Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand

            cmdToExecute.CommandText = "spfm_ResepBebasHD_UpdatePenjaminBayar"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection

            Try
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@snoresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), _
                                               "", DataRowVersion.Proposed, _noresep))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), _
                                        "", DataRowVersion.Proposed, _updater))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@stipepasien", SqlDbType.Char, 10, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), _
                             "", DataRowVersion.Proposed, _tipepasien))

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@skdinstansi", SqlDbType.Char, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), _
                            "", DataRowVersion.Proposed, _kdinstansi))

                _mainConnection.Open()
                ' No rows-affected check: an unknown key still ends in True.
                cmdToExecute.ExecuteNonQuery()

                Return True
            Catch ex As Exception
                DRAVANIX.Common.ExceptionManager.Publish(ex)
            Finally

                _mainConnection.Close()
                cmdToExecute.Dispose()

            End Try
        End Function

        ''' <summary>
        ''' Writes the CoverageLimit field back to the row for Noresep with an inline UPDATE that
        ''' touches no other column. GetCoverageLimit fills the same field, so a read, change and
        ''' write sequence leaves the rest of the row alone. The affected-row count is ignored, so a
        ''' key with no row still returns True.
        ''' </summary>
        Public Function UpdateCoverageLimit() As Boolean
            Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand

            cmdToExecute.CommandText = "UPDATE fm_hdbebas SET coveragelimit = @coveragelimit WHERE noresep = @noresep"
            cmdToExecute.CommandType = CommandType.Text
            cmdToExecute.Connection = _mainConnection
            Try
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@noresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), _
                                                                        "", DataRowVersion.Proposed, _noresep))

                ' The money type keeps four decimal places, so a limit of 1250.125 is stored as
                ' 1250.1250.
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@coveragelimit", SqlDbType.Money, 10, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), _
                                                                        "", DataRowVersion.Proposed, _coveragelimit))

                _mainConnection.Open()
                cmdToExecute.ExecuteNonQuery()
                Return True
            Catch ex As Exception
                DRAVANIX.Common.ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Stamps ProcessDateTime and lupdate1 with the server's GETDATE() and sets kdstatus to
        ''' this step's fixed code, all in one statement for the current Noresep. The server clock
        ''' is used rather than the client's. The instance's ProcessDateTime and KdStatus fields are
        ''' not refreshed, and SelectOne does not load them either.
        ''' </summary>
        Public Function UpdateProcessDateTime() As Boolean
            Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand

            ' Nothing here checks the current kdstatus, so repeating the call or calling the steps
            ' out of order simply overwrites the timestamp and the code.
            cmdToExecute.CommandText = "UPDATE fm_hdbebas SET ProcessDateTime = GETDATE(), kdstatus = '0002', lupdate1 = GETDATE() WHERE noresep = @noresep"
            cmdToExecute.CommandType = CommandType.Text
            cmdToExecute.Connection = _mainConnection
            Try
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@noresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), _
                                                                      "", DataRowVersion.Proposed, _noresep))

                _mainConnection.Open()
                cmdToExecute.ExecuteNonQuery()
                Return True
            Catch ex As Exception
                DRAVANIX.Common.ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Same pattern as UpdateProcessDateTime, for CompletedDateTime with its own kdstatus code.
        ''' A row that never went through the process step is still stamped.
        ''' </summary>
        Public Function UpdateCompletedDateTime() As Boolean
            Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand

            ' Setting both timestamps and the code in one UPDATE keeps them consistent with each
            ' other for that row.
            cmdToExecute.CommandText = "UPDATE fm_hdbebas SET CompletedDateTime = GETDATE(), kdstatus = '0003', lupdate1 = GETDATE() WHERE noresep = @noresep"
            cmdToExecute.CommandType = CommandType.Text
            cmdToExecute.Connection = _mainConnection
            Try
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@noresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), _
                                                                      "", DataRowVersion.Proposed, _noresep))

                _mainConnection.Open()
                cmdToExecute.ExecuteNonQuery()
                Return True
            Catch ex As Exception
                DRAVANIX.Common.ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' The last of the three stamping methods: sets TakenDateTime, its own kdstatus code and
        ''' lupdate1 for the current Noresep, and returns True even when no row matched.
        ''' </summary>
        Public Function UpdateTakenDateTime() As Boolean
            Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand

            cmdToExecute.CommandText = "UPDATE fm_hdbebas SET TakenDateTime = GETDATE(), kdstatus = '0004', lupdate1 = GETDATE() WHERE noresep = @noresep"
            cmdToExecute.CommandType = CommandType.Text
            cmdToExecute.Connection = _mainConnection
            Try
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@noresep", SqlDbType.Char, 15, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), _
                                                                      "", DataRowVersion.Proposed, _noresep))

                _mainConnection.Open()
                cmdToExecute.ExecuteNonQuery()
                Return True
            Catch ex As Exception
                DRAVANIX.Common.ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Loaded by SelectOne but sent by neither Insert nor Update, and its setter accepts Null.
        ''' Kdseks is the field those commands send instead.
        ''' </summary>
        Public Property JenisKelamin() As SqlTypes.SqlString
            Get
                Return _jeniskelamin
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                _jeniskelamin = Value
            End Set
        End Property

        ''' <summary>
        ''' The posted over-the-counter sale Noresep that a return can be made against, read into
        ''' the fields by SelectOne; no row when there is none.
        ''' </summary>
        Public Function SelectOne_ForRetur(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
            ' The retur procedure only decides whether the row qualifies. Its key parameter's type
            ' is inferred from the SqlString value.
            Dim table As DataTable = ExecuteTable("spfm_ResepBebasHD_SelectOne_ForRetur", New SqlClient.SqlParameter("@snoresep", _noresep))
            ' An error from ExecuteTable (Nothing) or no qualifying row is returned as is, without
            ' touching any field.
            If table Is Nothing OrElse table.Rows.Count = 0 Then Return table
            ' A qualifying row is then loaded by a second query, so the table returned is
            ' SelectOne's, not the retur result.
            Return SelectOne(recStatus)
        End Function

        ''' <summary>
        ''' Rejects Null so the key cannot be cleared through the property. No length check is made
        ''' here; the Char(15) parameters limit what reaches the database.
        ''' </summary>
        Public Property Noresep() As SqlTypes.SqlString
            Get
                Return _noresep
            End Get
            Set(ByVal Value As SqlTypes.SqlString)

                Dim tempstring As SqlTypes.SqlString = Value

                If tempstring.IsNull Then
                    Throw New ArgumentOutOfRangeException("Noresep", "Noresep can't be NULL")
                Else
                    _noresep = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Rejects Null. A DateTime earlier than 1753 fails while converting to SqlDateTime, before
        ''' this setter runs. GetNewNoResep reads this value, so set it before asking for a number.
        ''' </summary>
        Public Property Tglresep() As SqlTypes.SqlDateTime
            Get
                Return _tglresep
            End Get
            Set(ByVal Value As SqlTypes.SqlDateTime)

                Dim tempstring As SqlTypes.SqlDateTime = Value

                If tempstring.IsNull Then
                    Throw New ArgumentOutOfRangeException("Tglresep", "Tglresep can't be NULL")
                Else
                    _tglresep = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Sent as Char(4). The setter checks only for Null, not the format or the length.
        ''' </summary>
        Public Property Jamresep() As SqlTypes.SqlString
            Get
                Return _jamresep
            End Get
            Set(ByVal Value As SqlTypes.SqlString)

                Dim tempstring As SqlTypes.SqlString = Value

                If tempstring.IsNull Then
                    Throw New ArgumentOutOfRangeException("Jamresep", "Jamresep can't be NULL")
                Else
                    _jamresep = Value
                End If
            End Set
        End Property


        ''' <summary>
        ''' Sent as Char(1), so only the first character of a longer value reaches the procedure.
        ''' </summary>
        Public Property Shift() As SqlTypes.SqlString
            Get
                Return _shift
            End Get
            Set(ByVal Value As SqlTypes.SqlString)

                Dim tempstring As SqlTypes.SqlString = Value

                If tempstring.IsNull Then
                    Throw New ArgumentOutOfRangeException("Shift", "Shift can't be NULL")
                Else
                    _shift = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' This Boolean setter takes Null as well as True and False, and a Null flag goes out as a
        ''' NULL bit.
        ''' </summary>
        Public Property ObatBebas() As SqlTypes.SqlBoolean
            Get
                Return _obatbebas
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                _obatbebas = Value
            End Set
        End Property

        Public Property Gratis() As SqlTypes.SqlBoolean
            Get
                Return _gratis
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                _gratis = Value
            End Set
        End Property


        ''' <summary>
        ''' Sent as Char(15) like the key. Only Null is refused.
        ''' </summary>
        Public Property Nopegawai() As SqlTypes.SqlString
            Get
                Return _nopegawai
            End Get
            Set(ByVal Value As SqlTypes.SqlString)

                Dim tempstring As SqlTypes.SqlString = Value

                If tempstring.IsNull Then
                    Throw New ArgumentOutOfRangeException("Nopegawai", "Nopegawai can't be NULL")
                Else
                    _nopegawai = Value
                End If
            End Set
        End Property

        Public Property Hubungan() As SqlTypes.SqlString
            Get
                Return _hubungan
            End Get
            Set(ByVal Value As SqlTypes.SqlString)

                Dim tempstring As SqlTypes.SqlString = Value

                If tempstring.IsNull Then
                    Throw New ArgumentOutOfRangeException("Hubungan", "Hubungan can't be NULL")
                Else
                    _hubungan = Value
                End If
            End Set
        End Property

        Public Property JnsDiskon() As SqlTypes.SqlString
            Get
                Return _jnsdiskon
            End Get
            Set(ByVal Value As SqlTypes.SqlString)

                Dim tempstring As SqlTypes.SqlString = Value

                If tempstring.IsNull Then
                    Throw New ArgumentOutOfRangeException("Jnsdiskon", "Jnsdiskon can't be NULL")
                Else
                    _jnsdiskon = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Sent as Char(50). Longer names are shortened to 50 characters by the parameter, not
        ''' refused here.
        ''' </summary>
        Public Property Nama() As SqlTypes.SqlString
            Get
                Return _nama
            End Get
            Set(ByVal Value As SqlTypes.SqlString)

                Dim tempstring As SqlTypes.SqlString = Value

                If tempstring.IsNull Then
                    Throw New ArgumentOutOfRangeException("Nama", "Nama can't be NULL")
                Else
                    _nama = Value
                End If
            End Set
        End Property

        Public Property Alamat() As SqlTypes.SqlString
            Get
                Return _alamat
            End Get
            Set(ByVal Value As SqlTypes.SqlString)

                Dim tempstring As SqlTypes.SqlString = Value

                If tempstring.IsNull Then
                    Throw New ArgumentOutOfRangeException("Alamat", "Alamat can't be NULL")
                Else
                    _alamat = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Sent next to the Umur parts but never used to compute them in this class.
        ''' </summary>
        Public Property Tgllahir() As SqlTypes.SqlDateTime
            Get
                Return _tgllahir
            End Get
            Set(ByVal Value As SqlTypes.SqlDateTime)

                Dim tempstring As SqlTypes.SqlDateTime = Value

                If tempstring.IsNull Then
                    Throw New ArgumentOutOfRangeException("Tgllahir", "Tgllahir can't be NULL")
                Else
                    _tgllahir = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Rejects Null. SmallInt limits each Umur part to -32768 through 32767, and a larger value
        ''' fails when converted to SqlInt16.
        ''' </summary>
        Public Property Umurtahun() As SqlTypes.SqlInt16
            Get
                Return _umurtahun
            End Get
            Set(ByVal Value As SqlTypes.SqlInt16)

                Dim tempstring As SqlTypes.SqlInt16 = Value

                If tempstring.IsNull Then
                    Throw New ArgumentOutOfRangeException("Umurtahun", "Umurtahun can't be NULL")
                Else
                    _umurtahun = Value
                End If
            End Set
        End Property

        Public Property Umurbulan() As SqlTypes.SqlInt16
            Get
                Return _umurbulan
            End Get
            Set(ByVal Value As SqlTypes.SqlInt16)

                Dim tempstring As SqlTypes.SqlInt16 = Value

                If tempstring.IsNull Then
                    Throw New ArgumentOutOfRangeException("Umurbulan", "Umurbulan can't be NULL")
                Else
                    _umurbulan = Value
                End If
            End Set
        End Property

        Public Property Umurhari() As SqlTypes.SqlInt16
            Get
                Return _umurhari
            End Get
            Set(ByVal Value As SqlTypes.SqlInt16)

                Dim tempstring As SqlTypes.SqlInt16 = Value

                If tempstring.IsNull Then
                    Throw New ArgumentOutOfRangeException("Umurhari", "Umurhari can't be NULL")
                Else
                    _umurhari = Value
                End If
            End Set
        End Property

        Public Property Kdseks() As SqlTypes.SqlString
            Get
                Return _kdseks
            End Get
            Set(ByVal Value As SqlTypes.SqlString)

                Dim tempstring As SqlTypes.SqlString = Value

                If tempstring.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kdseks", "Kdseks can't be NULL")
                Else
                    _kdseks = Value
                End If
            End Set
        End Property


        Public Property Dokter() As SqlTypes.SqlString
            Get
                Return _dokter
            End Get
            Set(ByVal Value As SqlTypes.SqlString)

                Dim tempstring As SqlTypes.SqlString = Value

                If tempstring.IsNull Then
                    Throw New ArgumentOutOfRangeException("Dokter", "Dokter can't be NULL")
                Else
                    _dokter = Value
                End If
            End Set
        End Property

        Public Property Dokterluar() As SqlTypes.SqlString
            Get
                Return _dokterluar
            End Get
            Set(ByVal Value As SqlTypes.SqlString)

                Dim tempstring As SqlTypes.SqlString = Value

                If tempstring.IsNull Then
                    Throw New ArgumentOutOfRangeException("Dokterluar", "Dokterluar can't be NULL")
                Else
                    _dokterluar = Value
                End If
            End Set
        End Property


        ''' <summary>
        ''' Set by SelectOne on every load. Insert and Update do not send it, and
        ''' Isterimapostingresepbebas reads the flag from the database rather than from this field.
        ''' </summary>
        Public Property Posting() As SqlTypes.SqlBoolean
            Get
                Return _posting
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                _posting = Value
            End Set
        End Property


        ''' <summary>
        ''' Reaches the database only through Update.
        ''' </summary>
        Public Property Batal() As SqlTypes.SqlBoolean
            Get
                Return _batal
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                _batal = Value
            End Set
        End Property


        ''' <summary>
        ''' Insert and Update send this caller-set value, while the three stamping methods overwrite
        ''' the column with GETDATE(). The field can therefore lag behind the stored value until
        ''' SelectOne runs again.
        ''' </summary>
        Public Property Lupdate1() As SqlTypes.SqlDateTime
            Get
                Return _lupdate1
            End Get
            Set(ByVal Value As SqlTypes.SqlDateTime)

                Dim tempstring As SqlTypes.SqlDateTime = Value

                If tempstring.IsNull Then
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

                Dim tempstring As SqlTypes.SqlString = Value

                If tempstring.IsNull Then
                    Throw New ArgumentOutOfRangeException("Updater", "Updater can't be NULL")
                Else
                    _updater = Value
                End If
            End Set
        End Property

        Public Property Tiperesep() As SqlTypes.SqlString
            Get
                Return _tiperesep
            End Get
            Set(ByVal Value As SqlTypes.SqlString)

                Dim tempstring As SqlTypes.SqlString = Value

                If tempstring.IsNull Then
                    Throw New ArgumentOutOfRangeException("Tiperesep", "Tiperesep can't be NULL")
                Else
                    _tiperesep = Value
                End If
            End Set
        End Property


        Public Property PPn() As SqlTypes.SqlBoolean
            Get
                Return _ppn
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                _ppn = Value
            End Set
        End Property

        ''' <summary>
        ''' Sent as Float. Null is rejected here, while the PPn flag setter accepts it.
        ''' </summary>
        Public Property FPPn() As SqlTypes.SqlDouble
            Get
                Return _fppn
            End Get
            Set(ByVal Value As SqlTypes.SqlDouble)

                Dim tempstring As SqlTypes.SqlDouble = Value

                If tempstring.IsNull Then
                    Throw New ArgumentOutOfRangeException("FPPn", "FPPn cant be NULL")
                Else
                    _fppn = Value
                End If
            End Set
        End Property


        ''' <summary>
        ''' Accepts Null and is sent with the nullable flag by Insert and Update.
        ''' </summary>
        Public Property Kdgudang() As SqlTypes.SqlString
            Get
                Return _kdgudang
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                _kdgudang = Value
            End Set
        End Property

        Public Property Tipepasien() As SqlTypes.SqlString
            Get
                Return _tipepasien
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                _tipepasien = Value
            End Set
        End Property

        ''' <summary>
        ''' Rejects Null, unlike Tipepasien and TipePenjualanResep.
        ''' </summary>
        Public Property JnJual() As SqlTypes.SqlString
            Get
                Return _jnjual
            End Get
            Set(ByVal Value As SqlTypes.SqlString)

                Dim tempstring As SqlTypes.SqlString = Value

                If tempstring.IsNull Then
                    Throw New ArgumentOutOfRangeException("JnJual", "JnJual can't be NULL")
                Else
                    _jnjual = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Kept only in memory; no command in this class reads or writes it.
        ''' </summary>
        Public Property Amount() As SqlTypes.SqlMoney
            Get
                Return _amount
            End Get
            Set(ByVal Value As SqlTypes.SqlMoney)
                _amount = Value
            End Set
        End Property

        ''' <summary>
        ''' Round-trips only through GetCoverageLimit and UpdateCoverageLimit.
        ''' </summary>
        Public Property CoverageLimit() As SqlTypes.SqlMoney
            Get
                Return _coveragelimit
            End Get
            Set(ByVal Value As SqlTypes.SqlMoney)
                _coveragelimit = Value
            End Set
        End Property

        Public Property ByrFm() As SqlTypes.SqlBoolean
            Get
                Return _byrfm
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                _byrfm = Value
            End Set
        End Property


        ''' <summary>
        ''' Rejects Null. Sent as VarChar(50) by Insert and Update.
        ''' </summary>
        Public Property Keterangan() As SqlTypes.SqlString
            Get
                Return _keterangan
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                Dim tempstring As SqlTypes.SqlString = Value
                If tempstring.IsNull Then
                    Throw New ArgumentOutOfRangeException("Keterangan", "Keterangan can't be NULL")
                Else
                    _keterangan = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Rejects Null. It is one of the four values UpdatePenjaminBayar sends.
        ''' </summary>
        Public Property KdInstansi() As SqlTypes.SqlString
            Get
                Return _kdinstansi
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                Dim tempstring As SqlTypes.SqlString = Value
                If tempstring.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdInstansi", "KdInstansi can't be NULL")
                Else
                    _kdinstansi = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Sent as VarChar(20) with the nullable flag, and the setter accepts Null.
        ''' </summary>
        Public Property TipePenjualanResep() As SqlTypes.SqlString
            Get
                Return _TipePenjualanResep
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                _TipePenjualanResep = Value
            End Set
        End Property

        ''' <summary>
        ''' Sent only by Insert, so no command in this class changes the stored value afterwards.
        ''' </summary>
        Public Property selesai() As SqlTypes.SqlBoolean
            Get
                Return _selesai
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                _selesai = Value
            End Set
        End Property

        ''' <summary>
        ''' Plain String with no check. Insert and Update send it with an inferred NVarChar type.
        ''' </summary>
        Public Property NoRM() As String
            Get
                Return _norm
            End Get
            Set(value As String)
                _norm = value
            End Set
        End Property

        ''' <summary>
        ''' The column is changed in the database only by the three stamping methods. This property
        ''' neither reads nor writes it.
        ''' </summary>
        Public Property KdStatus() As String
            Get
                Return _kdstatus
            End Get
            Set(value As String)
                _kdstatus = value
            End Set
        End Property

        ''' <summary>
        ''' Holds whatever the caller sets. UpdateProcessDateTime stamps the column without
        ''' refreshing this value.
        ''' </summary>
        Public Property ProcessDateTime() As DateTime
            Get
                Return _processDateTime
            End Get
            Set(value As DateTime)
                _processDateTime = value
            End Set
        End Property

        Public Property CompletedDateTime() As DateTime
            Get
                Return _completedDateTime
            End Get
            Set(value As DateTime)
                _completedDateTime = value
            End Set
        End Property

        ''' <summary>
        ''' Backed by _takeDateTime. UpdateTakenDateTime stamps the column, not this field.
        ''' </summary>
        Public Property TakenDateTime() As DateTime
            Get
                Return _takeDateTime
            End Get
            Set(value As DateTime)
                _takeDateTime = value
            End Set
        End Property
    End Class
End Namespace
