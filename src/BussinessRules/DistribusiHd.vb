' Holds one distribution header record in private SqlTypes fields and moves it to and from SQL
' Server through stored procedures over the base class's _mainConnection. Callers fill the fields
' through the properties, most of whose setters refuse Null, then call Insert or Update, which
' send every header field except Posting, or Delete, which sends only nodistribusi. SelectOne and
' SelectItemTanpaFaktor work the other way: they run a procedure for the current nodistribusi
' through the base ExecuteTable and copy the first row back into the fields. Each of the other
' commands opens the shared connection, runs, and closes it in Finally, so a second call on the
' same instance while one is running would find the connection already open. The default indexed
' property builds the next distribution number for a given date.
Imports System.Text
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.Common
Namespace BussinessRules
''' <summary>
''' A value read back by SelectOne replaces a field only when its column is not DBNull, so fields
''' can keep values from an earlier load or from the setters.
''' </summary>
Public Class DistribusiHd
    Inherits BRInteractionBase
#Region "/// Member Variables ///"
    ''' <summary>
    ''' Key of the header and the only parameter of Delete, SelectOne and SelectItemTanpaFaktor,
    ''' declared as Char(10) in each call that sizes it.
    ''' </summary>
    Private _nodistribusi As SqlString
    ''' <summary>
    ''' Declared as Char(1) in Insert and Update; its setter does not refuse Null.
    ''' </summary>
    Private _tipe As SqlString
    ''' <summary>
    ''' Declared as Char(5) in Insert and Update.
    ''' </summary>
    Private _keterangan As SqlString
    ''' <summary>
    ''' The codes form two pairs, gudangid with lokasiid and gudangid2 with lokasiid2, each sent as
    ''' its own Char(5) parameter.
    ''' </summary>
    Private _gudangid As SqlString
    Private _lokasiid As SqlString
    Private _gudangid2 As SqlString
    Private _lokasiid2 As SqlString
    Private _updater As SqlString
    Private _tgldistribusi As SqlDateTime
    Private _lupdate1 As SqlDateTime
    ''' <summary>
    ''' Read by SelectOne but sent by neither Insert nor Update, so changing Posting does not reach
    ''' the stored row through this class.
    ''' </summary>
    Private _posting As SqlBoolean
    ''' <summary>
    ''' Sent as Float by Insert and Update.
    ''' </summary>
    Private _fppn As SqlDouble
    ''' <summary>
    ''' Filled only by SelectItemTanpaFaktor from its first row; no write command sends it or
    ''' _nmbarang.
    ''' </summary>
    Private _kdbarang As SqlString
    Private _nmbarang As SqlString

#End Region

#Region "/// Constructor / Destructor ///"
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Sets the base ConnectionString at construction; the parameterless constructor leaves that to
    ''' the caller.
    ''' </summary>
    Public Sub New(ByVal strConnectionString As String)
        MyBase.New()
        ConnectionString = strConnectionString
    End Sub
#End Region

    ''' <summary>
    ''' Sends the header fields to spfm_DistribusiHD_Insert and returns True once the procedure
    ''' runs; on any exception the error is published and, with no Return on that path, the function
    ''' yields False.
    ''' </summary>
    Public Overrides Function Insert() As Boolean
        Dim sqlCommand As New SqlCommand
        sqlCommand.CommandText = "spfm_DistribusiHD_Insert"
        sqlCommand.CommandType = CommandType.StoredProcedure
        sqlCommand.Connection = _mainConnection

        Try
            ' With CommandType.StoredProcedure the parameters are matched by name, so the names
            ' must match the procedure's parameters while the order they are added in does not
            ' matter.
            sqlCommand.Parameters.Add(New SqlParameter("@snodistribusi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nodistribusi))
            sqlCommand.Parameters.Add(New SqlParameter("@dtgldistribusi", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _tgldistribusi))
            sqlCommand.Parameters.Add(New SqlParameter("@stipe", SqlDbType.Char, 1, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _tipe))
            sqlCommand.Parameters.Add(New SqlParameter("@sketerangan", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _keterangan))
            sqlCommand.Parameters.Add(New SqlParameter("@sgudangid", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _gudangid))
            sqlCommand.Parameters.Add(New SqlParameter("@slokasiid", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _lokasiid))
            sqlCommand.Parameters.Add(New SqlParameter("@sgudangid2", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _gudangid2))
            sqlCommand.Parameters.Add(New SqlParameter("@slokasiid2", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _lokasiid2))
            sqlCommand.Parameters.Add(New SqlParameter("@dlupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _lupdate1))
            sqlCommand.Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))
            sqlCommand.Parameters.Add(New SqlParameter("@fppn", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _fppn))
            ' Open sits inside Try, so a failed connection is also published and turns into False.
            _mainConnection.Open()
            sqlCommand.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            ' Finally runs on success and on failure, so this method does not leave the connection
            ' open.
            _mainConnection.Close()
            sqlCommand.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Sends the same eleven parameters as Insert to spfm_DistribusiHD_Update, with the same True,
    ''' or False after publishing, result.
    ''' </summary>
    Public Overrides Function Update() As Boolean
        Dim sqlCommand As New SqlCommand
        sqlCommand.CommandText = "spfm_DistribusiHD_Update"
        sqlCommand.CommandType = CommandType.StoredProcedure
        sqlCommand.Connection = _mainConnection

        Try
            sqlCommand.Parameters.Add(New SqlParameter("@snodistribusi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nodistribusi))
            sqlCommand.Parameters.Add(New SqlParameter("@dtgldistribusi", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _tgldistribusi))
            sqlCommand.Parameters.Add(New SqlParameter("@stipe", SqlDbType.Char, 1, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _tipe))
            sqlCommand.Parameters.Add(New SqlParameter("@sketerangan", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _keterangan))
            sqlCommand.Parameters.Add(New SqlParameter("@sgudangid", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _gudangid))
            sqlCommand.Parameters.Add(New SqlParameter("@slokasiid", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _lokasiid))
            sqlCommand.Parameters.Add(New SqlParameter("@sgudangid2", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _gudangid2))
            sqlCommand.Parameters.Add(New SqlParameter("@slokasiid2", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _lokasiid2))
            sqlCommand.Parameters.Add(New SqlParameter("@dlupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _lupdate1))
            sqlCommand.Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))
            sqlCommand.Parameters.Add(New SqlParameter("@fppn", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _fppn))

            _mainConnection.Open()
            sqlCommand.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            sqlCommand.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Only nodistribusi is sent, so it must be set before the call; the result follows the same
    ''' True or False rule as Insert.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        Dim sqlCommand As New SqlCommand
        sqlCommand.CommandText = "spfm_DistribusiHD_Delete"
        sqlCommand.CommandType = CommandType.StoredProcedure
        sqlCommand.Connection = _mainConnection

        Try
            sqlCommand.Parameters.Add(New SqlParameter("@snodistribusi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nodistribusi))

            _mainConnection.Open()
            sqlCommand.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            sqlCommand.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Fills a new table named fm_distribusihd from spfm_DistribusiHD_SelectAll; on failure the
    ''' error is published and the function returns Nothing, so callers must check before using the
    ''' table.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable
        Dim sqlCommand As New SqlCommand
        sqlCommand.CommandText = "spfm_DistribusiHD_SelectAll"
        sqlCommand.CommandType = CommandType.StoredProcedure

        Dim dtbData As DataTable = New DataTable("fm_distribusihd")
        Dim sqlDataAdapter As New SqlDataAdapter(sqlCommand)
        ' The adapter holds a reference to this command, so setting the connection after building
        ' the adapter still takes effect.
        sqlCommand.Connection = _mainConnection

        Try
            _mainConnection.Open()
            ' Fill finds the connection already open and leaves it open, so the Close in Finally
            ' is what releases it.
            sqlDataAdapter.Fill(dtbData)
            Return dtbData
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            sqlCommand.Dispose()
            sqlDataAdapter.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Loads the row of the current nodistribusi into the fields. Returns the table, empty when no
    ''' row matches, or Nothing when an error was published.
    ''' </summary>
    Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
        ' The key is sent as Char(10) with the same parameter settings as the write commands.
        Dim table As DataTable = ExecuteTable("spfm_DistribusiHD_SelectOne", New SqlParameter("@snodistribusi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nodistribusi))
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            With table.Rows(0)
                ' Each field is overwritten only when its column is not DBNull, so a Null column
                ' keeps whatever the field held before the call.
                If Not IsDBNull(.Item("nodistribusi")) Then _nodistribusi = CStr(.Item("nodistribusi"))
                ' CDate yields a Date that widens to SqlDateTime, just as the CStr values widen to
                ' SqlString.
                If Not IsDBNull(.Item("tgldistribusi")) Then _tgldistribusi = CDate(.Item("tgldistribusi"))
                If Not IsDBNull(.Item("tipe")) Then _tipe = CStr(.Item("tipe"))
                If Not IsDBNull(.Item("keterangan")) Then _keterangan = CStr(.Item("keterangan"))
                If Not IsDBNull(.Item("gudangid")) Then _gudangid = CStr(.Item("gudangid"))
                If Not IsDBNull(.Item("lokasiid")) Then _lokasiid = CStr(.Item("lokasiid"))
                If Not IsDBNull(.Item("gudangid2")) Then _gudangid2 = CStr(.Item("gudangid2"))
                If Not IsDBNull(.Item("lokasiid2")) Then _lokasiid2 = CStr(.Item("lokasiid2"))
                If Not IsDBNull(.Item("lupdate1")) Then _lupdate1 = CDate(.Item("lupdate1"))
                If Not IsDBNull(.Item("updater")) Then _updater = CStr(.Item("updater"))
                If Not IsDBNull(.Item("fppn")) Then _fppn = CDbl(.Item("fppn"))
                ' Posting is the one column read through ProcessNull.GetBoolean instead of the
                ' DBNull guard, so it is assigned whenever a row is loaded.
                _posting = ProcessNull.GetBoolean(.Item("posting"))
            End With
        End If
        Return table
    End Function

    ''' <summary>
    ''' Same pattern as SelectAll, but it uses spfm_DistribusiHD_SelectPermintaanNotPosting with no
    ''' parameters and returns Nothing after publishing a failure.
    ''' </summary>
    Public Function SelectPermintaanNotPosting() As DataTable
        Dim sqlCommand As New SqlCommand
        sqlCommand.CommandText = "spfm_DistribusiHD_SelectPermintaanNotPosting"
        sqlCommand.CommandType = CommandType.StoredProcedure

        Dim dtbData As DataTable = New DataTable("fm_distribusihd")
        Dim sqlDataAdapter As New SqlDataAdapter(sqlCommand)
        sqlCommand.Connection = _mainConnection

        Try
            _mainConnection.Open()
            sqlDataAdapter.Fill(dtbData)
            Return dtbData
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            sqlCommand.Dispose()
            sqlDataAdapter.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Builds "MT", the two-digit year of tglTrans and a six-digit sequence one above the stored
    ''' maximum. Example: year digits 24 and a maximum ending in 000041 give 41 + 1 = 42, so
    ''' MT24000042; an empty maximum gives MT24000001. Because it is the Default property, an
    ''' indexer call such as obj(date) reaches this getter.
    ''' </summary>
    Default Public ReadOnly Property NewTransactionNumber(ByVal tglTrans As Date) As SqlString
        Get
            Dim sqlCommand As New SqlCommand
            sqlCommand.CommandText = "spfm_DistribusiHD_GetMaxNoDistribusi"
            sqlCommand.CommandType = CommandType.StoredProcedure

            Dim dtbData As New DataTable("fm_distribusihd")
            Dim sqlDataAdapter As New SqlDataAdapter(sqlCommand)
            sqlCommand.Connection = _mainConnection
            Dim noMax, strTmp As String
            Dim tmpTrans As New StringBuilder()


            Try

                ' The whole date is passed to spfm_DistribusiHD_GetMaxNoDistribusi, while only its
                ' year appears in the built number.
                sqlCommand.Parameters.Add(New SqlParameter("@datgltrans", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, tglTrans))
                _mainConnection.Open()
                sqlDataAdapter.Fill(dtbData)
                ' With no rows the If is skipped and the getter ends without a Return, so the
                ' caller gets SqlString's default value.
                If dtbData.Rows.Count > 0 Then
                    ' CStr on a DBNull column throws, which lands in Catch, and the caller again
                    ' gets the default value.
                    noMax = CStr(dtbData.Rows(0).Item("noDistribusiMax"))


                    ' The value is trimmed first, so a blank padded maximum counts as empty and
                    ' the sequence restarts at 1.
                    If Len(Trim(noMax)) > 0 Then

                        ' Only the last six characters are parsed, so the prefix and year of the
                        ' stored maximum are ignored; a non-numeric tail throws into Catch. At
                        ' 999999 the next value, 1000000, is written with all seven digits.
                        strTmp = "MT" + Format(tglTrans, "yy") + Format(CType(Right(noMax.Trim(), 6), Integer) + 1, "0#####")
                    Else

                        ' First number for the year: sequence 1 formatted as 000001.
                        strTmp = "MT" + Format(tglTrans, "yy") & Format(1, "0#####")
                    End If
                    ' The String converts implicitly to SqlString on return.
                    Return strTmp


                End If

            Catch ex As Exception
                ExceptionManager.Publish(ex)

            Finally
                _mainConnection.Close()
                sqlCommand.Dispose()
                sqlDataAdapter.Dispose()

            End Try

        End Get
    End Property

    ''' <summary>
    ''' The items of distribution nodistribusi that have no unit conversion factor; the first fills
    ''' kdbarang and nmbarang.
    ''' </summary>
    Public Function SelectItemTanpaFaktor() As DataTable
        ' Built with the name-and-value SqlParameter constructor, so the type comes from the
        ' SqlString value rather than being declared as Char(10) as in SelectOne.
        Dim table As DataTable = ExecuteTable("spfm_DistribusiHD_SelectItemTanpaFaktor", New SqlParameter("@snodistribusi", _nodistribusi))
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            With table.Rows(0)
                ' Only the first row fills the two fields; when no row comes back both keep their
                ' previous values.
                _kdbarang = ProcessNull.GetString(.Item("kdbarang"))
                _nmbarang = ProcessNull.GetString(.Item("nmbarang"))
            End With
        End If
        Return table
    End Function

#Region "/// Public Propetries ///"
    ''' <summary>
    ''' Null is rejected with ArgumentOutOfRangeException, so no Null key reaches the commands
    ''' through this setter.
    ''' </summary>
    Public Property nodistribusi() As SqlString
        Get
            Return _nodistribusi
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("nodistribusi", "nodistribusi can't be NULL")
            Else
                _nodistribusi = Value
            End If
        End Set
    End Property

    Public Property tgldistribusi() As SqlDateTime
        Get
            Return _tgldistribusi
        End Get
        Set(ByVal Value As SqlDateTime)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("tgldistribusi", "tgldistribusi can't be NULL")
            Else
                _tgldistribusi = Value
            End If
        End Set
    End Property

    Public Property gudangid() As SqlString
        Get
            Return _gudangid
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("gudangid", "gudang can't be NULL")
            Else
                _gudangid = Value
            End If
        End Set
    End Property


    Public Property lokasiid() As SqlString
        Get
            Return _lokasiid
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("lokasiid", "lokasi can't be NULL")
            Else
                _lokasiid = Value
            End If
        End Set
    End Property
    Public Property gudangid2() As SqlString
        Get
            Return _gudangid2
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("gudangid2", "gudang2 can't be NULL")
            Else
                _gudangid2 = Value
            End If
        End Set
    End Property


    Public Property lokasiid2() As SqlString
        Get
            Return _lokasiid2
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("lokasiid2", "lokasiid2 can't be NULL")
            Else
                _lokasiid2 = Value
            End If
        End Set
    End Property


    Public Property Keterangan() As SqlString
        Get
            Return _keterangan
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Keterangan", "Keterangan can't be NULL")
            Else
                _keterangan = Value
            End If
        End Set
    End Property


    ''' <summary>
    ''' Unlike the key, code and date setters, this setter accepts Null and stores it for Insert and
    ''' Update to send.
    ''' </summary>
    Public Property tipe() As SqlString
        Get
            Return _tipe
        End Get
        Set(ByVal Value As SqlString)
            _tipe = Value
        End Set
    End Property


    ''' <summary>
    ''' Kept only in memory; neither Insert nor Update sends it.
    ''' </summary>
    Public Property Posting() As SqlBoolean
        Get
            Return _posting
        End Get
        Set(ByVal Value As SqlBoolean)
            _posting = Value
        End Set
    End Property



    Public Property updater() As SqlString
        Get
            Return _updater
        End Get
        Set(ByVal Value As SqlString)
            _updater = Value
        End Set
    End Property



    ''' <summary>
    ''' No Null check, and nothing in this class stamps the time, so the caller must supply it
    ''' before Insert or Update.
    ''' </summary>
    Public Property lupdate1() As SqlDateTime
        Get
            Return _lupdate1
        End Get
        Set(ByVal Value As SqlDateTime)
            _lupdate1 = Value
        End Set
    End Property

    ''' <summary>
    ''' Null is rejected like the key fields; Insert and Update send the value as Float.
    ''' </summary>
    Public Property Fppn() As SqlDouble
        Get
            Return _fppn
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Fppn", "Fppn can't be NULL")
            Else
                _fppn = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Normally filled by SelectItemTanpaFaktor; setting it does not change any database call in
    ''' this class.
    ''' </summary>
    Public Property kdbarang() As SqlString
        Get
            Return _kdbarang
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("kdbarang", "kdbarang can't be NULL")
            Else
                _kdbarang = Value
            End If
        End Set
    End Property

    Public Property nmbarang() As SqlString
        Get
            Return _nmbarang
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("nmbarang", "nmbarang can't be NULL")
            Else
                _nmbarang = Value
            End If
        End Set
    End Property

#End Region
End Class
End Namespace
