' Wraps the spfm_PenerimaanHd stored procedures for one header record keyed by a 10-character
' Noterima, keeping every column value in a private SqlTypes field that callers fill through the
' properties. Insert, Update, UpdateSP and the narrower Update methods each build a fresh
' stored-procedure command from those fields, open the inherited _mainConnection, run it and close
' it in Finally. They return True on success and publish any exception instead of throwing it.
' SelectOne and SelectByCounter work the other way, copying the first result row back into the
' same fields, so a load followed by a write sends the loaded values unless properties change them
' in between. NewTransactionNumber reads the current maximum to build the next Noterima, and
' UpdateKeterangan alone uses its own connection and a transaction, so its optional history write
' commits or rolls back together with the update.
Imports DRAVANIX.Common

Namespace BussinessRules
	''' <summary>
	''' Besides the header columns, the class holds one detail line's values (the fields ending in
	''' dt plus the unit and description fields), which SelectByCounter fills; _diskonpc is shared
	''' by both uses, so loading a line changes what the header writes send.
	''' </summary>
	Public Class PenerimaanHD
		Inherits BRInteractionBase

		''' <summary>
		''' Bit flags; unlike most other properties, their setters accept Null, and each flag is
		''' sent as a Bit(1) parameter, with _posting sent only by Insert and UpdateSP.
		''' </summary>
		Private _posting As SqlTypes.SqlBoolean
		Private _bayar As SqlTypes.SqlBoolean
		Private _validasi As SqlTypes.SqlBoolean
		Private _ppn As SqlTypes.SqlBoolean
		Private _notaretur As SqlTypes.SqlBoolean

		''' <summary>
		''' Character columns; the commands declare most of them as Char(10), Nokirim and NoFPajak
		''' as Char(20) and JnBayar as Char(5), and SqlParameter truncates longer input values to
		''' the declared size.
		''' </summary>
		Private _kdgudang As SqlTypes.SqlString
		Private _kdlokasi As SqlTypes.SqlString
		Private _lupdate2 As SqlTypes.SqlString
		Private _nokirim As SqlTypes.SqlString
		Private _nofpajak As SqlTypes.SqlString
		''' <summary>
		''' Kept as text, not a date: it travels as Char(10) and SelectOne reads it with CStr, so
		''' any date formatting happens before the value is set.
		''' </summary>
		Private _tglfpajak As SqlTypes.SqlString
		Private _kdsupplier As SqlTypes.SqlString
		Private _noterima As SqlTypes.SqlString
		Private _nobatchdt As SqlTypes.SqlString
		Private _penerima As SqlTypes.SqlString
		Private _jnbayar As SqlTypes.SqlString
		Private _updater As SqlTypes.SqlString
		Private _nmdesc1 As SqlTypes.SqlString
		Private _kdbarangdt As SqlTypes.SqlString
		Private _satuankc As SqlTypes.SqlString
		Private _satuanbs As SqlTypes.SqlString
		Private _satuandt As SqlTypes.SqlString

		''' <summary>
		''' Sent as DateTime parameters with precision 23 and scale 3; SelectOne fills them through
		''' CDate, whose Date result converts implicitly to SqlDateTime.
		''' </summary>
		Private _tgterima As SqlTypes.SqlDateTime
		Private _tgjttempo As SqlTypes.SqlDateTime
		Private _lupdate1 As SqlTypes.SqlDateTime

		Private _meterai As SqlTypes.SqlDouble
		Private _diskonpc As SqlTypes.SqlDouble
		Private _diskonpc2 As SqlTypes.SqlDouble
		Private _qtydt As SqlTypes.SqlDouble
		Private _faktordt As SqlTypes.SqlDouble
		Private _fppn As SqlTypes.SqlDouble

		''' <summary>
		''' Most of these go out as Money with precision 19 and scale 4, and SelectOne fills them
		''' through CDec, whose Decimal converts implicitly to SqlMoney.
		''' </summary>
		Private _diskonrp As SqlTypes.SqlMoney
		Private _hargadt As SqlTypes.SqlMoney
		Private _transaksi As SqlTypes.SqlMoney
		Private _diskontotal As SqlTypes.SqlMoney
		Private _total As SqlTypes.SqlMoney
		Private _trnsdiskon As SqlTypes.SqlMoney
		Private _trnsppn As SqlTypes.SqlMoney
		Private _tbm As SqlTypes.SqlMoney
		Private _tsm As SqlTypes.SqlMoney
		Private _catatan As SqlTypes.SqlString
		''' <summary>
		''' Together with _noterima this picks the detail line in SelectByCounter, and after each
		''' successful call it holds the Guid of the line just read, which lets repeated NextRecord
		''' or PreviousRecord calls step along the lines.
		''' </summary>
		Private _counterdt As SqlTypes.SqlGuid
		Private _nopesan As SqlTypes.SqlString
		Private _expireddt As SqlTypes.SqlString
		Private _matauang As SqlTypes.SqlString
		Private _ongkos As SqlTypes.SqlMoney
		Private _uangmuka As SqlTypes.SqlMoney
		Private _kurs As SqlTypes.SqlMoney
        ''' <summary>
        ''' A plain Date rather than a SqlTypes value, so it can never be Null; until it is set or
        ''' loaded from tglfakturSupplier it holds Date's default value, and that is what Insert and
        ''' Update send.
        ''' </summary>
        Private _tglfaktur As Date

		Public Sub New()

		End Sub
		''' <summary>
		''' Passes the string to the inherited ConnectionString property; UpdateKeterangan does not
		''' use it, because it builds its own connection from HisConfiguration.
		''' </summary>
		Public Sub New(ByVal strConnectionString As String)
			Me.ConnectionString = strConnectionString
		End Sub

		Public Overrides Function Insert() As Boolean
			Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
			cmdToExecute.CommandText = "spfm_PenerimaanHd_Insert"

			cmdToExecute.CommandType = CommandType.StoredProcedure
			' The connection is assigned here but opened only after all parameters are built, so
			' an error while adding parameters still reaches Finally, where Close on an unopened
			' SqlConnection does nothing.
			cmdToExecute.Connection = _mainConnection

			Try
				' insert parameters
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@snoterima", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noterima))
				' The key parameter just above is Char(10), matching the ten-character numbers
				' that NewTransactionNumber builds; this one is Char(20).
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@snokirim", SqlDbType.Char, 20, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nokirim))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@skdsupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdsupplier))
				' A Null SqlDateTime field is sent as database NULL, because SqlParameter maps a
				' Null SqlTypes value to DBNull.
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@datgterima", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tgterima))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@datgjttempo", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tgjttempo))
				' The only Unicode parameter; @scatatan is NVarChar(50), so notes longer than 50
				' characters are truncated.
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@scatatan", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _catatan))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@spenerima", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _penerima))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@skdgudang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@skdlokasi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@fdiskonpc", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _diskonpc))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@curdiskonrp", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _diskonrp))
				' @bppn comes from _ppn, which may be Null because the Ppn setter does not reject
				' it.
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@bppn", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _ppn))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@fppn", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _fppn))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@ongkos", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _ongkos))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@uangmuka", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _uangmuka))
				' @bposting is sent here and by UpdateSP, but Update leaves it out.
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@bposting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _posting))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@bbayar", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _bayar))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@bvalidasi", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _validasi))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@fmeterai", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _meterai))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _lupdate1))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@snofpajak", SqlDbType.Char, 20, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nofpajak))
				' Sent as Char(10) text straight from _tglfpajak, with no date conversion.
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@stglfpajak", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _tglfpajak))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sjnbayar", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _jnbayar))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@bnotaretur", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _notaretur))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@matauang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _matauang))
				' _kurs may be Null because the Kurs setter accepts Null, and it then goes out as
				' database NULL.
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@kurs", SqlDbType.Money, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kurs))
				' Added by name and value, so SqlClient infers the DateTime type from the Date
				' field instead of using the explicit type and size that every other parameter
				' here declares.
				cmdToExecute.Parameters.Add("@tglfakturSupplier", _tglfaktur)

				' execute query
				_mainConnection.Open()
				' The affected-row count is discarded, so True means only that the procedure ran
				' without raising an error, not that a row was written.
				cmdToExecute.ExecuteNonQuery()
				Return True
			Catch ex As Exception
				' After publishing, control leaves the Try without a Return, and the Boolean
				' function gives False.
				ExceptionManager.Publish(ex)
			Finally
				' Runs on success and on failure alike, so the shared _mainConnection is closed
				' before any other method opens it again.
				_mainConnection.Close()
				cmdToExecute.Dispose()
			End Try
		End Function

		Public Overrides Function Update() As Boolean
			Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
			cmdToExecute.CommandText = "spfm_PenerimaanHd_Update"

			cmdToExecute.CommandType = CommandType.StoredProcedure
			cmdToExecute.Connection = _mainConnection

			Try
				' insert parameters
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@snoterima", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noterima))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@snokirim", SqlDbType.Char, 20, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nokirim))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@skdsupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdsupplier))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@datgterima", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tgterima))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@datgjttempo", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tgjttempo))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@scatatan", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _catatan))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@spenerima", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _penerima))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@skdgudang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@skdlokasi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@fdiskonpc", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _diskonpc))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@curdiskonrp", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _diskonrp))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@bppn", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _ppn))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@fppn", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _fppn))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@ongkos", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _ongkos))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@uangmuka", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _uangmuka))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@bbayar", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _bayar))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@bvalidasi", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _validasi))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@fmeterai", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _meterai))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _lupdate1))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@snofpajak", SqlDbType.Char, 20, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nofpajak))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@stglfpajak", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _tglfpajak))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sjnbayar", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _jnbayar))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@bnotaretur", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _notaretur))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@matauang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _matauang))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@kurs", SqlDbType.Money, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kurs))
				cmdToExecute.Parameters.Add("@tglfakturSupplier", _tglfaktur)
				' execute query
				_mainConnection.Open()
				' As in Insert, True here means only that no error was raised, whatever the number
				' of rows changed.
				cmdToExecute.ExecuteNonQuery()
				Return True
			Catch ex As Exception
				ExceptionManager.Publish(ex)
			Finally
				_mainConnection.Close()
				cmdToExecute.Dispose()
			End Try
		End Function

		Public Function UpdateSP() As Boolean
			Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
			cmdToExecute.CommandText = "spfm_PenerimaanHd_UpdateSP"

			cmdToExecute.CommandType = CommandType.StoredProcedure
			cmdToExecute.Connection = _mainConnection

			Try
				' insert parameters
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@snoterima", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noterima))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@snokirim", SqlDbType.Char, 20, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nokirim))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@skdsupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdsupplier))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@datgterima", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tgterima))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@datgjttempo", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tgjttempo))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@scatatan", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _catatan))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@spenerima", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _penerima))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@skdgudang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@skdlokasi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@fdiskonpc", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _diskonpc))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@curdiskonrp", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _diskonrp))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@bppn", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _ppn))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@fppn", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _fppn))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@ongkos", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _ongkos))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@uangmuka", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _uangmuka))
				' The parameter that Update leaves out; this method is the one that passes Posting
				' on an existing row.
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@bposting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _posting))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@bbayar", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _bayar))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@bvalidasi", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _validasi))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@fmeterai", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _meterai))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _lupdate1))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@snofpajak", SqlDbType.Char, 20, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nofpajak))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@stglfpajak", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _tglfpajak))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sjnbayar", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _jnbayar))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@bnotaretur", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _notaretur))

				' execute query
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
		''' Rewrites the descriptive header fields and, when the ubahhis setting is "1", also runs
		''' spfm_PenerimaanHD_UpdateHistory, both inside one transaction so that neither change
		''' stays without the other. It returns True after the commit; any error during execution
		''' rolls back, is published and yields False.
		''' </summary>
		Public Function UpdateKeterangan() As Boolean

			' A separate SqlConnection built from HisConfiguration.ConnectionString rather than
			' _mainConnection, so the string given to the constructor plays no part in this
			' method.
			Dim SqlConnection = New SqlClient.SqlConnection(HisConfiguration.ConnectionString)
			Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
			' The history command shares the connection and, further down, the transaction; it
			' receives only the key, the receipt date and Lupdate1.
			Dim cmdHistory As SqlClient.SqlCommand = New SqlClient.SqlCommand

			cmdToExecute.CommandText = "spfm_PenerimaanHd_UpdateKeterangan"
			cmdToExecute.CommandType = CommandType.StoredProcedure
			cmdToExecute.Connection = SqlConnection

			' insert parameters
			cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@snoterima", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noterima))
			' Kdsupplier, Kdgudang, Kdlokasi and the amount fields are not sent by this command,
			' and @bnotaretur is the only flag it passes.
			cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@snokirim", SqlDbType.Char, 20, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nokirim))
			cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@datgterima", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tgterima))
			cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@datgjttempo", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tgjttempo))
			cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@scatatan", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _catatan))
			cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@spenerima", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _penerima))
			cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _lupdate1))
			cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))
			cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@snofpajak", SqlDbType.Char, 20, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nofpajak))
			cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@stglfpajak", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _tglfpajak))
			cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sjnbayar", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _jnbayar))
			cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@bnotaretur", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _notaretur))

			cmdHistory.CommandText = "spfm_PenerimaanHD_UpdateHistory"
			cmdHistory.CommandType = CommandType.StoredProcedure
			cmdHistory.Connection = SqlConnection
			cmdHistory.Parameters.Add(New SqlClient.SqlParameter("@snoterima", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noterima))
			cmdHistory.Parameters.Add(New SqlClient.SqlParameter("@datgterima", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tgterima))
			cmdHistory.Parameters.Add(New SqlClient.SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _lupdate1))

			' Opened before the Try, so a failure to connect or to begin the transaction goes
			' straight to the caller instead of being published, and the Finally below does not
			' run for it.
			SqlConnection.Open()

			' execute query
			Dim SqlTran As SqlClient.SqlTransaction
			' A local transaction on the new connection; it has to exist before either command
			' executes.
			SqlTran = SqlConnection.BeginTransaction

			cmdToExecute.Transaction = SqlTran
			' SqlClient refuses to run a command on a connection with a pending local transaction
			' unless that command's Transaction is set, so both commands are enlisted here.
			cmdHistory.Transaction = SqlTran

			Try

				' The main update always runs first; if it throws, the history command is never
				' reached.
				cmdToExecute.ExecuteNonQuery()
				' The setting is read on every call inside the Try, so an error while reading it
				' is handled like any other and rolls back the update that has already run.
				If Methods.GetSettingParameter("ubahhis", HisConfiguration.AppId) = "1" Then
					cmdHistory.ExecuteNonQuery()
				End If

				' Reached only when every statement that ran succeeded, which makes the update and
				' the optional history write durable together.
				SqlTran.Commit()
				Return True

			Catch ex As Exception
				' Undoes the main update, and the history write if it ran, before the exception is
				' published.
				SqlTran.Rollback()
				ExceptionManager.Publish(ex)
			Finally
				' Disposal and Close run on both paths, and the transaction is disposed after its
				' connection has been closed.
				cmdToExecute.Dispose()
				cmdHistory.Dispose()
				SqlConnection.Close()
				SqlTran.Dispose()
				SqlTran = Nothing

			End Try
		End Function

		''' <summary>
		''' Writes only the amount and tax fields (Diskonpc, Diskonrp, Ppn, Fppn, Meterai, ongkos,
		''' uangmuka) for the row keyed by Noterima. Because _diskonpc is also loaded by
		''' SelectByCounter, the value sent is whichever was set or loaded last.
		''' </summary>
		Public Function UpdateFromTF() As Boolean
			Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
			cmdToExecute.CommandText = "spfm_PenerimaanHd_UpdateFromTF"

			cmdToExecute.CommandType = CommandType.StoredProcedure
			cmdToExecute.Connection = _mainConnection

			Try
				' insert parameters

				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@snoterima", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noterima))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@fdiskonpc", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _diskonpc))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@curdiskonrp", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _diskonrp))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@bppn", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _ppn))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@fppn", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _fppn))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@fmeterai", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _meterai))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@ongkos", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _ongkos))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@uangmuka", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _uangmuka))

				' execute query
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
		''' Sends only Noterima and Nokirim, so the delivery number is the only value passed for the
		''' row; returns True on success and False after a published error.
		''' </summary>
		Public Function UpdateFaktur() As Boolean
			Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
			cmdToExecute.CommandText = "spfm_PenerimaanHd_UpdateFaktur"

			cmdToExecute.CommandType = CommandType.StoredProcedure
			cmdToExecute.Connection = _mainConnection

			Try
				' insert parameters

				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@snoterima", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noterima))
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@snokirim", SqlDbType.Char, 20, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nokirim))

				' execute query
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
		''' Only Noterima is sent, so the key must be set first; True comes back even when no row
		''' matched, since the row count is not read.
		''' </summary>
		Public Overrides Function Delete() As Boolean
			Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
			cmdToExecute.CommandText = "spfm_PenerimaanHd_Delete"

			cmdToExecute.CommandType = CommandType.StoredProcedure
			cmdToExecute.Connection = _mainConnection

			Try
				' insert parameters
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@snoterima", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noterima))

				' execute query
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
		''' Fills a table named fm_hdterima from spfm_PenerimaanHd_SelectAll with no parameters;
		''' after a published error the function returns Nothing.
		''' </summary>
		Public Overrides Function SelectAll() As DataTable
			Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
			cmdToExecute.CommandText = "spfm_PenerimaanHd_SelectAll"
			cmdToExecute.CommandType = CommandType.StoredProcedure
			Dim toReturn As DataTable = New DataTable("fm_hdterima")
			' The adapter keeps a reference to this same command object, so assigning the
			' connection afterwards still takes effect when Fill runs.
			Dim adapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(cmdToExecute)
			cmdToExecute.Connection = _mainConnection
			Try
				' Opened explicitly; Fill leaves an already open connection open, so the Close in
				' Finally is what releases it.
				_mainConnection.Open()
				adapter.Fill(toReturn)
				Return toReturn
			Catch ex As Exception
				ExceptionManager.Publish(ex)
			Finally
				_mainConnection.Close()
				cmdToExecute.Dispose()
				adapter.Dispose()
			End Try
		End Function

		''' <summary>
		''' Loads the row of the current Noterima into the fields. Returns the table, empty when no
		''' row matches, or Nothing when an error was published.
		''' </summary>
		Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
			' ExecuteTable comes from the base class and receives only @snoterima, so Noterima
			' must be set before the call.
			Dim table As DataTable = ExecuteTable("spfm_PenerimaanHd_SelectOne", New SqlClient.SqlParameter("@snoterima", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noterima))
			If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
				With table.Rows(0)
					' Each column is copied only when it is not DBNull, so a NULL column leaves
					' the field with whatever value it held before, even one from an earlier
					' record.
					If Not IsDBNull(.Item("noterima")) Then _noterima = CStr(.Item("noterima"))
					If Not IsDBNull(.Item("nokirim")) Then _nokirim = CStr(.Item("nokirim"))
					If Not IsDBNull(.Item("kdsupplier")) Then _kdsupplier = CStr(.Item("kdsupplier"))
					' CDate yields a Date, which converts implicitly to the SqlDateTime field.
					If Not IsDBNull(.Item("tgterima")) Then _tgterima = CDate(.Item("tgterima"))
					If Not IsDBNull(.Item("tgjttempo")) Then _tgjttempo = CDate(.Item("tgjttempo"))
					If Not IsDBNull(.Item("catatan")) Then _catatan = CStr(.Item("catatan"))
					If Not IsDBNull(.Item("penerima")) Then _penerima = CStr(.Item("penerima"))
					If Not IsDBNull(.Item("kdgudang")) Then _kdgudang = CStr(.Item("kdgudang"))
					If Not IsDBNull(.Item("kdlokasi")) Then _kdlokasi = CStr(.Item("kdlokasi"))
					If Not IsDBNull(.Item("diskonpc")) Then _diskonpc = CDbl(.Item("diskonpc"))
					' CDec yields a Decimal, which converts implicitly to the SqlMoney field.
					If Not IsDBNull(.Item("diskonrp")) Then _diskonrp = CDec(.Item("diskonrp"))
					If Not IsDBNull(.Item("ppn")) Then _ppn = CBool(.Item("ppn"))
					If Not IsDBNull(.Item("fppn")) Then _fppn = CDbl(.Item("fppn"))
					If Not IsDBNull(.Item("ongkos")) Then _ongkos = CDec(.Item("ongkos"))
					If Not IsDBNull(.Item("uangmuka")) Then _uangmuka = CDec(.Item("uangmuka"))
					If Not IsDBNull(.Item("posting")) Then _posting = CBool(.Item("posting"))
					If Not IsDBNull(.Item("bayar")) Then _bayar = CBool(.Item("bayar"))
					If Not IsDBNull(.Item("validasi")) Then _validasi = CBool(.Item("validasi"))
					If Not IsDBNull(.Item("meterai")) Then _meterai = CDbl(.Item("meterai"))
					If Not IsDBNull(.Item("lupdate1")) Then _lupdate1 = CDate(.Item("lupdate1"))
					If Not IsDBNull(.Item("updater")) Then _updater = CStr(.Item("updater"))
					If Not IsDBNull(.Item("nofpajak")) Then _nofpajak = CStr(.Item("nofpajak"))
					If Not IsDBNull(.Item("tglfpajak")) Then _tglfpajak = CStr(.Item("tglfpajak"))
					If Not IsDBNull(.Item("jnbayar")) Then _jnbayar = CStr(.Item("jnbayar"))
					If Not IsDBNull(.Item("notaretur")) Then _notaretur = CBool(.Item("notaretur"))
					If Not IsDBNull(.Item("matauang")) Then _matauang = CStr(.Item("matauang"))
					If Not IsDBNull(.Item("kurs")) Then _kurs = CDec(.Item("kurs"))
					' The tglfakturSupplier column fills _tglfaktur, the value Insert and Update
					' send under the same parameter name.
					If Not IsDBNull(.Item("tglfakturSupplier")) Then _tglfaktur = CDate(.Item("tglfakturSupplier"))
				End With
			End If
			' NoPesan, the detail-line fields and the total fields are not touched by this load.
			Return table
		End Function

		''' <summary>
		''' Looks up rows by _nopesan through spfm_Terima_SelectOne_ByNoPO and returns them in a
		''' table named fm_hdterima without copying anything into the fields; after a published
		''' error it returns Nothing.
		''' </summary>
		Public Function SelectByNoPO() As DataTable
			Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
            Dim strCmdText As String = "spfm_Terima_SelectOne_ByNoPO"

			cmdToExecute.CommandText = strCmdText
			cmdToExecute.CommandType = CommandType.StoredProcedure
			Dim toReturn As DataTable = New DataTable("fm_hdterima")
			Dim adapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(cmdToExecute)
			cmdToExecute.Connection = _mainConnection

			Try
				' The parameter is added inside the Try, so even a failure at this step is
				' published and ends in Nothing.
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sNoPesan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nopesan))

				_mainConnection.Open()
				adapter.Fill(toReturn)
				Return toReturn
			Catch ex As Exception
				ExceptionManager.Publish(ex)
			Finally
				_mainConnection.Close()
				cmdToExecute.Dispose()
				adapter.Dispose()
			End Try
		End Function

		''' <summary>
		''' Reads the posting flag for the number passed in, not for the Noterima field, so it
		''' leaves this object's fields untouched. It returns False when no row comes back, and also
		''' after a published error, because the Try then ends without a Return and the Boolean
		''' default applies.
		''' </summary>
		Public Function IsTerimaPosting(ByVal noterima As String) As Boolean
			Dim toReturn As Boolean = False
			Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
			cmdToExecute.CommandText = "isPostingPenerimaanBarang"
			cmdToExecute.CommandType = CommandType.StoredProcedure
			Dim dtb As DataTable = New DataTable("fm_hdterima")
			Dim adapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(cmdToExecute)
			cmdToExecute.Connection = _mainConnection

			Try
				cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@noterima", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, noterima))

				_mainConnection.Open()
				adapter.Fill(dtb)
				If dtb.Rows.Count > 0 Then
					' Only the first row's posting column is read; a DBNull there makes CType
					' throw, which is published and gives False.
					toReturn = CType(dtb.Rows(0)("posting"), Boolean)
				End If

				Return toReturn
			Catch ex As Exception
				ExceptionManager.Publish(ex)
			Finally
				_mainConnection.Close()
				cmdToExecute.Dispose()
				adapter.Dispose()
			End Try
		End Function

        ''' <summary>
        ''' The next receipt number for tglTrans, the same as NewTransactionNumber.
        ''' </summary>
        Public Function GenerateNoPenerimaan(ByVal tglTrans As Date) As SqlTypes.SqlString
            Return NewTransactionNumber(tglTrans)
        End Function

        ''' <summary>
        ''' A line of receipt Noterima: CurrentRecord reads line Counterdt, NextRecord and
        ''' PreviousRecord the neighbouring line. The first row fills Counterdt, Kdbarangdt,
        ''' Nmdesc1, the units, Faktordt, Qtydt, Hargadt, the line's discounts (Diskonpc,
        ''' Diskonpc2), Expireddt and NoBatchdt.
        ''' </summary>
        Public Function SelectByCounter(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
            ' The procedure is chosen from recStatus: NextRecord and PreviousRecord pick the
            ' neighbour procedures, and any other value picks the exact lookup. Both parameters
            ' are built from a name and a value, so their types are inferred from _noterima and
            ' _counterdt, and Null fields go out as database NULL.
            Dim table As DataTable = ExecuteTable(If(recStatus = DRAVANIXRecStatus.NextRecord, "spfm_PenerimaanHd_SelectNextByCounter", If(recStatus = DRAVANIXRecStatus.PreviousRecord, "spfm_PenerimaanHd_SelectPrevByCounter", "spfm_PenerimaanHd_SelectByCounter")), _
                New SqlClient.SqlParameter("@snoterima", _noterima), New SqlClient.SqlParameter("@guidcounterdt", _counterdt))
            If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                With table.Rows(0)
                    ' Updated only when the column is not DBNull, which keeps the current Guid as
                    ' the starting point for the next Next or Previous call.
                    If Not IsDBNull(.Item("counterdt")) Then _counterdt = New SqlTypes.SqlGuid(CType(.Item("counterdt"), Guid))
                    ' Unlike SelectOne, these assignments run for every column whatever its value,
                    ' with ProcessNull deciding what a DBNull becomes, so no value from an earlier
                    ' line survives a successful load.
                    _kdbarangdt = ProcessNull.GetString(.Item("kdbarangdt"))
                    _nmdesc1 = ProcessNull.GetString(.Item("nmdesc1"))
                    _satuankc = ProcessNull.GetString(.Item("satuankc"))
                    _satuanbs = ProcessNull.GetString(.Item("satuanbs"))
                    _satuandt = ProcessNull.GetString(.Item("satuandt"))
                    _faktordt = ProcessNull.GetDouble(.Item("faktordt"))
                    _qtydt = ProcessNull.GetDouble(.Item("qtydt"))
                    _hargadt = ProcessNull.GetDecimal(.Item("hargadt"))
                    ' Overwrites the same _diskonpc that Insert, Update, UpdateSP and UpdateFromTF
                    ' send as the header's @fdiskonpc.
                    _diskonpc = ProcessNull.GetDouble(.Item("diskonpc"))
                    _diskonpc2 = ProcessNull.GetDouble(.Item("diskonpc2"))
                    _expireddt = ProcessNull.GetString(.Item("expireddt"))
                    _nobatchdt = ProcessNull.GetString(.Item("nobatchdt"))
                End With
            End If
            ' When no row is found the table comes back empty and every field, _counterdt
            ' included, keeps its old value.
            Return table
        End Function

		''' <summary>
		''' Builds the next Noterima for tglTrans from the maximum that
		''' spfm_PenerimaanHd_GetMaxNoTerima returns: "TR", the two-digit year of tglTrans, then a
		''' six-digit sequence one above the last six characters of that maximum. Each read runs the
		''' query again and nothing is stored. When no row comes back or an error is published, the
		''' Get ends without a Return and yields SqlString's default value.
		''' </summary>
		Public ReadOnly Property NewTransactionNumber(ByVal tglTrans As Date) As SqlTypes.SqlString
			Get
                Dim strMaxNumber As String
                Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
                Dim maxNumber As String
                Dim sb As New System.Text.StringBuilder()

                cmdToExecute.CommandText = "spfm_PenerimaanHd_GetMaxNoTerima"
                cmdToExecute.CommandType = CommandType.StoredProcedure

                Dim dtb As DataTable = New DataTable("fm_hdterima")
                Dim adapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(cmdToExecute)
                cmdToExecute.Connection = _mainConnection

                Try
                    cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@datgltrans", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, tglTrans))

                    _mainConnection.Open()
                    adapter.Fill(dtb)
                    ' With no row at all, control skips to Finally and then falls out of the Get.
                    If dtb.Rows.Count > 0 Then

                        ' Converting a DBNull here throws, and that case is published like any
                        ' other error.
                        maxNumber = CType(dtb.Rows(0)("noTerimaMax"), String)
                        ' A blank or all-space maximum starts a new sequence; otherwise the last
                        ' six characters after trimming are parsed as the previous sequence
                        ' number.
                        If Len(Trim(maxNumber)) > 0 Then
                            ' For example, a maximum ending in "000123" gives 124, which "0#####"
                            ' formats as "000124", so the result is "TR", the year's two digits
                            ' and "000124": ten characters, matching the Char(10) key. A
                            ' non-numeric tail makes CInt throw, and at 999999 the next value has
                            ' seven digits, making the number eleven characters long.
                            strMaxNumber = "TR" & Format(tglTrans, "yy") & Format((CInt(Right(maxNumber.Trim, 6)) + 1), "0#####")
                        Else
                            ' The first number of a sequence: "TR", the two-digit year, then
                            ' "000001".
                            strMaxNumber = "TR" & Format(tglTrans, "yy") & Format(1, "0#####")
                        End If

                        ' This is the only path that returns a value, and it is wrapped as a
                        ' non-Null SqlString.
                        Return New SqlTypes.SqlString(strMaxNumber)
                    End If
                Catch ex As Exception
                    ExceptionManager.Publish(ex)
                Finally
                    _mainConnection.Close()
                    cmdToExecute.Dispose()
                    adapter.Dispose()
                End Try
			End Get
		End Property

		Public Property NoPesan() As SqlTypes.SqlString
			Get
				Return _nopesan
			End Get
			Set(ByVal Value As SqlTypes.SqlString)
				_nopesan = Value
			End Set
		End Property

		''' <summary>
		''' Like most setters below, it refuses a Null value with ArgumentOutOfRangeException, so
		''' once set the field cannot go back to Null; before its first assignment it holds
		''' SqlMoney's default, which is Null.
		''' </summary>
		Public Property Transaksi() As SqlTypes.SqlMoney
			Get
				Return _transaksi
			End Get
			Set(ByVal Value As SqlTypes.SqlMoney)
				If Not Value.IsNull Then
					_transaksi = Value
				Else
					Throw New ArgumentOutOfRangeException("Transaksi", "Transaksi can't be NULL")
				End If
			End Set
		End Property

		Public Property TrnsDiskon() As SqlTypes.SqlMoney
			Get
				Return _trnsdiskon
			End Get
			Set(ByVal Value As SqlTypes.SqlMoney)
				If Not Value.IsNull Then
					_trnsdiskon = Value
				Else
					Throw New ArgumentOutOfRangeException("TrnsDiskon", "TrnsDiskon can't be NULL")
				End If
			End Set
		End Property

		Public Property TrnsPPn() As SqlTypes.SqlMoney
			Get
				Return _trnsppn
			End Get
			Set(ByVal Value As SqlTypes.SqlMoney)
				If Not Value.IsNull Then
					_trnsppn = Value
				Else
					Throw New ArgumentOutOfRangeException("TrnsPPn", "TrnsPPn can't be NULL")
				End If
			End Set
		End Property

		Public Property TBM() As SqlTypes.SqlMoney
			Get
				Return _tbm
			End Get
			Set(ByVal Value As SqlTypes.SqlMoney)
				If Not Value.IsNull Then
					_tbm = Value
				Else
					Throw New ArgumentOutOfRangeException("TBM", "TBM can't be NULL")
				End If
			End Set
		End Property

		Public Property TSM() As SqlTypes.SqlMoney
			Get
				Return _tsm
			End Get
			Set(ByVal Value As SqlTypes.SqlMoney)
				If Not Value.IsNull Then
					_tsm = Value
				Else
					Throw New ArgumentOutOfRangeException("TSM", "TSM can't be NULL")
				End If
			End Set
		End Property

		Public Property DiskonTotal() As SqlTypes.SqlMoney
			Get
				Return _diskontotal
			End Get
			Set(ByVal Value As SqlTypes.SqlMoney)
				If Not Value.IsNull Then
					_diskontotal = Value
				Else
					Throw New ArgumentOutOfRangeException("DiskonTotal", "DiskonTotal can't be NULL")
				End If
			End Set
		End Property

		Public Property Total() As SqlTypes.SqlMoney
			Get
				Return _total
			End Get
			Set(ByVal Value As SqlTypes.SqlMoney)
				If Not Value.IsNull Then
					_total = Value
				Else
					Throw New ArgumentOutOfRangeException("Total", "Total can't be NULL")
				End If
			End Set
		End Property

		''' <summary>
		''' Filled by SelectByCounter from expireddt and kept as text rather than as a date.
		''' </summary>
		Public Property Expireddt() As SqlTypes.SqlString
			Get
				Return _expireddt
			End Get
			Set(ByVal Value As SqlTypes.SqlString)
				If Not Value.IsNull Then
					_expireddt = Value
				Else
					Throw New ArgumentOutOfRangeException("Expireddt", "Expireddt can't be NULL")
				End If
			End Set
		End Property

		''' <summary>
		''' Filled by SelectByCounter from nobatchdt; the setter rejects Null like the others.
		''' </summary>
		Public Property NoBatchdt() As SqlTypes.SqlString
			Get
				Return _nobatchdt
			End Get
			Set(ByVal Value As SqlTypes.SqlString)
				If Not Value.IsNull Then
					_nobatchdt = Value
				Else
					Throw New ArgumentOutOfRangeException("NoBatchdt", "NoBatchdt can't be NULL")
				End If
			End Set
		End Property

		Public Property Faktordt() As SqlTypes.SqlDouble
			Get
				Return _faktordt
			End Get
			Set(ByVal Value As SqlTypes.SqlDouble)
				If Not Value.IsNull Then
					_faktordt = Value
				Else
					Throw New ArgumentOutOfRangeException("Faktordt", "Faktordt can't be NULL")
				End If
			End Set
		End Property

		''' <summary>
		''' Accepts Null, and a Null Counterdt is sent as NULL to the lookup procedures; after a
		''' successful SelectByCounter it holds the loaded line's Guid.
		''' </summary>
		Public Property Counterdt() As SqlTypes.SqlGuid
			Get
				Return _counterdt
			End Get
			Set(ByVal Value As SqlTypes.SqlGuid)
				_counterdt = Value
			End Set
		End Property

		Public Property Kdbarangdt() As SqlTypes.SqlString
			Get
				Return _kdbarangdt
			End Get
			Set(ByVal Value As SqlTypes.SqlString)
				If Not Value.IsNull Then
					_kdbarangdt = Value
				Else
					Throw New ArgumentOutOfRangeException("Kdbarangdt", "Kdbarangdt can't be NULL")
				End If
			End Set
		End Property

		Public Property Nmdesc1() As SqlTypes.SqlString
			Get
				Return _nmdesc1
			End Get
			Set(ByVal Value As SqlTypes.SqlString)
				If Not Value.IsNull Then
					_nmdesc1 = Value
				Else
					Throw New ArgumentOutOfRangeException("Nmdesc1", "Nmdesc1 can't be NULL")
				End If
			End Set
		End Property

		''' <summary>
		''' Filled by SelectByCounter from qtydt; Faktordt, Satuankc, Satuanbs and Satuandt come
		''' from the same row.
		''' </summary>
		Public Property Qtydt() As SqlTypes.SqlDouble
			Get
				Return _qtydt
			End Get
			Set(ByVal Value As SqlTypes.SqlDouble)
				If Not Value.IsNull Then
					_qtydt = Value
				Else
					Throw New ArgumentOutOfRangeException("Qty", "Qtydt can't be NULL")
				End If
			End Set
		End Property

		Public Property Satuankc() As SqlTypes.SqlString
			Get
				Return _satuankc
			End Get
			Set(ByVal Value As SqlTypes.SqlString)
				If Not Value.IsNull Then
					_satuankc = Value
				Else
					Throw New ArgumentOutOfRangeException("Satuankc", "Satuankc can't be NULL")
				End If
			End Set
		End Property

		Public Property Satuanbs() As SqlTypes.SqlString
			Get
				Return _satuanbs
			End Get
			Set(ByVal Value As SqlTypes.SqlString)
				If Not Value.IsNull Then
					_satuanbs = Value
				Else
					Throw New ArgumentOutOfRangeException("Satuanbs", "Satuanbs can't be NULL")
				End If
			End Set
		End Property

		Public Property Satuandt() As SqlTypes.SqlString
			Get
				Return _satuandt
			End Get
			Set(ByVal Value As SqlTypes.SqlString)
				If Not Value.IsNull Then
					_satuandt = Value
				Else
					Throw New ArgumentOutOfRangeException("Satuandt", "Satuandt can't be NULL")
				End If
			End Set
		End Property

		Public Property Hargadt() As SqlTypes.SqlMoney
			Get
				Return _hargadt
			End Get
			Set(ByVal Value As SqlTypes.SqlMoney)
				If Not Value.IsNull Then
					_hargadt = Value
				Else
					Throw New ArgumentOutOfRangeException("Hargadt", "Hargadt can't be NULL")
				End If
			End Set
		End Property

		Public Property Noterima() As SqlTypes.SqlString
			Get
				Return _noterima
			End Get
			Set(ByVal Value As SqlTypes.SqlString)
				If Not Value.IsNull Then
					_noterima = Value
				Else
					Throw New ArgumentOutOfRangeException("Noterima", "Noterima can't be NULL")
				End If
			End Set
		End Property

		Public Property Nokirim() As SqlTypes.SqlString
			Get
				Return _nokirim
			End Get
			Set(ByVal Value As SqlTypes.SqlString)
				If Not Value.IsNull Then
					_nokirim = Value
				Else
					Throw New ArgumentOutOfRangeException("Nokirim", "Nokirim can't be NULL")
				End If
			End Set
		End Property

		Public Property Kdsupplier() As SqlTypes.SqlString
			Get
				Return _kdsupplier
			End Get
			Set(ByVal Value As SqlTypes.SqlString)
				If Not Value.IsNull Then
					_kdsupplier = Value
				Else
					Throw New ArgumentOutOfRangeException("Kdsupplier", "Kdsupplier can't be NULL")
				End If
			End Set
		End Property

		Public Property Tgterima() As SqlTypes.SqlDateTime
			Get
				Return _tgterima
			End Get
			Set(ByVal Value As SqlTypes.SqlDateTime)
				If Not Value.IsNull Then
					_tgterima = Value
				Else
					Throw New ArgumentOutOfRangeException("Tgterima", "Tgterima can't be NULL")
				End If
			End Set
        End Property

        Public Property TglFaktur() As Date
            Get
                Return _tglfaktur
            End Get
            Set(ByVal Value As Date)
                _tglfaktur = Value
            End Set
        End Property

		Public Property TgJtTempo() As SqlTypes.SqlDateTime
			Get
				Return _tgjttempo
			End Get
			Set(ByVal Value As SqlTypes.SqlDateTime)
				If Not Value.IsNull Then
					_tgjttempo = Value
				Else
					Throw New ArgumentOutOfRangeException("TgJtTempo", "TgJtTempo can't be NULL")
				End If
			End Set
		End Property

		Public Property Catatan() As SqlTypes.SqlString
			Get
				Return _catatan
			End Get
			Set(ByVal Value As SqlTypes.SqlString)
				If Not Value.IsNull Then
					_catatan = Value
				Else
					Throw New ArgumentOutOfRangeException("Catatan", "Catatan can't be NULL")
				End If
			End Set
		End Property

		Public Property Penerima() As SqlTypes.SqlString
			Get
				Return _penerima
			End Get
			Set(ByVal Value As SqlTypes.SqlString)
				If Not Value.IsNull Then
					_penerima = Value
				Else
					Throw New ArgumentOutOfRangeException("Penerima", "Penerima can't be NULL")
				End If
			End Set
		End Property

		Public Property Kdgudang() As SqlTypes.SqlString
			Get
				Return _kdgudang
			End Get
			Set(ByVal Value As SqlTypes.SqlString)
				If Not Value.IsNull Then
					_kdgudang = Value
				Else
					Throw New ArgumentOutOfRangeException("Kdgudang", "Kdgudang can't be NULL")
				End If
			End Set
		End Property

		Public Property Kdlokasi() As SqlTypes.SqlString
			Get
				Return _kdlokasi
			End Get
			Set(ByVal Value As SqlTypes.SqlString)
				If Not Value.IsNull Then
					_kdlokasi = Value
				Else
					Throw New ArgumentOutOfRangeException("Kdlokasi", "Kdlokasi can't be NULL")
				End If
			End Set
		End Property

		''' <summary>
		''' Shared by header and line: callers set it, SelectOne loads it from diskonpc and
		''' SelectByCounter loads it from the line's diskonpc.
		''' </summary>
		Public Property Diskonpc() As SqlTypes.SqlDouble
			Get
				Return _diskonpc
			End Get
			Set(ByVal Value As SqlTypes.SqlDouble)
				If Not Value.IsNull Then
					_diskonpc = Value
				Else
					Throw New ArgumentOutOfRangeException("Diskonpc", "Diskonpc can't be NULL")
				End If
			End Set
		End Property

		''' <summary>
		''' Filled only by SelectByCounter and by this setter.
		''' </summary>
		Public Property Diskonpc2() As SqlTypes.SqlDouble
			Get
				Return _diskonpc2
			End Get
			Set(ByVal Value As SqlTypes.SqlDouble)
				If Not Value.IsNull Then
					_diskonpc2 = Value
				Else
					Throw New ArgumentOutOfRangeException("Diskonpc2", "Diskonpc2 can't be NULL")
				End If
			End Set
		End Property

		Public Property Diskonrp() As SqlTypes.SqlMoney
			Get
				Return _diskonrp
			End Get
			Set(ByVal Value As SqlTypes.SqlMoney)
				If Not Value.IsNull Then
					_diskonrp = Value
				Else
					Throw New ArgumentOutOfRangeException("Diskonrp", "Diskonrp can't be NULL")
				End If
			End Set
		End Property

		Public Property Ppn() As SqlTypes.SqlBoolean
			Get
				Return _ppn
			End Get
			Set(ByVal Value As SqlTypes.SqlBoolean)
				_ppn = Value
			End Set
		End Property

		Public Property Fppn() As SqlTypes.SqlDouble
			Get
				Return _fppn
			End Get
			Set(ByVal Value As SqlTypes.SqlDouble)
				If Not Value.IsNull Then
					_fppn = Value
				Else
					Throw New ArgumentOutOfRangeException("Fppn", "Fppn can't be NULL")
				End If
			End Set
		End Property

		''' <summary>
		''' Reaches the database through Insert and UpdateSP; Update does not send it.
		''' </summary>
		Public Property Posting() As SqlTypes.SqlBoolean
			Get
				Return _posting
			End Get
			Set(ByVal Value As SqlTypes.SqlBoolean)
				_posting = Value
			End Set
		End Property

		Public Property Bayar() As SqlTypes.SqlBoolean
			Get
				Return _bayar
			End Get
			Set(ByVal Value As SqlTypes.SqlBoolean)
				_bayar = Value
			End Set
		End Property

		Public Property Validasi() As SqlTypes.SqlBoolean
			Get
				Return _validasi
			End Get
			Set(ByVal Value As SqlTypes.SqlBoolean)
				_validasi = Value
			End Set
		End Property

		Public Property Meterai() As SqlTypes.SqlDouble
			Get
				Return _meterai
			End Get
			Set(ByVal Value As SqlTypes.SqlDouble)
				If Not Value.IsNull Then
					_meterai = Value
				Else
					Throw New ArgumentOutOfRangeException("Meterai", "Meterai can't be NULL")
				End If
			End Set
		End Property

		Public Property Lupdate1() As SqlTypes.SqlDateTime
			Get
				Return _lupdate1
			End Get
			Set(ByVal Value As SqlTypes.SqlDateTime)
				If Not Value.IsNull Then
					_lupdate1 = Value
				Else
					Throw New ArgumentOutOfRangeException("Lupdate1", "Lupdate1 can't be NULL")
				End If
			End Set
		End Property

		Public Property Updater() As SqlTypes.SqlString
			Get
				Return _updater
			End Get
			Set(ByVal Value As SqlTypes.SqlString)
				If Not Value.IsNull Then
					_updater = Value
				Else
					Throw New ArgumentOutOfRangeException("Updater", "Updater can't be NULL")
				End If
			End Set
		End Property

		Public Property NoFPajak() As SqlTypes.SqlString
			Get
				Return _nofpajak
			End Get
			Set(ByVal Value As SqlTypes.SqlString)
				If Not Value.IsNull Then
					_nofpajak = Value
				Else
					Throw New ArgumentOutOfRangeException("NoFPajak", "NoFPajak can't be NULL")
				End If
			End Set
		End Property

		''' <summary>
		''' A string, not a date: whatever text is set goes out unchanged as Char(10).
		''' </summary>
		Public Property TglFPajak() As SqlTypes.SqlString
			Get
				Return _tglfpajak
			End Get
			Set(ByVal Value As SqlTypes.SqlString)
				If Not Value.IsNull Then
					_tglfpajak = Value
				Else
					Throw New ArgumentOutOfRangeException("TglFPajak", "TglFPajak can't be NULL")
				End If
			End Set
		End Property

		Public Property JnBayar() As SqlTypes.SqlString
			Get
				Return _jnbayar
			End Get
			Set(ByVal Value As SqlTypes.SqlString)
				If Not Value.IsNull Then
					_jnbayar = Value
				Else
					Throw New ArgumentOutOfRangeException("JnBayar", "JnBayar can't be NULL")
				End If
			End Set
		End Property

		Public Property NotaRetur() As SqlTypes.SqlBoolean
			Get
				Return _notaretur
			End Get
			Set(ByVal Value As SqlTypes.SqlBoolean)
				_notaretur = Value
			End Set
		End Property

		Public Property ongkos() As SqlTypes.SqlMoney
			Get
				Return _ongkos
			End Get
			Set(ByVal Value As SqlTypes.SqlMoney)
				If Not Value.IsNull Then
					_ongkos = Value
				Else
					Throw New ArgumentOutOfRangeException("ongkos", "ongkos can't be NULL")
				End If
			End Set
		End Property

		Public Property uangmuka() As SqlTypes.SqlMoney
			Get
				Return _uangmuka
			End Get
			Set(ByVal Value As SqlTypes.SqlMoney)
				If Not Value.IsNull Then
					_uangmuka = Value
				Else
					Throw New ArgumentOutOfRangeException("uangmuka", "uangmuka can't be NULL")
				End If
			End Set
		End Property

		Public Property Kurs() As SqlTypes.SqlMoney
			Get
				Return _kurs
			End Get
			Set(ByVal Value As SqlTypes.SqlMoney)
				_kurs = Value
			End Set
		End Property

        Public Property MataUang() As SqlTypes.SqlString
            Get
                Return _matauang
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                _matauang = Value
            End Set
        End Property

	End Class
End Namespace
