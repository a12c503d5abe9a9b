' Reads and writes monthly usage and stock-movement records, keyed by item, warehouse, location,
' month and year, through stored procedures, and builds reorder lists from that history. Callers
' set the key, period, quantity and audit properties on an instance, then call one operation,
' which reads those shared fields as its parameter values. Most operations open the shared
' connection, run one procedure, close the connection in Finally and publish any exception. They
' answer True or a table on success and False or Nothing after a failure. ProsesHistoryBulanan
' instead opens its own connection from HisConfiguration and, inside one transaction, updates or
' inserts a record for each row of the period summary. GetYearMonthFromPemakaian fills the
' year-month range that the reorder queries send.
#Region "Imports Statements"
Imports System
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports DRAVANIX.Common
#End Region

Namespace BussinessRules


	''' <summary>
	''' An instance holds one record's values in SqlTypes fields, so a database null can be told
	''' apart from zero or empty text. It is not a collection: to handle the next record, reset the
	''' properties before the next call.
	''' </summary>
	Public Class Pemakaian
		Inherits BRInteractionBase



		''' <summary>
		''' Item code, sent as Char(10). Together with warehouse, location, month and year it
		''' selects one record in SelectOne and in the full-key delete.
		''' </summary>
		Private _kdBarang As SqlTypes.SqlString
		Private _kdgudang As SqlTypes.SqlString
		Private _kdlokasi As SqlTypes.SqlString
		''' <summary>
		''' Month as raw text, sent as VarChar(2). The bulan getter turns it into a month name
		''' rather than returning it, but the parameters always send this raw text.
		''' </summary>
		Private _bulan As SqlTypes.SqlString
		Private _tahun As SqlTypes.SqlString
		Private _updater As SqlTypes.SqlString
		Private _Filter As SqlTypes.SqlString
        ''' <summary>
        ''' Usage quantity sent by the writes. ProsesHistoryBulanan does not read this field; it
        ''' takes usage from the summary's average column.
        ''' </summary>
        Private _pemakaian As SqlTypes.SqlDouble
		Private _lupdate As SqlTypes.SqlDateTime
		Private _YearMonth As SqlTypes.SqlString
		''' <summary>
		''' Upper and lower ends of the year-month range that both SelectForReorderStatisDinamis
		''' variants send. An unset SqlString field is null, so an unset range reaches the procedure
		''' as database nulls.
		''' </summary>
		Private _YearMonthMax As SqlTypes.SqlString
		Private _YearMonthMin As SqlTypes.SqlString
		Private _Periode As SqlTypes.SqlString
        Private _kdgroup As SqlTypes.SqlString
		Private _QtyAwal As SqlTypes.SqlDouble
		Private _QtyMasuk As SqlTypes.SqlDouble
		Private _QtyKeluar As SqlTypes.SqlDouble
		Private _QtyAkhir As SqlTypes.SqlDouble
		''' <summary>
		''' Money values carry four decimal places when sent, matching the Money parameter's scale.
		''' </summary>
		Private _Hpr As SqlTypes.SqlMoney
		Private _Hargadsr As SqlTypes.SqlMoney
		Private _DayLength As Integer
		
		Public Sub New()
		End Sub
		
		Public Sub New(ByVal strConnectionString As String)
			Me.ConnectionString = strConnectionString
		End Sub


		''' <summary>
		''' Adds one full record from every field: key, period, usage, the four stock quantities,
		''' both prices and the audit values. On an exception it publishes it and leaves without a
		''' Return, so the caller gets False. True is reported only after ExecuteNonQuery finishes.
		''' </summary>
		Public Overloads Overrides Function Insert() As Boolean

			Dim myCommand As SqlCommand = New SqlCommand()
			myCommand.CommandText = "spfm_Pemakaian_Insert"
			myCommand.CommandType = CommandType.StoredProcedure
			myCommand.Connection = _mainConnection

			Try
				With myCommand.Parameters
					' The Size argument caps input text, so a code longer than 10 characters is
					' cut to that length before it reaches the procedure.
					.Add(New SqlParameter("@kdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdBarang))
					.Add(New SqlParameter("@kdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
					.Add(New SqlParameter("@kdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
					.Add(New SqlParameter("@bulan", SqlDbType.VarChar, 2, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _bulan))
					.Add(New SqlParameter("@tahun", SqlDbType.VarChar, 4, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _tahun))
					' A null SqlDouble field is sent as a database null, not as zero.
					.Add(New SqlParameter("@pemakaian", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _pemakaian))
                    .Add(New SqlParameter("@QtyAwal", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _QtyAwal))
                    .Add(New SqlParameter("@QtyMasuk", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _QtyMasuk))
                    .Add(New SqlParameter("@QtyKeluar", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _QtyKeluar))
                    .Add(New SqlParameter("@QtyAkhir", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _QtyAkhir))
                    .Add(New SqlParameter("@hpr", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _Hpr))
                    .Add(New SqlParameter("@hargadsr", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _Hargadsr))

					' The audit time and user come straight from Lupdate and updater as the caller
					' set them; nothing here stamps the current time.
					.Add(New SqlParameter("@dalupdate", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, _lupdate))
					.Add(New SqlParameter("@updater", SqlDbType.VarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))

				End With

				' The connection opens only after all parameters are built, so an error while
				' building them never leaves it open. Close on a connection that never opened does
				' no harm.
				_mainConnection.Open()
				myCommand.ExecuteNonQuery()
				Return True

			Catch  ex As Exception
				DRAVANIX.Common.ExceptionManager.Publish(ex)
			Finally
				_mainConnection.Close()
				myCommand.Dispose()
			End Try
		End Function

		''' <summary>
		''' Sends the same fourteen values as Insert. Which row changes is decided by
		''' spfm_Pemakaian_Update from the key and period values sent with them. A published
		''' exception gives False, as in Insert.
		''' </summary>
		Public Overloads Overrides Function Update() As Boolean
			Dim myCommand As SqlCommand = New SqlCommand()
			myCommand.CommandText = "spfm_Pemakaian_Update"
			myCommand.CommandType = CommandType.StoredProcedure
			myCommand.Connection = _mainConnection

			Try
				With myCommand.Parameters
					.Add(New SqlParameter("@kdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdBarang))
					.Add(New SqlParameter("@kdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
					.Add(New SqlParameter("@kdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
					.Add(New SqlParameter("@bulan", SqlDbType.VarChar, 2, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _bulan))
					.Add(New SqlParameter("@tahun", SqlDbType.VarChar, 4, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _tahun))
                    .Add(New SqlParameter("@pemakaian", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _pemakaian))
                    .Add(New SqlParameter("@QtyAwal", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _QtyAwal))
                    .Add(New SqlParameter("@QtyMasuk", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _QtyMasuk))
                    .Add(New SqlParameter("@QtyKeluar", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _QtyKeluar))
                    .Add(New SqlParameter("@QtyAkhir", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _QtyAkhir))
                    .Add(New SqlParameter("@hpr", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _Hpr))
                    .Add(New SqlParameter("@hargadsr", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _Hargadsr))
					.Add(New SqlParameter("@dalupdate", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, _lupdate))
					.Add(New SqlParameter("@updater", SqlDbType.VarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))
				End With

				_mainConnection.Open()
				myCommand.ExecuteNonQuery()
				Return True

			Catch  ex As Exception
                DRAVANIX.Common.ExceptionManager.Publish(ex)
			Finally
				_mainConnection.Close()
				myCommand.Dispose()
			End Try

		End Function

		''' <summary>
		''' Sends only kdBarang, so the procedure gets no warehouse, location or period to narrow
		''' the delete. DeleteByKdGudangKdLokasiKdBarangBulanTahun sends the full key.
		''' </summary>
		Public Overloads Overrides Function Delete() As Boolean
			Dim myCommand As SqlCommand = New SqlCommand()
			myCommand.CommandText = "spfm_Pemakaian_Delete"
			myCommand.CommandType = CommandType.StoredProcedure
			myCommand.Connection = _mainConnection

			Try
				myCommand.Parameters.Add(New SqlParameter("@kdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdBarang))

				_mainConnection.Open()
				myCommand.ExecuteNonQuery()
				Return True

			Catch  ex As Exception
				DRAVANIX.Common.ExceptionManager.Publish(ex)
			Finally
				_mainConnection.Close()
				myCommand.Dispose()
			End Try

		End Function

        ''' <summary>
        ''' A narrower insert: it sends key, period, usage and audit values, but none of the stock
        ''' quantities or prices. What the procedure stores in those columns is left to it.
        ''' </summary>
        Public Function Insert_Pemakaian() As Boolean
            Dim myCommand As SqlCommand = New SqlCommand()
            myCommand.CommandText = "spfm_Pemakaian_Insert_Pemakaian"
            myCommand.CommandType = CommandType.StoredProcedure
            myCommand.Connection = _mainConnection

            Try
                With myCommand.Parameters
                    .Add(New SqlParameter("@kdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdBarang))
                    .Add(New SqlParameter("@kdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
                    .Add(New SqlParameter("@kdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
                    .Add(New SqlParameter("@bulan", SqlDbType.VarChar, 2, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _bulan))
                    .Add(New SqlParameter("@tahun", SqlDbType.VarChar, 4, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _tahun))
                    .Add(New SqlParameter("@pemakaian", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _pemakaian))
                    .Add(New SqlParameter("@dalupdate", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, _lupdate))
                    .Add(New SqlParameter("@updater", SqlDbType.VarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))
                End With

                _mainConnection.Open()
                myCommand.ExecuteNonQuery()
                Return True

            Catch ex As Exception
                DRAVANIX.Common.ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                myCommand.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Counterpart of Insert_Pemakaian with the same eight parameters, so quantity and price
        ''' fields set on the instance are not sent by this call.
        ''' </summary>
        Public Function Update_Pemakaian() As Boolean
            Dim myCommand As SqlCommand = New SqlCommand()
            myCommand.CommandText = "spfm_Pemakaian_Update_Pemakaian"
            myCommand.CommandType = CommandType.StoredProcedure
            myCommand.Connection = _mainConnection

            Try
                With myCommand.Parameters
                    .Add(New SqlParameter("@kdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdBarang))
                    .Add(New SqlParameter("@kdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
                    .Add(New SqlParameter("@kdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
                    .Add(New SqlParameter("@bulan", SqlDbType.VarChar, 2, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _bulan))
                    .Add(New SqlParameter("@tahun", SqlDbType.VarChar, 4, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _tahun))
                    .Add(New SqlParameter("@pemakaian", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _pemakaian))
                    .Add(New SqlParameter("@dalupdate", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, _lupdate))
                    .Add(New SqlParameter("@updater", SqlDbType.VarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))
                End With

                _mainConnection.Open()
                myCommand.ExecuteNonQuery()
                Return True

            Catch ex As Exception
                DRAVANIX.Common.ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                myCommand.Dispose()
            End Try

        End Function

		''' <summary>
		''' Deletes by item and period only. kdBarang, bulan and tahun are sent; the warehouse and
		''' location fields are not.
		''' </summary>
		Public Function DeleteByMonth() As Boolean

			Dim myCommand As SqlCommand = New SqlCommand()
			myCommand.CommandText = "spfm_Pemakaian_DeleteByMonth"
			myCommand.CommandType = CommandType.StoredProcedure
			myCommand.Connection = _mainConnection

			Try
				With myCommand.Parameters
					.Add(New SqlParameter("@kdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdBarang))
					.Add(New SqlParameter("@bulan", SqlDbType.VarChar, 2, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _bulan))
					.Add(New SqlParameter("@tahun", SqlDbType.VarChar, 4, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _tahun))

				End With

				_mainConnection.Open()
				myCommand.ExecuteNonQuery()
				Return True

			Catch  ex As Exception
				DRAVANIX.Common.ExceptionManager.Publish(ex)
			Finally
				_mainConnection.Close()
				myCommand.Dispose()
			End Try

		End Function

		''' <summary>
		''' Sends the full five-part key, the same combination SelectOne loads by.
		''' </summary>
		Public Function DeleteByKdGudangKdLokasiKdBarangBulanTahun() As Boolean

			Dim myCommand As SqlCommand = New SqlCommand()
			myCommand.CommandText = "spfm_Pemakaian_DeleteByKdGudangKdLokasiKdBarangBulanTahun"
			myCommand.CommandType = CommandType.StoredProcedure
			myCommand.Connection = _mainConnection

			Try
				With myCommand.Parameters
					.Add(New SqlParameter("@kdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
					.Add(New SqlParameter("@kdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
					.Add(New SqlParameter("@kdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdBarang))
					.Add(New SqlParameter("@bulan", SqlDbType.VarChar, 2, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _bulan))
					.Add(New SqlParameter("@tahun", SqlDbType.VarChar, 4, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _tahun))

				End With

				_mainConnection.Open()
				myCommand.ExecuteNonQuery()
				Return True

			Catch  ex As Exception
				DRAVANIX.Common.ExceptionManager.Publish(ex)
			Finally
				_mainConnection.Close()
				myCommand.Dispose()
			End Try

		End Function

		''' <summary>
		''' Sends no parameters, so instance state has no effect on the result, a table named
		''' fm_Pemakaian.
		''' </summary>
		Public Overrides Function SelectAll() As DataTable

			Dim myCommand As SqlCommand = New SqlCommand()
			myCommand.CommandText = "spfm_Pemakaian_SelectAll"
			myCommand.CommandType = CommandType.StoredProcedure

			Dim myData As DataTable = New DataTable("fm_Pemakaian")
			' The adapter holds this same command object, so assigning the connection afterwards
			' still reaches the adapter's Fill.
			Dim myAdapter As SqlDataAdapter = New SqlDataAdapter(myCommand)

			myCommand.Connection = _mainConnection

			Try
				_mainConnection.Open()
				' The connection was opened before Fill, so Fill leaves it open and Finally closes
				' it. The filled table lives in memory and stays usable after the adapter is
				' disposed.
				myAdapter.Fill(myData)
				Return myData
			Catch  ex As Exception
				DRAVANIX.Common.ExceptionManager.Publish(ex)
			Finally
				_mainConnection.Close()
				myCommand.Dispose()
				myAdapter.Dispose()
			End Try

		End Function

		''' <summary>
		''' Loads the row of the current kdBarang, KdGudang, KdLokasi, bulan and tahun into the
		''' fields. Returns the table, empty when no row matches, or Nothing when an error was
		''' published.
		''' </summary>
		Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
			' The parameter values are the current fields, so set kdBarang, KdGudang, KdLokasi,
			' bulan and tahun first. The month goes out as the stored raw text, not the name the
			' bulan getter returns.
			Dim table As DataTable = ExecuteTable("spfm_Pemakaian_SelectOne", _
				New SqlParameter("@kdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdBarang), _
				New SqlParameter("@kdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang), _
				New SqlParameter("@kdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi), _
				New SqlParameter("@bulan", SqlDbType.VarChar, 2, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _bulan), _
				New SqlParameter("@tahun", SqlDbType.VarChar, 4, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _tahun))
			' Only the first row is read. A column holding DBNull leaves its field at the earlier
			' value, so values from a previously loaded record can survive into this one.
			If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
				With table.Rows(0)
					' CStr, CDbl, CDec and CDate give plain values that convert implicitly into
					' the SqlTypes fields. A column value that cannot be converted throws here,
					' and this method has no handler of its own.
					If Not IsDBNull(.Item("kdBarang")) Then _kdBarang = CStr(.Item("kdBarang"))
					If Not IsDBNull(.Item("kdgudang")) Then _kdgudang = CStr(.Item("kdgudang"))
					If Not IsDBNull(.Item("kdlokasi")) Then _kdlokasi = CStr(.Item("kdlokasi"))
					If Not IsDBNull(.Item("bulan")) Then _bulan = CStr(.Item("bulan"))
					If Not IsDBNull(.Item("tahun")) Then _tahun = CStr(.Item("tahun"))
					If Not IsDBNull(.Item("pemakaian")) Then _pemakaian = CDbl(.Item("pemakaian"))
					If Not IsDBNull(.Item("QtyAwal")) Then _QtyAwal = CDbl(.Item("QtyAwal"))
					If Not IsDBNull(.Item("QtyMasuk")) Then _QtyMasuk = CDbl(.Item("QtyMasuk"))
					If Not IsDBNull(.Item("QtyKeluar")) Then _QtyKeluar = CDbl(.Item("QtyKeluar"))
					If Not IsDBNull(.Item("QtyAkhir")) Then _QtyAkhir = CDbl(.Item("QtyAkhir"))
					If Not IsDBNull(.Item("hpr")) Then _Hpr = CDec(.Item("hpr"))
					If Not IsDBNull(.Item("hargadsr")) Then _Hargadsr = CDec(.Item("hargadsr"))
					If Not IsDBNull(.Item("lupdate")) Then _lupdate = CDate(.Item("lupdate"))
					If Not IsDBNull(.Item("updater")) Then _updater = CStr(.Item("updater"))
				End With
			End If
			Return table
		End Function

        ''' <summary>
        ''' Rebuilds the usage records for the period in YearMonth from the rows
        ''' spfm_Pemakaian_GetAllInfo returns. Each row becomes an update when its record exists and
        ''' an insert when it does not, all inside one transaction. Returns True after commit. After
        ''' a rollback the exception is published and the function ends without a Return, giving
        ''' False.
        ''' </summary>
        Public Function ProsesHistoryBulanan() As Boolean
            ' Uses the connection string from HisConfiguration, not the instance's connection, so
            ' _mainConnection is untouched and all reads and writes here go through this separate
            ' connection.
            Dim myHisConnection As SqlConnection = New SqlConnection(DRAVANIX.Common.HisConfiguration.ConnectionString)
            Dim myCommand As SqlCommand = New SqlCommand()
            myCommand.CommandText = "spfm_Pemakaian_GetAllInfo"
            myCommand.CommandType = CommandType.StoredProcedure
            ' CommandTimeout is in seconds, so each command in this method may run for up to an
            ' hour.
            myCommand.CommandTimeout = 3600
            myCommand.Connection = myHisConnection
            ' YearMonth goes out as Char(6), for example "202403"; DayLength is sent alongside it
            ' as @daylength.
            myCommand.Parameters.Add(New SqlParameter("@periode", SqlDbType.Char, 6, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _YearMonth))
            myCommand.Parameters.Add(New SqlParameter("@daylength", SqlDbType.Int, 2, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _DayLength))

            Dim myData As DataTable = New DataTable("fm_Pemakaian")
            Dim myDataAdapter As SqlDataAdapter = New SqlDataAdapter(myCommand)

            ' Open and BeginTransaction sit outside the Try. A failure there reaches the caller as
            ' an exception instead of being published and turned into False.
            myHisConnection.Open()
            Dim myTransaction As SqlTransaction = myHisConnection.BeginTransaction()
            ' SqlClient refuses to run a command on a connection with a pending local transaction
            ' unless that command carries the transaction. That is why every command below sets
            ' Transaction.
            myCommand.Transaction = myTransaction

            Try
                ' The whole summary is read into memory before any write, leaving the one
                ' connection free for the per-row check and writes.
                myDataAdapter.Fill(myData)
                Dim myDataRow() As DataRow = myData.Select()
                ' An empty summary skips the loop and commits a transaction with no changes, still
                ' returning True.
                If myDataRow.Length > 0 Then
                    Dim IndexData As Integer
                    ' Runs from 1 to Length and reads index minus one, visiting each summary row
                    ' once in table order.
                    For IndexData = 1 To myDataRow.Length

                        Dim row As DataRow = myDataRow(IndexData - 1)

                        ' The key codes come from the summary row; ProcessNull turns each column
                        ' into a plain String.
                        Dim strKdGudang As String = ProcessNull.GetString(row("kdgudang"))
                        Dim strKdLokasi As String = ProcessNull.GetString(row("kdlokasi"))
                        Dim strKdBarang As String = ProcessNull.GetString(row("kdbarang"))
                        ' Month and year come from YearMonth, not from the row, so they are the
                        ' same for every row. "202403" gives "03" from Right and "2024" from Left.
                        ' A null YearMonth throws on Value here, inside the Try, and causes a
                        ' rollback.
                        Dim strBulan As String = Right(Trim(_YearMonth.Value), 2)
                        Dim strTahun As String = Left(Trim(_YearMonth.Value), 4)

                        ' Usage is taken from the summary's average column, and the other
                        ' quantities and prices from their own columns, through ProcessNull.
                        Dim dblPemakaian As Double = ProcessNull.GetDouble(row("average"))
                        Dim dblQtyAwal As Double = ProcessNull.GetDouble(row("saldoawal"))
                        Dim dblQtyMasuk As Double = ProcessNull.GetDouble(row("qtyin"))
                        Dim dblQtyKeluar As Double = ProcessNull.GetDouble(row("qtyout"))
                        ' Closing stock is derived, not read: opening 100, in 40 and out 25 give
                        ' 115. Any QtyAkhir set on the instance plays no part.
                        Dim dblQtyAkhir As Double = dblQtyAwal + dblQtyMasuk - dblQtyKeluar

                        Dim dblHpr As Double = ProcessNull.GetDouble(row("hpr"))
                        Dim dblHargaDsr As Double = ProcessNull.GetDouble(row("hargadsr"))

                        ' Records whether a record for this key and period already exists, which
                        ' chooses update or insert below.
                        Dim isdo As Boolean = False

                        Dim mySelectCommand As SqlCommand = New SqlCommand()
                        With mySelectCommand
                            .CommandText = "spfm_Pemakaian_SelectOne"
                            .CommandType = CommandType.StoredProcedure
                            .CommandTimeout = 3600

                            ' Listed warehouse first, unlike SelectOne. Stored-procedure
                            ' parameters are matched by name, so this order does not change the
                            ' result.
                            .Parameters.Add(New SqlParameter("@kdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, strKdGudang))
                            .Parameters.Add(New SqlParameter("@kdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, strKdLokasi))
                            .Parameters.Add(New SqlParameter("@kdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, strKdBarang))
                            .Parameters.Add(New SqlParameter("@bulan", SqlDbType.VarChar, 2, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, strBulan))
                            .Parameters.Add(New SqlParameter("@tahun", SqlDbType.VarChar, 4, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, strTahun))
                            .Connection = myHisConnection
                            .Transaction = myTransaction
                        End With

                        Dim myDataSelectAdapter As SqlDataAdapter = New SqlDataAdapter(mySelectCommand)
                        Dim myDataSelect As DataTable = New DataTable()
                        ' The check runs inside the transaction, so it sees rows that earlier
                        ' iterations inserted before commit. A key repeated in the summary is
                        ' therefore updated on its second appearance rather than inserted again.
                        myDataSelectAdapter.Fill(myDataSelect)

                        isdo = myDataSelect.Rows.Count > 0
                        ' An existing record is overwritten with the summary's quantities and
                        ' prices. Only the audit time and user come from the instance, and they
                        ' are the same for every row.
                        If (isdo) Then
                            Dim myCommandUpdate As SqlCommand = New SqlCommand()
                            myCommandUpdate.CommandText = "spfm_Pemakaian_Update"
                            myCommandUpdate.CommandType = CommandType.StoredProcedure
                            myCommandUpdate.CommandTimeout = 3600
                            myCommandUpdate.Connection = myHisConnection
                            myCommandUpdate.Transaction = myTransaction

                            myCommandUpdate.Parameters.Add(New SqlParameter("@kdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, strKdBarang))
                            myCommandUpdate.Parameters.Add(New SqlParameter("@kdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, strKdGudang))
                            myCommandUpdate.Parameters.Add(New SqlParameter("@kdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, strKdLokasi))
                            myCommandUpdate.Parameters.Add(New SqlParameter("@bulan", SqlDbType.VarChar, 2, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, strBulan))
                            myCommandUpdate.Parameters.Add(New SqlParameter("@tahun", SqlDbType.VarChar, 4, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, strTahun))
                            myCommandUpdate.Parameters.Add(New SqlParameter("@pemakaian", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, dblPemakaian))
                            myCommandUpdate.Parameters.Add(New SqlParameter("@qtyawal", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, dblQtyAwal))
                            myCommandUpdate.Parameters.Add(New SqlParameter("@qtymasuk", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, dblQtyMasuk))
                            myCommandUpdate.Parameters.Add(New SqlParameter("@qtykeluar", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, dblQtyKeluar))
                            myCommandUpdate.Parameters.Add(New SqlParameter("@qtyakhir", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, dblQtyAkhir))
                            ' Double values are given to Money parameters; SqlClient converts them
                            ' to money when sending.
                            myCommandUpdate.Parameters.Add(New SqlParameter("@hpr", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, dblHpr))
                            myCommandUpdate.Parameters.Add(New SqlParameter("@hargadsr", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, dblHargaDsr))
                            myCommandUpdate.Parameters.Add(New SqlParameter("@dalupdate", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, _lupdate))
                            myCommandUpdate.Parameters.Add(New SqlParameter("@updater", SqlDbType.VarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))

                            myCommandUpdate.ExecuteNonQuery()
                            myCommandUpdate = Nothing
                        Else
                            ' No record exists yet, so the same fourteen values are inserted
                            ' instead.
                            Dim myCommandInsert As SqlCommand = New SqlCommand()
                            myCommandInsert.CommandText = "spfm_Pemakaian_Insert"
                            myCommandInsert.CommandType = CommandType.StoredProcedure
                            myCommandInsert.CommandTimeout = 3600
                            myCommandInsert.Connection = myHisConnection
                            myCommandInsert.Transaction = myTransaction

                            myCommandInsert.Parameters.Add(New SqlParameter("@kdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, strKdBarang))
                            myCommandInsert.Parameters.Add(New SqlParameter("@kdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, strKdGudang))
                            myCommandInsert.Parameters.Add(New SqlParameter("@kdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, strKdLokasi))
                            myCommandInsert.Parameters.Add(New SqlParameter("@bulan", SqlDbType.VarChar, 2, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, strBulan))
                            myCommandInsert.Parameters.Add(New SqlParameter("@tahun", SqlDbType.VarChar, 4, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, strTahun))
                            myCommandInsert.Parameters.Add(New SqlParameter("@pemakaian", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, dblPemakaian))
                            myCommandInsert.Parameters.Add(New SqlParameter("@qtyawal", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, dblQtyAwal))
                            myCommandInsert.Parameters.Add(New SqlParameter("@qtymasuk", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, dblQtyMasuk))
                            myCommandInsert.Parameters.Add(New SqlParameter("@qtykeluar", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, dblQtyKeluar))
                            myCommandInsert.Parameters.Add(New SqlParameter("@qtyakhir", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, dblQtyAkhir))
                            myCommandInsert.Parameters.Add(New SqlParameter("@hpr", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, dblHpr))
                            myCommandInsert.Parameters.Add(New SqlParameter("@hargadsr", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, dblHargaDsr))
                            myCommandInsert.Parameters.Add(New SqlParameter("@dalupdate", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, _lupdate))
                            myCommandInsert.Parameters.Add(New SqlParameter("@updater", SqlDbType.VarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))

                            myCommandInsert.ExecuteNonQuery()
                            myCommandInsert = Nothing

                        End If

                    Next IndexData
                End If

                ' Commit is reached only after every row succeeds. One failing read or write
                ' discards all rows of the period written in this call.
                myTransaction.Commit()
                Return True
            Catch ex As Exception
                ' Rollback undoes every update and insert of this call before the exception is
                ' published.
                myTransaction.Rollback()
                DRAVANIX.Common.ExceptionManager.Publish(ex)
            Finally
                myTransaction.Dispose()
                myTransaction = Nothing
                ' Closes the history connection whether the transaction committed or rolled back.
                myHisConnection.Close()
            End Try
        End Function

        ''' <summary>
        ''' The first and last year-month (yyyyMM) of the usage history into YearMonthMin and
        ''' YearMonthMax; False when there is none.
        ''' </summary>
        Public Function GetYearMonthFromPemakaian() As Boolean
            Dim table As DataTable = ExecuteTable("spfm_Pemakaian_GetYearMonth")
            ' A Nothing table and an empty one both give False and leave YearMonthMin and
            ' YearMonthMax unchanged.
            If table Is Nothing OrElse table.Rows.Count = 0 Then Return False
            ' Only the first row is read. These become the values both
            ' SelectForReorderStatisDinamis variants send as @yearmonthmin and @yearmonthmax.
            _YearMonthMin = ProcessNull.GetString(table.Rows(0)("yearmonthmin"))
            _YearMonthMax = ProcessNull.GetString(table.Rows(0)("yearmonthmax"))
            Return True
        End Function

        ''' <summary>
        ''' The monthly usage of item kdBarang at warehouse KdGudang, location KdLokasi.
        ''' </summary>
        Public Function SelectByKdGudangKdLokasiKdBarang() As DataTable
            ' Uses the name-and-value constructor, so each parameter's type is inferred from the
            ' SqlString value instead of being fixed to Char as in the other queries.
            Return ExecuteTable("spfm_Pemakaian_SelectByKdGudangKdLokasiKdBarang", New SqlParameter("@kdBarang", _kdBarang), New SqlParameter("@kdgudang", _kdgudang), New SqlParameter("@kdlokasi", _kdlokasi))
        End Function

		''' <summary>
		''' Lists reorder candidates for one warehouse and location over the YearMonthMin to
		''' YearMonthMax range, narrowed to kdgroup. Set the range first, for example through
		''' GetYearMonthFromPemakaian.
		''' </summary>
		Public Function SelectForReorderStatisDinamis() As DataTable

			Dim myCommand As SqlCommand = New SqlCommand()
			Dim strSP As String = "spfm_ReOrderPO_StatisDinamis"
			myCommand.CommandText = strSP
			myCommand.CommandType = CommandType.StoredProcedure

			Dim myData As DataTable = New DataTable("ROP")
			Dim myAdapter As SqlDataAdapter = New SqlDataAdapter(myCommand)

			myCommand.Connection = _mainConnection

			Try
				' Parameters are added inside the Try, so an error while building them is
				' published as well, and the function returns Nothing.
				myCommand.Parameters.Add(New SqlParameter("@yearmonthmin", SqlDbType.Char, 6, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _YearMonthMin))
				myCommand.Parameters.Add(New SqlParameter("@yearmonthmax", SqlDbType.Char, 6, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _YearMonthMax))
				myCommand.Parameters.Add(New SqlParameter("@kdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
				myCommand.Parameters.Add(New SqlParameter("@kdGudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
                myCommand.Parameters.Add(New SqlParameter("@kdgroup", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgroup))

				_mainConnection.Open()
				myAdapter.Fill(myData)

				Return myData

			Catch  ex As Exception
				DRAVANIX.Common.ExceptionManager.Publish(ex)
			Finally
				_mainConnection.Close()
				myCommand.Dispose()
				myAdapter.Dispose()
			End Try

		End Function
        Public Function SelectForReorderStatisDinamis_WithoutGroup() As DataTable

            Dim myCommand As SqlCommand = New SqlCommand()
            Dim strSP As String = "spfm_ReOrderPO_StatisDinamis_WithoutGroup"
            myCommand.CommandText = strSP
            myCommand.CommandType = CommandType.StoredProcedure

            Dim myData As DataTable = New DataTable("ROP")
            Dim myAdapter As SqlDataAdapter = New SqlDataAdapter(myCommand)

            myCommand.Connection = _mainConnection

            Try
                myCommand.Parameters.Add(New SqlParameter("@yearmonthmin", SqlDbType.Char, 6, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _YearMonthMin))
                myCommand.Parameters.Add(New SqlParameter("@yearmonthmax", SqlDbType.Char, 6, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _YearMonthMax))
                myCommand.Parameters.Add(New SqlParameter("@kdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
                myCommand.Parameters.Add(New SqlParameter("@kdGudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))

                _mainConnection.Open()
                myAdapter.Fill(myData)

                Return myData

            Catch ex As Exception
                DRAVANIX.Common.ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                myCommand.Dispose()
                myAdapter.Dispose()
            End Try

        End Function


        ''' <summary>
        ''' Picks the procedure from the trimmed mode text: "Statis", "Dinamis" or "Semua". Any
        ''' other text leaves the command text empty, so Fill throws inside the Try, the error is
        ''' published and Nothing is returned. A Nothing argument fails at Trim, before the Try, and
        ''' reaches the caller as an exception.
        ''' </summary>
        Public Function GetReorderPurchaseRequest(ByVal _strProsesROP As String) As DataTable

            Dim myCommand As SqlCommand = New SqlCommand()
            Dim strSP As String = String.Empty

            Select Case _strProsesROP.Trim
                Case "Statis"
                    strSP = "spfm_ROPPO_Statis"
                Case "Dinamis"
                    strSP = "spfm_ROPPO_Dinamis"
                Case "Semua"
                    strSP = "spfm_ROPPO_StatisDinamis"
            End Select

            myCommand.CommandText = strSP
            myCommand.CommandType = CommandType.StoredProcedure

            Dim myData As DataTable = New DataTable("ROP")
            Dim myAdapter As SqlDataAdapter = New SqlDataAdapter(myCommand)

            myCommand.Connection = _mainConnection

            Try
                ' AddWithValue infers each parameter type from the SqlString value rather than
                ' fixing it as Char(5).
                myCommand.Parameters.AddWithValue("@kdlokasi", _kdlokasi)
                myCommand.Parameters.AddWithValue("@kdGudang", _kdgudang)

                _mainConnection.Open()
                myAdapter.Fill(myData)

                Return myData

            Catch ex As Exception
                DRAVANIX.Common.ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                myCommand.Dispose()
                myAdapter.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Group variant of GetReorderPurchaseRequest: the same three mode names map to the
        ''' _ByGroup procedures, with the same outcome for other text or a Nothing argument. It also
        ''' sends kdgroup and Filter.
        ''' </summary>
        Public Function GetReorderPurchaseRequestByGroup(ByVal _strProsesROP As String) As DataTable

            Dim myCommand As SqlCommand = New SqlCommand()
            Dim strSP As String = String.Empty

            Select Case _strProsesROP.Trim
                Case "Statis"
                    strSP = "spfm_ROPPO_Statis_ByGroup"
                Case "Dinamis"
                    strSP = "spfm_ROPPO_Dinamis_ByGroup"
                Case "Semua"
                    strSP = "spfm_ROPPO_StatisDinamis_ByGroup"
            End Select

            myCommand.CommandText = strSP
            myCommand.CommandType = CommandType.StoredProcedure

            Dim myData As DataTable = New DataTable("ROP")
            Dim myAdapter As SqlDataAdapter = New SqlDataAdapter(myCommand)

            myCommand.Connection = _mainConnection

            Try
                myCommand.Parameters.AddWithValue("@kdlokasi", _kdlokasi)
                myCommand.Parameters.AddWithValue("@kdGudang", _kdgudang)
                myCommand.Parameters.AddWithValue("@kdgroup", _kdgroup)
                ' An unset Filter is a null SqlString and reaches the procedure as a database
                ' null.
                myCommand.Parameters.AddWithValue("@filter", _Filter)

                _mainConnection.Open()
                myAdapter.Fill(myData)

                Return myData

            Catch ex As Exception
                DRAVANIX.Common.ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                myCommand.Dispose()
                myAdapter.Dispose()
            End Try



        End Function


        ''' <summary>
        ''' This setter, like those of KdGudang, KdLokasi, Filter, bulan and kdgroup, throws
        ''' ArgumentOutOfRangeException on a null SqlString. A code can be replaced through its
        ''' property but not cleared.
        ''' </summary>
        Public Property kdBarang() As SqlTypes.SqlString
            Set(ByVal Value As SqlTypes.SqlString)
                If (Value.IsNull) Then
                    Throw New ArgumentOutOfRangeException("kdBarang", "kdBarang code can't be NULL")
                End If

                _kdBarang = Value
            End Set

            Get
                Return _kdBarang
            End Get
        End Property
        Public Property KdGudang() As SqlTypes.SqlString
            Set(ByVal Value As SqlTypes.SqlString)
                If (Value.IsNull) Then
                    Throw New ArgumentOutOfRangeException("KdGudang", "KdGudang code can't be NULL")
                End If

                _kdgudang = Value
            End Set

            Get
                Return _kdgudang
            End Get
        End Property
        Public Property KdLokasi() As SqlTypes.SqlString
            Set(ByVal Value As SqlTypes.SqlString)
                If (Value.IsNull) Then
                    Throw New ArgumentOutOfRangeException("KdLokasi", "KdLokasi code can't be NULL")
                End If

                _kdlokasi = Value
            End Set

            Get
                Return _kdlokasi
            End Get
        End Property

        Public Property Filter() As SqlTypes.SqlString
            Set(ByVal Value As SqlTypes.SqlString)
                If (Value.IsNull) Then
                    Throw New ArgumentOutOfRangeException("KdLokasi", "KdLokasi code can't be NULL")
                End If

                _Filter = Value
            End Set

            Get
                Return _Filter
            End Get
        End Property

        ''' <summary>
        ''' The getter does not return the stored text. It maps "1" to "12" to month names, so "3"
        ''' gives "Maret". Text such as "03", "13" or a null matches no case, so the getter ends
        ''' without a Return and yields a default SqlString, which is null. The setter stores raw
        ''' text and rejects null.
        ''' </summary>
        Public Property bulan() As SqlTypes.SqlString

            Get
                Dim result As SqlTypes.SqlString
                Dim tempString As String = _bulan.ToString()

                Select Case tempString
                    Case "1"
                        result = New SqlTypes.SqlString("Januari")
                        Return result
                    Case "2"
                        result = New SqlTypes.SqlString("Februari")
                        Return result
                    Case "3"
                        result = New SqlTypes.SqlString("Maret")
                        Return result
                    Case "4"
                        result = New SqlTypes.SqlString("April")
                        Return result
                    Case "5"
                        result = New SqlTypes.SqlString("Mei")
                        Return result
                    Case "6"
                        result = New SqlTypes.SqlString("Juni")
                        Return result
                    Case "7"
                        result = New SqlTypes.SqlString("Juli")
                        Return result
                    Case "8"
                        result = New SqlTypes.SqlString("Agustus")
                        Return result
                    Case "9"
                        result = New SqlTypes.SqlString("September")
                        Return result
                    Case "10"
                        result = New SqlTypes.SqlString("Oktober")
                        Return result
                    Case "11"
                        result = New SqlTypes.SqlString("November")
                        Return result
                    Case "12"
                        result = New SqlTypes.SqlString("Desember")
                        Return result
                End Select
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If (Value.IsNull) Then
                    Throw New ArgumentOutOfRangeException("bulan", "bulan name can't be NULL")
                End If

                _bulan = Value
            End Set

        End Property

        ''' <summary>
        ''' Unlike the code properties, tahun and the remaining setters accept null values as they
        ''' are.
        ''' </summary>
        Public Property tahun() As SqlTypes.SqlString
            Set(ByVal Value As SqlTypes.SqlString)
                _tahun = Value
            End Set

            Get
                Return _tahun
            End Get
        End Property

        Public Property pemakaian() As SqlTypes.SqlDouble
            Set(ByVal Value As SqlTypes.SqlDouble)
                _pemakaian = Value
            End Set

            Get
                Return _pemakaian
            End Get
        End Property


        Public Property Lupdate() As SqlTypes.SqlDateTime
            Set(ByVal Value As SqlTypes.SqlDateTime)
                _lupdate = Value
            End Set

            Get
                Return _lupdate
            End Get
        End Property

        Public Property updater() As SqlTypes.SqlString
            Set(ByVal Value As SqlTypes.SqlString)
                _updater = Value
            End Set

            Get
                Return _updater
            End Get
        End Property

        ''' <summary>
        ''' Expected as yyyyMM text. ProsesHistoryBulanan takes the first four characters of the
        ''' trimmed value as the year and the last two as the month.
        ''' </summary>
        Public Property YearMonth() As SqlTypes.SqlString
            Set(ByVal Value As SqlTypes.SqlString)
                _YearMonth = Value
            End Set

            Get
                Return _YearMonth
            End Get
        End Property

        ''' <summary>
        ''' Filled by GetYearMonthFromPemakaian or set here directly. Both reorder-list queries send
        ''' it as Char(6).
        ''' </summary>
        Public Property YearMonthMax() As SqlTypes.SqlString
            Set(ByVal Value As SqlTypes.SqlString)
                _YearMonthMax = Value
            End Set

            Get
                Return _YearMonthMax
            End Get
        End Property

        ''' <summary>
        ''' Lower end of that range, filled and sent the same way as YearMonthMax.
        ''' </summary>
        Public Property YearMonthMin() As SqlTypes.SqlString
            Set(ByVal Value As SqlTypes.SqlString)
                _YearMonthMin = Value
            End Set

            Get
                Return _YearMonthMin
            End Get
        End Property

        Public Property Periode() As SqlTypes.SqlString
            Set(ByVal Value As SqlTypes.SqlString)
                _Periode = Value
            End Set

            Get
                Return _Periode
            End Get
        End Property

        ''' <summary>
        ''' Sent only by Insert and Update, and kept apart from the narrower _Pemakaian writes,
        ''' which leave quantities and prices out.
        ''' </summary>
        Public Property QtyAwal() As SqlTypes.SqlDouble
            Set(ByVal Value As SqlTypes.SqlDouble)
                _QtyAwal = Value
            End Set

            Get
                Return _QtyAwal
            End Get
        End Property

        Public Property QtyMasuk() As SqlTypes.SqlDouble
            Set(ByVal Value As SqlTypes.SqlDouble)
                _QtyMasuk = Value
            End Set

            Get
                Return _QtyMasuk
            End Get
        End Property

        Public Property QtyKeluar() As SqlTypes.SqlDouble
            Set(ByVal Value As SqlTypes.SqlDouble)
                _QtyKeluar = Value
            End Set

            Get
                Return _QtyKeluar
            End Get
        End Property

        ''' <summary>
        ''' Not checked against QtyAwal + QtyMasuk - QtyKeluar when set. ProsesHistoryBulanan
        ''' derives that sum itself and does not use this property.
        ''' </summary>
        Public Property QtyAkhir() As SqlTypes.SqlDouble
            Set(ByVal Value As SqlTypes.SqlDouble)
                _QtyAkhir = Value
            End Set

            Get
                Return _QtyAkhir
            End Get
        End Property

        ''' <summary>
        ''' Sent as Money with four decimal places by Insert and Update.
        ''' </summary>
        Public Property Hpr() As SqlTypes.SqlMoney
            Set(ByVal Value As SqlTypes.SqlMoney)
                _Hpr = Value
            End Set

            Get
                Return _Hpr
            End Get
        End Property

        Public Property HargaDsr() As SqlTypes.SqlMoney
            Set(ByVal Value As SqlTypes.SqlMoney)
                _Hargadsr = Value
            End Set

            Get
                Return _Hargadsr
            End Get
        End Property

        Public Property DayLength() As Integer
            Set(ByVal Value As Integer)
                _DayLength = Value
            End Set

            Get
                Return _DayLength
            End Get
        End Property
        ''' <summary>
        ''' Read by SelectForReorderStatisDinamis and GetReorderPurchaseRequestByGroup; a null value
        ''' is rejected like the other codes.
        ''' </summary>
        Public Property kdgroup() As SqlTypes.SqlString
            Set(ByVal Value As SqlTypes.SqlString)
                If (Value.IsNull) Then
                    Throw New ArgumentOutOfRangeException("kdgroup", "kdgroup code can't be NULL")
                End If

                _kdgroup = Value
            End Set

            Get
                Return _kdgroup
            End Get
        End Property
    End Class

End Namespace
