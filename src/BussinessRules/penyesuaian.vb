' Holds one stock adjustment record, for an item at a warehouse location, in SqlTypes fields and
' moves it to and from SQL Server through stored procedures. Callers set the key or filter
' properties first, then call Insert, Update, Delete or one of the select and check methods; each
' of these reads only the fields it needs as parameters. SelectOne, GetMaxNoAdjust and
' NewTransactionNumber work the other way and build values from rows returned by the database.
' Each method that builds its own SqlCommand opens the inherited connection and closes it in
' Finally. These methods publish errors instead of throwing them, so a failure shows up as False,
' Nothing or a default value.
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports System.Text
Imports DRAVANIX.Common

Namespace BussinessRules
Public Class penyesuaian
Inherits BRInteractionBase

#Region " Class Member Declarations "
	''' <summary>
	''' Backing fields for the properties below. They are sent as stored-procedure parameters and
	''' refilled by SelectOne. Until a setter or SelectOne assigns them, they hold the default
	''' SqlTypes value.
	''' </summary>
	Private _noadjust, _kdgudang, _kdlokasi, _kdbarang, _satadjust, _ketadjust, _expired, _ketopname, _status, _updater, _satnow As SqlTypes.SqlString
    Private _nama, _catatan As SqlTypes.SqlString
	Private _qtyadjust, _qtynow, _harganow As SqlTypes.SqlDouble
	Private _tgadjust, _lupdate1 As SqlTypes.SqlDateTime
	''' <summary>
	''' Of these two flags, only StOpname is sent by Insert, Update and GetMaxNoAdjust. Posting is
	''' only read back by SelectOne and is never written to the database by this class.
	''' </summary>
	Private _stopname, _posting As SqlTypes.SqlBoolean
	Private _Ex As Exception
#End Region

#Region " Class Property Declarations "
    'tambahan untuk nouadjust baru
    Default Public Overloads ReadOnly Property NewTransactionNumber(ByVal awalan As String, ByVal stopname As Boolean, ByVal tglTrans As Date) As SqlTypes.SqlString
        Get
            ' As the default, read-only, parameterised property, it is read as obj(awalan,
            ' stopname, tglTrans). It asks the max-number procedure for the highest existing
            ' number and builds the next one. The result is the trimmed prefix, then the two-digit
            ' year of tglTrans, then a counter of at least six digits. If no row comes back, or if
            ' any step throws, the returned SqlString stays at its default value and no error
            ' reaches the caller.
            Dim intResultNoPO As SqlTypes.SqlString
            Dim adapter As SqlClient.SqlDataAdapter
            Dim command As New SqlClient.SqlCommand
            Dim strResultNoPO As String
            Dim recentNumber As String
            Dim strTemp As New StringBuilder

            command.CommandText = "spfm_Adjustment_GetMaxNoAdjust"
            command.CommandType = CommandType.StoredProcedure

            Dim table As New DataTable("fm_adjust")
            adapter = New SqlClient.SqlDataAdapter(command)
            command.Connection = _mainConnection

            Try
                ' The date, the stock-opname flag and the prefix are the filters the procedure
                ' uses. The prefix parameter is sized at two characters.
                command.Parameters.Add(New SqlClient.SqlParameter("@datgltrans", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, tglTrans))
                command.Parameters.Add(New SqlClient.SqlParameter("@bstopname", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, stopname))
                command.Parameters.Add(New SqlClient.SqlParameter("@snoadjust", SqlDbType.Char, 2, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, awalan))

                ' The adapter is filled while the connection is open. The Finally block below
                ' closes it again whether or not Fill succeeds.
                _mainConnection.Open()

                adapter.Fill(table)

                If table.Rows.Count > 0 Then
                    ' noAdjustMax is the highest number the procedure found. Only its last six
                    ' characters are used as the running counter.
                    recentNumber = CStr(table.Rows(0).Item("noAdjustMax"))

                    If Len(Trim(recentNumber)) > 0 Then
                        ' For a recentNumber such as "AD09000041", Right(…, 6) gives "000041", and
                        ' CInt gives 41. Adding one gives 42, and "0#####" pads this to "000042",
                        ' so the result is "AD" + yy + "000042". A counter of 999999 becomes
                        ' 1000000 and is written with seven digits. If those six characters are
                        ' not numeric, CInt throws and the Catch publishes the error.
                        strResultNoPO = Trim(awalan) & Format(tglTrans, "yy") & Format(CInt(Right(recentNumber.Trim, 6)) + 1, "0#####")
                    Else
                        ' An empty or blank max number means no earlier number matched, so the
                        ' counter starts at "000001".
                        strResultNoPO = Trim(awalan) & Format(tglTrans, "yy") & Format(1, "0#####")
                    End If
                    intResultNoPO = New SqlTypes.SqlString(strResultNoPO)
                    NewTransactionNumber = intResultNoPO
                Else
                    ' With no rows, the property is never assigned, so the caller receives the
                    ' default SqlString.
                    Exit Try
                End If
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                ' The connection is closed and the command and adapter are disposed on every path,
                ' including the Exit Try and Catch paths.
                _mainConnection.Close()
                command.Dispose()
                adapter.Dispose()
            End Try
        End Get
    End Property
	''' <summary>
	''' This and the following setters reject a Null SqlType with ArgumentOutOfRangeException. A
	''' property can still be Null if it was never assigned, because the backing field starts at its
	''' default value.
	''' </summary>
	Public Property NoAdjust() As SqlTypes.SqlString
		Get
			Return _noadjust
		End Get
		Set(ByVal Value As SqlTypes.SqlString)
			If Value.IsNull Then
				Throw New ArgumentOutOfRangeException("NoAdjust", "NoAdjust can't be NULL")
			End If
			_noadjust = Value
		End Set
	End Property
	Public Property TgAdjust() As SqlTypes.SqlDateTime
		Get
			Return _tgadjust
		End Get
		Set(ByVal Value As SqlTypes.SqlDateTime)
			If Value.IsNull Then
				Throw New ArgumentOutOfRangeException("TgAdjust", "TgAdjust can't be NULL")
			End If
			_tgadjust = Value
		End Set
	End Property
	Public Property KdGudang() As SqlTypes.SqlString
		Get
			Return _kdgudang
		End Get
		Set(ByVal Value As SqlTypes.SqlString)
			If Value.IsNull Then
				Throw New ArgumentOutOfRangeException("KdGudang", "KdGudang can't be NULL")
			End If
			_kdgudang = Value
		End Set
	End Property
	Public Property KdLokasi() As SqlTypes.SqlString
		Get
			Return _kdlokasi
		End Get
		Set(ByVal Value As SqlTypes.SqlString)
			If Value.IsNull Then
				Throw New ArgumentOutOfRangeException("KdLokasi", "KdLokasi can't be NULL")
			End If
			_kdlokasi = Value
		End Set
	End Property
	Public Property KdBarang() As SqlTypes.SqlString
		Get
			Return _kdbarang
		End Get
		Set(ByVal Value As SqlTypes.SqlString)
			If Value.IsNull Then
				Throw New ArgumentOutOfRangeException("KdBarang", "KdBarang can't be NULL")
			End If
			_kdbarang = Value
		End Set
	End Property
	Public Property QtyAdjust() As SqlTypes.SqlDouble
		Get
			Return _qtyadjust
		End Get
		Set(ByVal Value As SqlTypes.SqlDouble)
			If Value.IsNull Then
				Throw New ArgumentOutOfRangeException("QtyAdjust", "QtyAdjust can't be NULL")
			End If
			_qtyadjust = Value
		End Set
	End Property
	Public Property SatAdjust() As SqlTypes.SqlString
		Get
			Return _satadjust
		End Get
		Set(ByVal Value As SqlTypes.SqlString)
			If Value.IsNull Then
				Throw New ArgumentOutOfRangeException("SatAdjust", "SatAdjust can't be NULL")
			End If
			_satadjust = Value
		End Set
	End Property
	Public Property Expired() As SqlTypes.SqlString
		Get
			Return _expired
		End Get
		Set(ByVal Value As SqlTypes.SqlString)
			If Value.IsNull Then
				Throw New ArgumentOutOfRangeException("Expired", "Expired can't be NULL")
			End If
			_expired = Value
		End Set
	End Property
	Public Property KetAdjust() As SqlTypes.SqlString
		Get
			Return _ketadjust
		End Get
		Set(ByVal Value As SqlTypes.SqlString)
			If Value.IsNull Then
				Throw New ArgumentOutOfRangeException("KetAdjust", "KetAdjust can't be NULL")
			End If
			_ketadjust = Value
		End Set
	End Property
	Public Property KetOpname() As SqlTypes.SqlString
		Get
			Return _ketopname
		End Get
		Set(ByVal Value As SqlTypes.SqlString)
			If Value.IsNull Then
				Throw New ArgumentOutOfRangeException("KetOpname", "KetOpname can't be NULL")
			End If
			_ketopname = Value
		End Set
	End Property
	Public Property Status() As SqlTypes.SqlString
		Get
			Return _status
		End Get
		Set(ByVal Value As SqlTypes.SqlString)
			If Value.IsNull Then
				Throw New ArgumentOutOfRangeException("Status", "Status can't be NULL")
			End If
			_status = Value
		End Set
	End Property
	Public Property Lupdate1() As SqlTypes.SqlDateTime
		Get
			Return _lupdate1
		End Get
		Set(ByVal Value As SqlTypes.SqlDateTime)
			If Value.IsNull Then
				Throw New ArgumentOutOfRangeException("Lupdate1", "Lupdate1 can't be NULL")
			End If
			_lupdate1 = Value
		End Set
	End Property
	''' <summary>
	''' StOpname, Posting and Catatan are the only properties whose setters accept Null values.
	''' </summary>
	Public Property StOpname() As SqlTypes.SqlBoolean
		Get
			Return _stopname
		End Get
		Set(ByVal Value As SqlTypes.SqlBoolean)
			_stopname = Value
		End Set
	End Property
	Public Property QtyNow() As SqlTypes.SqlDouble
		Get
			Return _qtynow
		End Get
		Set(ByVal Value As SqlTypes.SqlDouble)
			If Value.IsNull Then
				Throw New ArgumentOutOfRangeException("QtyNow", "QtyNow can't be NULL")
			End If
			_qtynow = Value
		End Set
	End Property
	Public Property SatNow() As SqlTypes.SqlString
		Get
			Return _satnow
		End Get
		Set(ByVal Value As SqlTypes.SqlString)
			If Value.IsNull Then
				Throw New ArgumentOutOfRangeException("SatNow", "SatNow can't be NULL")
			End If
			_satnow = Value
		End Set
	End Property
	Public Property HargaNow() As SqlTypes.SqlDouble
		Get
			Return _harganow
		End Get
		Set(ByVal Value As SqlTypes.SqlDouble)
			If Value.IsNull Then
				Throw New ArgumentOutOfRangeException("HargaNow", "HargaNow can't be NULL")
			End If
			_harganow = Value
		End Set
	End Property
	Public Property Posting() As SqlTypes.SqlBoolean
		Get
			Return _posting
		End Get
		Set(ByVal Value As SqlTypes.SqlBoolean)
			_posting = Value
		End Set
	End Property
	Public Property Updater() As SqlTypes.SqlString
		Get
			Return _updater
		End Get
		Set(ByVal Value As SqlTypes.SqlString)
			If Value.IsNull Then
				Throw New ArgumentOutOfRangeException("Updater", "Updater can't be NULL")
			End If
			_updater = Value
		End Set
	End Property
	Public Property Nama() As SqlTypes.SqlString
		Get
			Return _nama
		End Get
		Set(ByVal Value As SqlTypes.SqlString)
			If Value.IsNull Then
				Throw New ArgumentOutOfRangeException("Nama", "Nama can't be NULL")
			End If
			_nama = Value
		End Set
	End Property
	Public Property Catatan() As SqlTypes.SqlString
		Get
			Return _catatan
		End Get
		Set(ByVal Value As SqlTypes.SqlString)
			_catatan = Value
		End Set
	End Property
#End Region

#Region " Class Construction "
    ''' <summary>
    ''' The parameterless constructor leaves ConnectionString unset, so the caller must assign it
    ''' before any database method runs.
    ''' </summary>
    Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' This constructor hands the given connection string to the inherited ConnectionString
    ''' property.
    ''' </summary>
    Sub New(ByVal strConnectionString As String)
        MyBase.New()
        Me.ConnectionString = strConnectionString
    End Sub
#End Region

#Region " Class Method Declarations "
    ''' <summary>
    ''' Sends all eighteen record fields to the insert procedure, in the same order and with the
    ''' same sizes that Update uses. It returns True only if ExecuteNonQuery completes. Otherwise it
    ''' returns the Boolean default, False, after the exception has been published.
    ''' </summary>
    Public Overrides Function Insert() As Boolean
        Dim command As New SqlClient.SqlCommand

        command.CommandText = "spfm_Adjustment_Insert"
        command.CommandType = CommandType.StoredProcedure
        command.Connection = _mainConnection

        Try
            ' Each parameter passes the SqlTypes field directly. Char sizes such as 10 for the
            ' number and 5 for warehouse and location must match the procedure's declared sizes.
            command.Parameters.Add(New SqlClient.SqlParameter("@snoadjust", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noadjust))
            command.Parameters.Add(New SqlClient.SqlParameter("@datgadjust", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tgadjust))
            command.Parameters.Add(New SqlClient.SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
            command.Parameters.Add(New SqlClient.SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
            command.Parameters.Add(New SqlClient.SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdbarang))
            command.Parameters.Add(New SqlClient.SqlParameter("@fqtyadjust", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtyadjust))
            command.Parameters.Add(New SqlClient.SqlParameter("@ssatadjust", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _satadjust))
            ' Expired is a string field, and it is sent as an eight-character Char value even
            ' though the parameter name starts with "da".
            command.Parameters.Add(New SqlClient.SqlParameter("@daexpired", SqlDbType.Char, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _expired))
            command.Parameters.Add(New SqlClient.SqlParameter("@sketadjust", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _ketadjust))
            command.Parameters.Add(New SqlClient.SqlParameter("@sketopname", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _ketopname))
            command.Parameters.Add(New SqlClient.SqlParameter("@sstatus", SqlDbType.Char, 1, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _status))
            command.Parameters.Add(New SqlClient.SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _lupdate1))
            command.Parameters.Add(New SqlClient.SqlParameter("@bstopname", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _stopname))
            command.Parameters.Add(New SqlClient.SqlParameter("@fqtynow", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtynow))
            command.Parameters.Add(New SqlClient.SqlParameter("@ssatnow", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _satnow))
            command.Parameters.Add(New SqlClient.SqlParameter("@fharganow", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _harganow))
            command.Parameters.Add(New SqlClient.SqlParameter("@catatan", SqlDbType.Char, 250, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _catatan))
            command.Parameters.Add(New SqlClient.SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))

            ' The connection is opened only after every parameter is added. An exception while
            ' building the parameters therefore skips the open and still runs the Close in
            ' Finally.
            _mainConnection.Open()
            command.ExecuteNonQuery()
            Insert = True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            command.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Update works like Insert, with the same eighteen parameters, and NoAdjust identifies the row
    ''' to change. It returns False when an exception is published.
    ''' </summary>
    Public Overrides Function Update() As Boolean
        Dim command As New SqlClient.SqlCommand

        command.CommandText = "spfm_Adjustment_Update"
        command.CommandType = CommandType.StoredProcedure
        command.Connection = _mainConnection

        Try
            command.Parameters.Add(New SqlClient.SqlParameter("@snoadjust", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noadjust))
            command.Parameters.Add(New SqlClient.SqlParameter("@datgadjust", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tgadjust))
            command.Parameters.Add(New SqlClient.SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
            command.Parameters.Add(New SqlClient.SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
            command.Parameters.Add(New SqlClient.SqlParameter("@skdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdbarang))
            command.Parameters.Add(New SqlClient.SqlParameter("@fqtyadjust", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtyadjust))
            command.Parameters.Add(New SqlClient.SqlParameter("@ssatadjust", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _satadjust))
            command.Parameters.Add(New SqlClient.SqlParameter("@daexpired", SqlDbType.Char, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _expired))
            command.Parameters.Add(New SqlClient.SqlParameter("@sketadjust", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _ketadjust))
            command.Parameters.Add(New SqlClient.SqlParameter("@sketopname", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _ketopname))
            command.Parameters.Add(New SqlClient.SqlParameter("@sstatus", SqlDbType.Char, 1, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _status))
            command.Parameters.Add(New SqlClient.SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _lupdate1))
            command.Parameters.Add(New SqlClient.SqlParameter("@bstopname", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _stopname))
            command.Parameters.Add(New SqlClient.SqlParameter("@fqtynow", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtynow))
            command.Parameters.Add(New SqlClient.SqlParameter("@ssatnow", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _satnow))
            command.Parameters.Add(New SqlClient.SqlParameter("@fharganow", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _harganow))
            command.Parameters.Add(New SqlClient.SqlParameter("@catatan", SqlDbType.Char, 250, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _catatan))
            command.Parameters.Add(New SqlClient.SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))

            _mainConnection.Open()
            command.ExecuteNonQuery()
            Update = True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            command.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Delete needs only NoAdjust to be set. It returns True when the procedure runs without error,
    ''' which is not the same as a row having been removed.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        Dim command As New SqlClient.SqlCommand
        command.CommandText = "spfm_Adjustment_Delete"
        command.CommandType = CommandType.StoredProcedure
        command.Connection = _mainConnection
        Try
            command.Parameters.Add(New SqlClient.SqlParameter("@snoadjust", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noadjust))
            _mainConnection.Open()
            command.ExecuteNonQuery()
            Delete = True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            command.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Returns every adjustment row in a table named fm_adjust. The table is assigned only after
    ''' Fill succeeds, so a published error leaves the result as Nothing.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable
        Dim command As New SqlClient.SqlCommand
        command.CommandText = "spfm_Adjustment_SelectAll"
        command.CommandType = CommandType.StoredProcedure
        Dim table As New DataTable("fm_adjust")
        Dim adapter As New SqlClient.SqlDataAdapter(command)
        command.Connection = _mainConnection
        Try
            _mainConnection.Open()
            adapter.Fill(table)
            SelectAll = table
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            command.Dispose()
            adapter.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Loads the row of the current NoAdjust into the fields. Returns the table, empty when no row
    ''' matches, or Nothing when an error was published.
    ''' </summary>
    Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        ' NoAdjust must be set before the call, because it is the only key passed to the
        ' procedure.
        Dim table As DataTable = ExecuteTable("spfm_Adjustment_SelectOne", New SqlClient.SqlParameter("@snoadjust", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noadjust))
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            With table.Rows(0)
                ' Each column is copied only when it is not DBNull. A null column therefore leaves
                ' the field with whatever value it held before the call, not with Null.
                If Not IsDBNull(.Item("noadjust")) Then _noadjust = CStr(.Item("noadjust"))
                If Not IsDBNull(.Item("tgadjust")) Then _tgadjust = CDate(.Item("tgadjust"))
                If Not IsDBNull(.Item("kdgudang")) Then _kdgudang = CStr(.Item("kdgudang"))
                If Not IsDBNull(.Item("kdlokasi")) Then _kdlokasi = CStr(.Item("kdlokasi"))
                If Not IsDBNull(.Item("kdbarang")) Then _kdbarang = CStr(.Item("kdbarang"))
                If Not IsDBNull(.Item("qtyadjust")) Then _qtyadjust = CDbl(.Item("qtyadjust"))
                If Not IsDBNull(.Item("satadjust")) Then _satadjust = CStr(.Item("satadjust"))
                If Not IsDBNull(.Item("expired")) Then _expired = CStr(.Item("expired"))
                If Not IsDBNull(.Item("ketadjust")) Then _ketadjust = CStr(.Item("ketadjust"))
                If Not IsDBNull(.Item("ketopname")) Then _ketopname = CStr(.Item("ketopname"))
                If Not IsDBNull(.Item("status")) Then _status = CStr(.Item("status"))
                If Not IsDBNull(.Item("lupdate1")) Then _lupdate1 = CDate(.Item("lupdate1"))
                If Not IsDBNull(.Item("stopname")) Then _stopname = CBool(.Item("stopname"))
                If Not IsDBNull(.Item("qtynow")) Then _qtynow = CDbl(.Item("qtynow"))
                If Not IsDBNull(.Item("satnow")) Then _satnow = CStr(.Item("satnow"))
                If Not IsDBNull(.Item("harganow")) Then _harganow = CDbl(.Item("harganow"))
                If Not IsDBNull(.Item("catatan")) Then _catatan = CStr(.Item("catatan"))
                If Not IsDBNull(.Item("updater")) Then _updater = CStr(.Item("updater"))
                ' Posting is always overwritten, even when the column is null, because it goes
                ' through ProcessNull.GetBoolean instead of the IsDBNull guard used for the other
                ' columns.
                _posting = ProcessNull.GetBoolean(.Item("posting"))
            End With
        End If
        Return table
    End Function

    'Notes: tambah tanggal
    Public Function SelectByGudangLokasiTglNotPosted() As DataTable
        ' Lists stock-opname check rows that are not yet posted for the current KdGudang and
        ' KdLokasi. TgAdjust is used as the date filter. The method returns Nothing if an error is
        ' published.
        Dim command As New SqlClient.SqlCommand
        command.CommandText = "spfm_StockOpnameCheckList_SelectNotPosted"
        command.CommandType = CommandType.StoredProcedure
        Dim table As New DataTable("stockopname")
        Dim adapter As New SqlClient.SqlDataAdapter(command)
        command.Connection = _mainConnection

        Try
            command.Parameters.Add(New SqlClient.SqlParameter("@kdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
            command.Parameters.Add(New SqlClient.SqlParameter("@kdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
            command.Parameters.Add(New SqlClient.SqlParameter("@tanggal", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tgadjust))

            _mainConnection.Open()
            adapter.Fill(table)
            SelectByGudangLokasiTglNotPosted = table
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            command.Dispose()
            adapter.Dispose()
        End Try
    End Function

    Public Function SelectForGridCheckAllItem() As DataTable
        Dim command As New SqlClient.SqlCommand
        command.CommandText = "spfm_StockOpnameCheckList_SelectForGridCheckAllItem"
        command.CommandType = CommandType.StoredProcedure
        Dim table As New DataTable("inisialisasi")
        Dim adapter As New SqlClient.SqlDataAdapter(command)
        command.Connection = _mainConnection

        Try
            command.Parameters.Add(New SqlClient.SqlParameter("@kdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
            command.Parameters.Add(New SqlClient.SqlParameter("@kdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
            command.Parameters.Add(New SqlClient.SqlParameter("@nama", SqlDbType.Char, 1, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nama))

            _mainConnection.Open()
            adapter.Fill(table)
            SelectForGridCheckAllItem = table
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            command.Dispose()
            adapter.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' This method takes the same three inputs as SelectForGridCheckAllItem but calls the
    ''' single-item grid procedure. The result table has the same name, "inisialisasi".
    ''' </summary>
    Public Function SelectForGridCheckItem() As DataTable
        Dim command As New SqlClient.SqlCommand
        command.CommandText = "spfm_StockOpnameCheckList_SelectForGridCheckItem"
        command.CommandType = CommandType.StoredProcedure
        Dim table As New DataTable("inisialisasi")
        Dim adapter As New SqlClient.SqlDataAdapter(command)
        command.Connection = _mainConnection

        Try
            command.Parameters.Add(New SqlClient.SqlParameter("@kdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
            command.Parameters.Add(New SqlClient.SqlParameter("@kdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
            command.Parameters.Add(New SqlClient.SqlParameter("@nama", SqlDbType.Char, 1, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nama))

            _mainConnection.Open()
            adapter.Fill(table)
            SelectForGridCheckItem = table
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            command.Dispose()
            adapter.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' The highest adjustment number starting with NoAdjust (e.g. "AD%") for stock-opname flag
    ''' StOpname; the first row fills NoAdjust.
    ''' </summary>
    Public Function GetMaxNoAdjust(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        ' Unlike NewTransactionNumber, this passes no date, and it takes the prefix from the
        ' current NoAdjust instead of from a parameter. It relies on ExecuteTable for the
        ' connection and for error handling. It also replaces NoAdjust with the returned maximum,
        ' so the prefix set before the call is lost.
        Dim table As DataTable = ExecuteTable("spfm_Adjustment_GetMaxNoAdjust", New SqlParameter("@bstopname", _stopname), New SqlParameter("@snoadjust", _noadjust))
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then _noadjust = ProcessNull.GetString(table.Rows(0)("noAdjustMax"))
        Return table
    End Function

    ''' <summary>
    ''' Returns the search list of stock-opname rows without any filter parameters. The method
    ''' returns Nothing if an error is published.
    ''' </summary>
    Public Function SelectForSearchList() As DataTable
        Dim command As New SqlClient.SqlCommand
        command.CommandText = "spfm_StockOpnameCheckList_ListSearch"
        command.CommandType = CommandType.StoredProcedure
        Dim table As New DataTable("stockopname")
        Dim adapter As New SqlClient.SqlDataAdapter(command)
        command.Connection = _mainConnection
        Try
            _mainConnection.Open()
            adapter.Fill(table)
            SelectForSearchList = table
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            command.Dispose()
            adapter.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Returns True when at least one unposted row exists for the item KdBarang at KdGudang and
    ''' KdLokasi on TgAdjust. An empty result and a published error both return False.
    ''' </summary>
    Public Function If_ItemByGudangLokasiTglNotPosted_Exists() As Boolean
        Dim command As New SqlClient.SqlCommand
        command.CommandText = "spfm_StockOpnameCheckList_SelectNotPostedByItem"
        command.CommandType = CommandType.StoredProcedure
        Dim table As New DataTable("stockopname")
        Dim adapter As New SqlClient.SqlDataAdapter(command)
        command.Connection = _mainConnection

        Try
            command.Parameters.Add(New SqlClient.SqlParameter("@kdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
            command.Parameters.Add(New SqlClient.SqlParameter("@kdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
            command.Parameters.Add(New SqlClient.SqlParameter("@kdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdbarang))
            command.Parameters.Add(New SqlClient.SqlParameter("@tanggal", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tgadjust))

            _mainConnection.Open()
            adapter.Fill(table)
            ' Any row at all counts as a match. The row contents are not checked.
            If table.Rows.Count > 0 Then
                If_ItemByGudangLokasiTglNotPosted_Exists = True
            Exit Try
            End If
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            command.Dispose()
            adapter.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Returns True when the procedure returns any row for the current KdBarang, KdGudang and
    ''' KdLokasi. It returns False for an empty result or a published error.
    ''' </summary>
    Public Function _IfHistoryExist() As Boolean
        Dim command As New SqlClient.SqlCommand
        command.CommandText = "spfm_Adjustment_IfHistoryExist"
        command.CommandType = CommandType.StoredProcedure
        Dim table As New DataTable("inisialisasi")
        Dim adapter As New SqlClient.SqlDataAdapter(command)
        command.Connection = _mainConnection

        Try
            command.Parameters.Add(New SqlClient.SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdbarang))
            command.Parameters.Add(New SqlClient.SqlParameter("@skdGudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
            command.Parameters.Add(New SqlClient.SqlParameter("@skdLokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))

            _mainConnection.Open()
            adapter.Fill(table)
            If table.Rows.Count > 0 Then
                _IfHistoryExist = True
                Exit Try
            End If
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            command.Dispose()
            adapter.Dispose()
            ' The table is only used to count rows, so it is disposed here along with the command
            ' and adapter, unlike in the other select methods, which return their table.
            table.Dispose()
        End Try
    End Function

#End Region
End Class
End Namespace
