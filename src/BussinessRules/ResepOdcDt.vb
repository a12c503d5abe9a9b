Option Strict Off
Option Explicit On
Imports System.Data.SqlTypes
Imports DRAVANIX.Common

Namespace BussinessRules
    ''' <summary>
    ''' Data access for the line items of one prescription, one row per item. Each public method
    ''' opens the inherited connection, runs a single stored procedure and closes it again, so no
    ''' two calls share a transaction.
    ''' </summary>
    Public Class resepOdcDt
        Inherits BRInteractionBase

#Region "Members Variable"
        ''' <summary>
        ''' No field is initialised, so each starts as its SqlTypes Null. The setters that reject
        ''' Null cannot stop a field that was never assigned from reaching the procedure as a
        ''' database null.
        ''' </summary>
        Private _jenis As SqlBoolean
        ''' <summary>
        ''' Posting, Batal and Cito have setters with no Null check. Jenis, Jamin and Racikan refuse
        ''' Null through their setters, so those three can only reach a procedure as a database null
        ''' when they were never assigned.
        ''' </summary>
        private  _posting              As SqlBoolean
        private  _batal                As SqlBoolean
        private  _jamin                As SqlBoolean
        Private _racikan As SqlBoolean
        private  _cito              as SqlBoolean

        ''' <summary>
        ''' Each string field is sent as a fixed Char parameter: Kemas, KemasO and Kdlokasi with
        ''' size 5, KdUangR with 2, Aturan with 30, Qtysatuan with 6, and Satresep, Kdbarang,
        ''' Noresep, Updater and Satobat with 10. A longer value is cut to that size on the way out.
        ''' </summary>
        private  _kemas                As SqlString
        Private _kemasO As SqlString
        private _kduangr As SqlString
        Private _satresep As SqlString
        private  _aturan               As SqlString
        private  _kdlokasi             As SqlString
        private  _kdbarang             As SqlString
        private  _noresep              As SqlString
        private  _updater              As SqlString
        ''' <summary>
        ''' Qtysatuan is held as a string, not a number, and goes out as Char(6). The text 1234567
        ''' would therefore reach the procedure as 123456.
        ''' </summary>
        private  _qtysatuan            As SqlString
        private  _satobat              As SqlString

        ''' <summary>
        ''' Both dates travel as DateTime parameters with precision 23 and scale 3. SqlDateTime has
        ''' a narrower range than .NET DateTime and stores time in steps of about 3.33 milliseconds,
        ''' so a time can shift slightly when the caller builds the value.
        ''' </summary>
        private  _lupdate              As SqlDateTime
        private  _expired              as SqlDateTime
        ''' <summary>
        ''' Every SqlDouble field goes out as Float with size 8, which is the same 64-bit double the
        ''' struct holds. No narrowing happens between the field and the parameter.
        ''' </summary>
        Private _embalace As SqlDouble
        Private _embalaceO As SqlDouble
        Private _uangr As SqlDouble
        Private _qtykemasO As SqlDouble
        private  _hasil                As SqlDouble
        private  _qtyresep             As SqlDouble
        private  _tipe                 As SqlDouble
        private  _retur                As SqlDouble
        private  _selisih              As SqlDouble
        Private _hargajual As SqlDouble
        private  _qtyditagih           as SqlDouble
        private  _jumlah               As SqlDouble
        private _diskon                As SqlDouble
        private  _diskonpc             as sqlDouble

        ''' <summary>
        ''' Counter, together with Noresep, picks a single row in Update, UpdateIkutObat and Delete.
        ''' IkutObat is a GUID value written by Insert, Update and UpdateIkutObat.
        ''' </summary>
        Private _counter           As SqlGuid
        Private _ikutobat           As SqlGuid

        ''' <summary>
        ''' The four SqlMoney fields keep four decimal places. Any finer fraction is already gone
        ''' when the caller builds the SqlMoney, so the Money parameters lose nothing further.
        ''' </summary>
        Private _hpr               as SqlMoney
        private  _hargadsr          as sqlMoney
        Private _markup            as SqlMoney
        private  _coverage          as sqlMoney

#End Region

#Region "Methods"
        ''' <summary>
        ''' Leaves the connection string to the base class, so it must be set there before any
        ''' method runs.
        ''' </summary>
        Public Sub New()
        End Sub
        ''' <summary>
        ''' The string is handed to the base class, which owns _mainConnection.
        ''' </summary>
        Public Sub New(ByVal strConnectionString As String)
            ' Setting the base-class property is the only work this constructor does. The
            ' connection it feeds is the one every method below opens and closes.
            MyBase.ConnectionString = strConnectionString
        End Sub
        ''' <summary>
        ''' Sends every line field to spfm_resepOdcDT_Insert. Returns True only if the procedure ran
        ''' without an exception. Any failure is published and the function falls through to its
        ''' default, False, so callers must check the result.
        ''' </summary>
        Public Overrides Function Insert() As Boolean

            ' The command is created before Try so that Finally can always reach it to dispose it,
            ' even when adding a parameter throws.
            Dim cmd As New SqlClient.SqlCommand
            ' Insert sends no @guidcounter, so a Counter value set beforehand plays no part in
            ' creating the row. Update, UpdateIkutObat and Delete do use Counter as the row key.
            cmd.CommandText = "spfm_resepOdcDT_Insert"
            ' For a stored procedure call, CommandText holds only the procedure name. Values are
            ' passed as parameters, never spliced into SQL text.
            cmd.CommandType = CommandType.StoredProcedure
            ' The shared connection is attached here but not opened. Opening waits until every
            ' parameter is added, so the connection stays closed while the list is built.
            cmd.Connection = _mainConnection

            Try
                ' With CommandType.StoredProcedure, parameters bind by name, so their order here
                ' need not follow the procedure's declaration. Char parameters carry an explicit
                ' size, and a longer string is cut to that size when sent. For example, an
                ' 11-character number would arrive as 10 characters.
                cmd.Parameters.Add(New SqlClient.SqlParameter("@snoresep", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noresep))
                ' Every parameter uses the ten-argument SqlParameter constructor: name, type,
                ' size, direction, nullable flag, precision, scale, source column, row version and
                ' value. Source column and DataRowVersion.Proposed only matter when a DataAdapter
                ' fills parameters from a DataRow. With a direct ExecuteNonQuery, the value
                ' argument is what gets sent.
                cmd.Parameters.Add(New SqlClient.SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
                ' A Bit parameter takes the SqlBoolean as it is. True and False become 1 and 0,
                ' and a field never assigned, still Null, becomes a database null.
                cmd.Parameters.Add(New SqlClient.SqlParameter("@bjenis", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _jenis))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdbarang))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@ftipe", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _tipe))
                ' Qtysatuan goes as Char(6), the narrowest char parameter after KdUangR.
                cmd.Parameters.Add(New SqlClient.SqlParameter("@sqtysatuan", SqlDbType.Char, 6, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _qtysatuan))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@ssatobat", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _satobat))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@fqtyresep", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtyresep))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@ssatresep", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _satresep))
                ' Hasil, Hargajual, Selisih, Jumlah and both discount fields are passed exactly as
                ' set. No value here is derived from another on the client side.
                cmd.Parameters.Add(New SqlClient.SqlParameter("@fhasil", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _hasil))
                ' DiskonPc and Diskon are separate parameters. This class sends both as given and
                ' computes neither from the other.
                cmd.Parameters.Add(New SqlClient.SqlParameter("@fdiskonpc", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _diskonpc))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@fhargajual", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _hargajual))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@fselisih", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _selisih))
                ' This is the one parameter flagged nullable, matching the Expired setter, which
                ' also accepts Null. The flag is metadata only and does not by itself block or
                ' allow a null value.
                cmd.Parameters.Add(New SqlClient.SqlParameter("@daexpired", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, _expired))
                ' Aturan has the widest char parameter, at 30. A 35-character value would arrive
                ' as its first 30 characters.
                cmd.Parameters.Add(New SqlClient.SqlParameter("@saturan", SqlDbType.Char, 30, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _aturan))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@bracikan", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _racikan))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@bjamin", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _jamin))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@fembalace", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _embalace))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@fembalaceO", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _embalaceO))
                ' Kemas and KemasO both go as Char(5). Only KemasO has a matching quantity, sent
                ' as @fqtykemasO.
                cmd.Parameters.Add(New SqlClient.SqlParameter("@skemas", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kemas))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@fqtykemasO", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtykemasO))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@skemasO", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kemasO))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@fqtyditagih", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtyditagih))
                ' Lupdate comes from the caller. The class does not stamp the current time itself,
                ' so whatever the property holds is what the row receives.
                cmd.Parameters.Add(New SqlClient.SqlParameter("@dalupdate", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _lupdate))
                ' IkutObat has no Null check in its setter, so a line that follows no other item
                ' can be written with a database null here.
                cmd.Parameters.Add(New SqlClient.SqlParameter("@gikutobat", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _ikutobat))

                ' Money parameters are declared with precision 19 and scale 4, the full range and
                ' scale of SqlMoney, so no rounding happens on the client side.
                cmd.Parameters.Add(New SqlClient.SqlParameter("@curhpr", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hpr))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@curhargadsr", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargadsr))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@curmarkup", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _markup))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@curcoverage", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _coverage))



                cmd.Parameters.Add(New SqlClient.SqlParameter("@fjumlah", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _jumlah))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@fdiskon", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _diskon))

                ' KdUangR is cut to two characters. A three-character code would reach the
                ' procedure as its first two.
                cmd.Parameters.Add(New SqlClient.SqlParameter("@skduangr", SqlDbType.Char, 2, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kduangr))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@fuangr", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _uangr))
                ' Updater is taken from the property, not from the connection's login, and is sent
                ' as Char(10) in both Insert and Update.
                cmd.Parameters.Add(New SqlClient.SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))

                ' Cito's setter does not check for Null, so an unset flag goes as a database null
                ' even though this parameter is marked non-nullable.
                cmd.Parameters.Add(New SqlClient.SqlParameter("@bcito", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _cito))

                ' Open throws if the connection is already open, for example while another call on
                ' this instance is running. That error lands in the Catch, and the call returns
                ' False.
                _mainConnection.Open()
                ' ExecuteNonQuery returns the affected row count, and that count is discarded.
                ' True therefore means the procedure ran without error, not that a row was added.
                cmd.ExecuteNonQuery()
                ' Returning from inside Try still runs Finally, so the connection is closed before
                ' the caller sees True.
                Return True

            Catch ex As Exception
                ' The exception is published and not rethrown. With no Return on this path, the
                ' Boolean result is its default, False.
                ExceptionManager.Publish(ex)

            Finally
                ' Close is allowed on a connection that never opened, so this runs safely whether
                ' Open succeeded or not.
                _mainConnection.Close()
                ' Disposing the command releases its parameter list. The connection is only
                ' closed, not disposed, because every other method on this instance opens it
                ' again.
                cmd.Dispose()
            End Try

        End Function


        Public Overrides Function Update() As Boolean

            Dim cmd As New SqlClient.SqlCommand
            ' The procedure receives every field. A property left unset is sent as a database
            ' null, just as in Insert.
            cmd.CommandText = "spfm_resepOdcDT_Update"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = _mainConnection

            Try
                cmd.Parameters.Add(New SqlClient.SqlParameter("@snoresep", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noresep))
                ' Counter's setter accepts Null. A Null counter is sent as a database null, so
                ' which row is matched depends on the procedure.
                cmd.Parameters.Add(New SqlClient.SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@bjenis", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _jenis))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdbarang))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@ftipe", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _tipe))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@sqtysatuan", SqlDbType.Char, 6, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _qtysatuan))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@ssatobat", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _satobat))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@fqtyresep", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtyresep))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@ssatresep", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _satresep))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@fhasil", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _hasil))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@fdiskonpc", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _diskonpc))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@fhargajual", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _hargajual))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@fselisih", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _selisih))
                ' Expired may be Null here, unlike most other fields.
                cmd.Parameters.Add(New SqlClient.SqlParameter("@daexpired", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, _expired))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@saturan", SqlDbType.Char, 30, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _aturan))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@bracikan", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _racikan))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@bjamin", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _jamin))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@fembalace", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _embalace))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@fembalaceO", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _embalaceO))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@skemas", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kemas))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@fqtykemasO", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtykemasO))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@skemasO", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kemasO))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@fqtyditagih", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtyditagih))
                ' Lupdate keeps whatever value it last held. A caller wanting a new timestamp on
                ' this Update must set it again first.
                cmd.Parameters.Add(New SqlClient.SqlParameter("@dalupdate", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _lupdate))
                ' Update rewrites IkutObat along with everything else. UpdateIkutObat sends far
                ' fewer fields when only the link should change.
                cmd.Parameters.Add(New SqlClient.SqlParameter("@gikutobat", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _ikutobat))

                cmd.Parameters.Add(New SqlClient.SqlParameter("@curhpr", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hpr))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@curhargadsr", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _hargadsr))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@curmarkup", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _markup))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@curcoverage", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _coverage))

                cmd.Parameters.Add(New SqlClient.SqlParameter("@fjumlah", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _jumlah))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@fdiskon", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _diskon))

                cmd.Parameters.Add(New SqlClient.SqlParameter("@skduangr", SqlDbType.Char, 2, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kduangr))
                cmd.Parameters.Add(New SqlClient.SqlParameter("@fuangr", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _uangr))
                ' Updater is resent on every Update. A reused instance keeps the earlier user
                ' unless the property is set again.
                cmd.Parameters.Add(New SqlClient.SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))

                cmd.Parameters.Add(New SqlClient.SqlParameter("@bcito", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _cito))

                ' This follows the same Open, Execute and Close pattern as Insert. The connection
                ' is open only for the span of this one call.
                _mainConnection.Open()
                cmd.ExecuteNonQuery()
                ' Reaching this line means ExecuteNonQuery returned. The number of rows changed is
                ' not checked, so a counter that matches nothing still yields True.
                Return True

            Catch ex As Exception
                ' Publishing the exception and returning False keeps it from reaching the caller,
                ' which sees only the Boolean.
                ExceptionManager.Publish(ex)

            Finally
                ' Closing in Finally puts the connection back in the closed state, which the next
                ' method on this instance needs before it can call Open.
                _mainConnection.Close()
                cmd.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Sends only the prescription number, the row counter and IkutObat. All other properties
        ''' are ignored, so this relinks a line to another item without touching its quantities or
        ''' prices.
        ''' </summary>
        Public Function UpdateIkutObat() As Boolean

            ' The command setup matches the other write methods; only the procedure name and the
            ' parameter list differ.
            Dim cmd As New SqlClient.SqlCommand
            cmd.CommandText = "spfm_resepOdcDT_UpdateIkutObat"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = _mainConnection

            Try
                cmd.Parameters.Add(New SqlClient.SqlParameter("@snoresep", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noresep))
                ' Counter and Noresep together say which line gets the new IkutObat value. An
                ' unset Counter is sent as a database null.
                cmd.Parameters.Add(New SqlClient.SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))
                ' IkutObat may be Null, which lets this call clear the link as well as set it.
                cmd.Parameters.Add(New SqlClient.SqlParameter("@gikutobat", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _ikutobat))

                _mainConnection.Open()
                cmd.ExecuteNonQuery()
                ' As in every write method here, True only reports that no exception occurred.
                Return True

            Catch ex As Exception
                ExceptionManager.Publish(ex)

            Finally
                _mainConnection.Close()
                cmd.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Removes one line, picked by Noresep and Counter. No other property is read. Returns True
        ''' when the call completes and False after a published error, with no check of how many
        ''' rows went.
        ''' </summary>
        Public Overrides Function Delete() As Boolean

            Dim cmd As New SqlClient.SqlCommand
            cmd.CommandText = "spfm_resepOdcDT_Delete"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = _mainConnection

            Try
                cmd.Parameters.Add(New SqlClient.SqlParameter("@snoresep", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noresep))
                ' An unset Counter goes as a database null. How the procedure handles that decides
                ' which rows, if any, are removed.
                cmd.Parameters.Add(New SqlClient.SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))

                _mainConnection.Open()
                cmd.ExecuteNonQuery()
                Return True

            Catch ex As Exception
                ExceptionManager.Publish(ex)

            Finally
                _mainConnection.Close()
                cmd.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Removes every line of prescription Noresep in one procedure call, with no per-line key.
        ''' The result is True or False, as in the other write methods.
        ''' </summary>
        Public Function DeleteByNoResep() As Boolean

            Dim cmd As New SqlClient.SqlCommand
            cmd.CommandText = "spfm_resepOdcDT_DeleteByNoResep"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = _mainConnection

            Try
                ' An unset Noresep is sent as a database null here, because the field starts Null
                ' and only the setter guards it.
                cmd.Parameters.Add(New SqlClient.SqlParameter("@snoresep", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noresep))

                ' One call covers the whole prescription. There is no loop, and so no partial
                ' progress on the client side to undo when it fails.
                _mainConnection.Open()
                cmd.ExecuteNonQuery()
                Return True

            Catch ex As Exception
                ExceptionManager.Publish(ex)

            Finally
                _mainConnection.Close()
                cmd.Dispose()
            End Try

        End Function
        ''' <summary>
        ''' Lists the lines of prescription _noresep through spfm_ReturResepOdc_SelectResep for
        ''' return processing. Returns Nothing on any error, so callers must test for Nothing before
        ''' reading rows.
        ''' </summary>
        Public Function SelectForReturRsp() As DataTable

            Dim cmd As New SqlClient.SqlCommand
            cmd.CommandText = "spfm_ReturResepOdc_SelectResep"
            cmd.CommandType = CommandType.StoredProcedure

            ' All three select methods name their table fm_dtresepodc, so code that looks tables
            ' up by name treats their results alike.
            Dim temp As New DataTable("fm_dtresepodc")
            ' The adapter wraps this same command object as its select command. Setting the
            ' connection and parameters on cmd afterwards therefore still reaches the adapter.
            Dim adapter As New SqlClient.SqlDataAdapter(cmd)
            cmd.Connection = _mainConnection

            Try
                ' Noresep is the only input. An unset Noresep goes as a database null.
                cmd.Parameters.Add(New SqlClient.SqlParameter("@snoresep", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noresep))
                _mainConnection.Open()
                ' The connection is already open, so Fill leaves it open. Finally then closes it,
                ' along with the command and adapter.
                adapter.Fill(temp)
                ' A prescription with no matching lines gives an empty table, not Nothing. Nothing
                ' only signals an error.
                Return temp

            Catch ex As Exception
                ' The exception is published and not rethrown. With no Return on this path, the
                ' DataTable result is Nothing.
                ExceptionManager.Publish(ex)

            Finally
                ' Fill has already loaded every row into the table, so closing the connection here
                ' leaves the returned DataTable fully usable.
                _mainConnection.Close()
                cmd.Dispose()
                ' The adapter is disposed last. The DataTable it filled does not depend on it
                ' afterwards.
                adapter.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Sends no parameters, so this returns whatever the procedure yields without filtering. It
        ''' returns Nothing on error.
        ''' </summary>
        Public Overrides Function SelectAll() As DataTable

            Dim cmd As New SqlClient.SqlCommand
            cmd.CommandText = "spfm_resepOdcDT_SelectAll"
            cmd.CommandType = CommandType.StoredProcedure

            ' A new DataTable is built on each call, so rows from earlier calls are never mixed
            ' into the result.
            Dim temp As New DataTable("fm_dtresepodc")
            Dim adapter As New SqlClient.SqlDataAdapter(cmd)
            cmd.Connection = _mainConnection

            Try
                ' Open must succeed before Fill. If it fails, Fill never runs and the result is
                ' Nothing.
                _mainConnection.Open()
                ' The table starts with no columns, so Fill builds the schema from the result set
                ' as well as adding the rows.
                adapter.Fill(temp)
                Return temp

            Catch ex As Exception
                ExceptionManager.Publish(ex)

            Finally
                _mainConnection.Close()
                cmd.Dispose()
                adapter.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Lists the compounded-item rows for prescription _noresep through
        ''' spfm_ResepOdc_ddlRacikan. Like the other selects, it returns Nothing on error.
        ''' </summary>
        Public Function SelectddlResep() As DataTable

            Dim cmd As New SqlClient.SqlCommand
            cmd.CommandText = "spfm_ResepOdc_ddlRacikan"
            cmd.CommandType = CommandType.StoredProcedure

            Dim temp As New DataTable("fm_dtresepodc")
            Dim adapter As New SqlClient.SqlDataAdapter(cmd)
            cmd.Connection = _mainConnection

            Try
                ' Only Noresep is sent, so other property values do not affect the result.
                cmd.Parameters.Add(New SqlClient.SqlParameter("@snoresep", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noresep))
                _mainConnection.Open()
                ' As in the other selects, the columns come from whatever the procedure returns.
                ' Nothing in this class fixes the schema.
                adapter.Fill(temp)
                Return temp

            Catch ex As Exception
                ExceptionManager.Publish(ex)

            Finally
                _mainConnection.Close()
                cmd.Dispose()
                adapter.Dispose()
            End Try

        End Function

#End Region

#Region "Properties"
        ''' <summary>
        ''' This setter and the others that test IsNull reject a Null value with
        ''' ArgumentOutOfRangeException, and the field keeps its previous value.
        ''' </summary>
        Public Property Noresep() As SqlString
            Get
                ' The getter returns the stored struct, which stays Null until the setter has run
                ' once.
                Return _noresep
            End Get
            Set(ByVal Value As SqlString)
                ' IsNull is the only check. Length is not validated, so an over-long value is
                ' accepted here and cut to 10 characters when a method sends it.
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Noresep", "Noresep can't be NULL")
                Else
                    _noresep = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' No Null check, because Counter is the generated row key and may not be known before
        ''' Insert.
        ''' </summary>
        Public Property Counter() As SqlGuid
            Get
                ' Insert never fills this field, so after Insert it still holds whatever the
                ' caller set before.
                Return _counter
            End Get
            Set(ByVal Value As SqlGuid)

                _counter = Value

            End Set
        End Property

        ''' <summary>
        ''' No Null check, so a line can be unlinked by assigning Null.
        ''' </summary>
        Public Property IkutObat() As SqlGuid
            Get
                Return _ikutobat
            End Get
            Set(ByVal Value As SqlGuid)

                _ikutobat = Value

            End Set
        End Property

        ''' <summary>
        ''' The location code is stored as given and sent as Char(5) in Insert and Update.
        ''' </summary>
        Public Property Kdlokasi() As SqlString
            Get
                Return _kdlokasi
            End Get
            Set(ByVal Value As SqlString)
                ' A refused Null leaves the earlier location code in place, so a caller that
                ' catches the exception can keep using the instance.
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kdlokasi", "Kdlokasi can't be NULL")
                Else
                    _kdlokasi = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Jenis is sent only by Insert and Update, as a Bit.
        ''' </summary>
        Public Property Jenis() As SqlBoolean
            Get
                Return _jenis
            End Get
            Set(ByVal Value As SqlBoolean)
                ' SqlBoolean.Null is refused, but SqlBoolean.False is accepted. Only the Null
                ' state counts as missing.
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Jenis", "Jenis can't be NULL")
                Else
                    _jenis = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Kdbarang goes as Char(10) in Insert and Update. It plays no part in the select or delete
        ''' methods.
        ''' </summary>
        Public Property Kdbarang() As SqlString
            Get
                Return _kdbarang
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kdbarang", "Kdbarang can't be NULL")
                Else
                    _kdbarang = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Tipe travels as Float with size 8 in both write methods.
        ''' </summary>
        Public Property Tipe() As SqlDouble
            Get
                Return _tipe
            End Get
            Set(ByVal Value As SqlDouble)
                ' SqlDouble cannot hold NaN or infinity, so such doubles fail when the caller
                ' converts them, before this setter runs. Null is the only value left for this
                ' check to refuse.
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Tipe", "Tipe can't be NULL")
                Else
                    _tipe = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' The value is held as text. Any numeric handling of it happens outside this class.
        ''' </summary>
        Public Property Qtysatuan() As SqlString
            Get
                Return _qtysatuan
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Qtysatuan", "Qtysatuan can't be NULL")
                Else
                    _qtysatuan = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Satobat is sent as Char(10) in Insert and Update.
        ''' </summary>
        Public Property Satobat() As SqlString
            Get
                Return _satobat
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Satobat", "Satobat can't be NULL")
                Else
                    _satobat = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Qtyresep goes as a Float parameter in Insert and Update.
        ''' </summary>
        Public Property Qtyresep() As SqlDouble
            Get
                Return _qtyresep
            End Get
            Set(ByVal Value As SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Qtyresep", "Qtyresep can't be NULL")
                Else
                    _qtyresep = Value
                End If
            End Set
        End Property

        Public Property Satresep() As SqlString
            Get
                Return _satresep
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Satresep", "Satresep can't be NULL")
                Else
                    _satresep = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Hasil is stored exactly as given. There is no rounding and no check against the other
        ''' quantities.
        ''' </summary>
        Public Property Hasil() As SqlDouble
            Get
                Return _hasil
            End Get
            Set(ByVal Value As SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Hasil", "Hasil can't be NULL")
                Else
                    _hasil = Value
                End If
            End Set
        End Property

        Public Property DiskonPc() As SqlDouble
            Get
                Return _diskonpc
            End Get
            Set(ByVal Value As SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("DiskonPc", "DiskonPc can't be NULL")
                Else
                    _diskonpc = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Hargajual is a SqlDouble, while Hpr, HargaDsr, MarkUp and Coverage are SqlMoney. Prices
        ''' in this class therefore travel in two different SQL types.
        ''' </summary>
        Public Property Hargajual() As SqlDouble
            Get
                Return _hargajual
            End Get
            Set(ByVal Value As SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Hargajual", "Hargajual can't be NULL")
                Else
                    _hargajual = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Selisih is stored as given. A negative value passes, since IsNull is the only test.
        ''' </summary>
        Public Property Selisih() As SqlDouble
            Get
                Return _selisih
            End Get
            Set(ByVal Value As SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Selisih", "Selisih can't be NULL")
                Else
                    _selisih = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Assigning SqlDateTime.Null clears an expiry set earlier, ahead of the next Insert or
        ''' Update.
        ''' </summary>
        Public Property Expired() As SqlDateTime
            Get
                Return _expired
            End Get
            Set(ByVal Value As SqlDateTime)

                _expired = Value

            End Set
        End Property

        ''' <summary>
        ''' Any length is accepted here. Insert and Update send at most 30 characters of it.
        ''' </summary>
        Public Property Aturan() As SqlString
            Get
                Return _aturan
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Aturan", "Aturan can't be NULL")
                Else
                    _aturan = Value
                End If
            End Set
        End Property

        Public Property Racikan() As SqlBoolean
            Get
                Return _racikan
            End Get
            Set(ByVal Value As SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Racikan", "Racikan can't be NULL")
                Else
                    _racikan = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Accepts Null.
        ''' </summary>
        Public Property Retur() As SqlDouble
            Get
                Return _retur
            End Get
            Set(ByVal Value As SqlDouble)

                _retur = Value

            End Set
        End Property


        ''' <summary>
        ''' Jamin is written as a Bit by Insert and Update.
        ''' </summary>
        Public Property Jamin() As SqlBoolean
            Get
                Return _jamin
            End Get
            Set(ByVal Value As SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("jamin", "jamin can't be NULL")
                Else
                    _jamin = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Accepts Null.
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
        ''' Embalace and EmbalaceO are independent Float values. Setting one does not touch the
        ''' other.
        ''' </summary>
        Public Property Embalace() As SqlDouble
            Get
                Return _embalace
            End Get
            Set(ByVal Value As SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Embalace", "Embalace can't be NULL")
                Else
                    _embalace = Value
                End If
            End Set
        End Property

        Public Property EmbalaceO() As SqlDouble
            Get
                Return _embalaceO
            End Get
            Set(ByVal Value As SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("EmbalaceO", "EmbalaceO can't be NULL")
                Else
                    _embalaceO = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Accepts Null.
        ''' </summary>
        Public Property Batal() As SqlBoolean
            Get
                Return _batal
            End Get
            Set(ByVal Value As SqlBoolean)

                _batal = Value

            End Set
        End Property

        Public Property Kemas() As SqlString
            Get
                Return _kemas
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kemas", "Kemas can't be NULL")
                Else
                    _kemas = Value
                End If
            End Set
        End Property

        Public Property QtyKemasO() As SqlDouble
            Get
                Return _qtykemasO
            End Get
            Set(ByVal Value As SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("QtyKemasO", "QtyKemasO can't be NULL")
                Else
                    _qtykemasO = Value
                End If
            End Set
        End Property

        Public Property KemasO() As SqlString
            Get
                Return _kemasO
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KemasO", "KemasO can't be NULL")
                Else
                    _kemasO = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' QtyDitagih is sent as it is. It is not derived from Qtyresep or Hasil anywhere in this
        ''' class.
        ''' </summary>
        Public Property QtyDitagih() As SqlDouble
            Get
                Return _qtyditagih
            End Get
            Set(ByVal Value As SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("QtyDitagih", "QtyDitagih can't be NULL")
                Else
                    _qtyditagih = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Setting Lupdate is required in practice. The setter rejects Null, and an unset value
        ''' would be sent as a database null in both Insert and Update.
        ''' </summary>
        Public Property Lupdate() As SqlDateTime
            Get
                Return _lupdate
            End Get
            Set(ByVal Value As SqlDateTime)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Lupdate", "Lupdate can't be NULL")
                Else
                    _lupdate = Value
                End If
            End Set
        End Property


        ''' <summary>
        ''' The SqlMoney value goes to a Money parameter with precision 19 and scale 4. The money
        ''' setters follow the same Null rule as the other checked properties.
        ''' </summary>
        Public Property Hpr() As SqlMoney
            Get
                Return _hpr
            End Get
            Set(ByVal Value As SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Hpr", "Hpr can't be NULL")
                Else
                    _hpr = Value
                End If
            End Set
        End Property
        Public Property HargaDsr() As SqlMoney
            Get
                Return _hargadsr
            End Get
            Set(ByVal Value As SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("HargaDsr", "HargaDsr can't be NULL")
                Else
                    _hargadsr = Value
                End If
            End Set
        End Property

        Public Property MarkUp() As SqlMoney
            Get
                Return _markup
            End Get
            Set(ByVal Value As SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("MarkUp", "MarkUp can't be NULL")
                Else
                    _markup = Value
                End If
            End Set
        End Property
       
        Public Property Coverage() As SqlMoney
            Get
                Return _coverage
            End Get
            Set(ByVal Value As SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Coverage", "Coverage can't be NULL")
                Else
                    _coverage = Value
                End If
            End Set
        End Property

        Public Property Jumlah() As SqlDouble
            Get
                Return _jumlah
            End Get
            Set(ByVal Value As SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Jumlah", "Jumlah can't be NULL")
                Else
                    _jumlah = Value
                End If
            End Set
        End Property

        Public Property Diskon() As SqlDouble
            Get
                Return _diskon
            End Get
            Set(ByVal Value As SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Diskon", "Diskon can't be NULL")
                Else
                    _diskon = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Only two characters survive sending, so a code such as ABC reaches the procedure as AB.
        ''' </summary>
        Public Property KdUangR() As SqlString
            Get
                Return _kduangr
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdUangR", "KdUangR can't be NULL")
                Else
                    _kduangr = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' UangR travels as Float alongside KdUangR in both write methods.
        ''' </summary>
        Public Property UangR() As SqlDouble
            Get
                Return _uangr
            End Get
            Set(ByVal Value As SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("UangR", "UangR can't be NULL")
                Else
                    _uangr = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Updater has to be set before Insert or Update. Left unset, it goes as a database null.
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
        ''' <summary>
        ''' Cito is the only flag sent by Insert and Update whose setter takes Null.
        ''' </summary>
        Public Property Cito() As SqlBoolean
            Get
                Return _cito
            End Get
            Set(ByVal Value As SqlBoolean)

                _cito = Value

            End Set
        End Property

#End Region

    End Class
End Namespace
