' Keeps one return header record in typed SQL fields and moves it to and from the database through
' stored procedures. Callers set the key with Nobukti, then either call SelectOne to copy a stored
' row into the fields, or set the fields through the properties before Insert or Update; Delete
' needs only the key. Every database method opens and closes the inherited _mainConnection within
' its own call. Each one publishes any exception through ExceptionManager instead of throwing, so
' failure shows only in its return value. NewTransactionNumber supplies a fresh number for a date
' but does not store it in the key.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes

Imports DRAVANIX.Common
Imports DRAVANIX.Medinfras.Common

Namespace BussinessRules
    Public Class returResepHD
        Inherits BRInteractionBase

#Region "Private Member Variables"
        ''' <summary>
        ''' The Sql* structures default to Null, so any field never set or loaded stays Null and is
        ''' passed to the procedures as a database NULL.
        ''' </summary>
        Private _posting As SqlBoolean
        Private _ppn As SqlBoolean
        Private _nobukti As SqlString
        Private _kdgudang As SqlString
        Private _kdlokasi As SqlString
        Private _tipe As SqlString
        Private _buktirsp As SqlString
        Private _updater As SqlString
        Private _tgtrans As SqlDateTime
        Private _lupdate1 As SqlDateTime
        Private _fppn As SqlDouble
        Private _kdalsretur As SqlString
        Private _kdjenisretur As SqlString

#End Region

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Hands the string to the inherited ConnectionString property; the database methods below
        ''' work through the inherited _mainConnection.
        ''' </summary>
        Public Sub New(ByVal strConnectionString As String)
            ConnectionString = strConnectionString
        End Sub

        ''' <summary>
        ''' Sends all thirteen fields to the insert procedure. retval starts False and becomes True
        ''' only after ExecuteNonQuery returns, so any exception, including a failed Open, is
        ''' published and yields False.
        ''' </summary>
        Public Overrides Function Insert() As Boolean
            Dim retval As Boolean

            Dim cmd As New SqlCommand

            cmd.CommandText = "spfm_ReturResepHd_Insert"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = _mainConnection

            Try
                ' Each parameter takes its field's value at call time, and a Null field goes to
                ' the database as NULL. The Size argument, 15 here, sets how many characters the
                ' Char parameter carries.
                cmd.Parameters.Add(New SqlParameter("@snobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))
                cmd.Parameters.Add(New SqlParameter("@datgtrans", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tgtrans))
                cmd.Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
                cmd.Parameters.Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
                cmd.Parameters.Add(New SqlParameter("@stipe", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _tipe))
                cmd.Parameters.Add(New SqlParameter("@sbuktirsp", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _buktirsp))
                cmd.Parameters.Add(New SqlParameter("@bppn", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _ppn))
                cmd.Parameters.Add(New SqlParameter("@ffppn", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _fppn))
                cmd.Parameters.Add(New SqlParameter("@bposting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _posting))
                cmd.Parameters.Add(New SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _lupdate1))
                cmd.Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))
                cmd.Parameters.Add(New SqlParameter("@kdalsretur", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdalsretur))
                cmd.Parameters.Add(New SqlParameter("@kdjenisretur", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdjenisretur))

                ' Open sits inside the Try, so a connection failure is published like any other
                ' error, while Finally still closes the connection and disposes the command.
                _mainConnection.Open()
                cmd.ExecuteNonQuery()
                retval = True
            Catch e As Exception
                ExceptionManager.Publish(e)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
            End Try

            Return retval
        End Function

        ''' <summary>
        ''' Passes the same thirteen parameters as Insert, including unset fields as NULL. Loading
        ''' the record with SelectOne before changing a few properties keeps the values the caller
        ''' did not touch.
        ''' </summary>
        Public Overrides Function Update() As Boolean
            Dim retval As Boolean
            Dim cmd As New SqlCommand

            cmd.CommandText = "spfm_ReturResepHd_Update"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = _mainConnection

            Try
                cmd.Parameters.Add(New SqlParameter("@snobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))
                cmd.Parameters.Add(New SqlParameter("@datgtrans", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tgtrans))
                cmd.Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
                cmd.Parameters.Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
                cmd.Parameters.Add(New SqlParameter("@stipe", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _tipe))
                cmd.Parameters.Add(New SqlParameter("@sbuktirsp", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _buktirsp))
                cmd.Parameters.Add(New SqlParameter("@bppn", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _ppn))
                cmd.Parameters.Add(New SqlParameter("@ffppn", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _fppn))
                cmd.Parameters.Add(New SqlParameter("@bposting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _posting))
                cmd.Parameters.Add(New SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _lupdate1))
                cmd.Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))
                cmd.Parameters.Add(New SqlParameter("@kdalsretur", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdalsretur))
                cmd.Parameters.Add(New SqlParameter("@kdjenisretur", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdjenisretur))

                _mainConnection.Open()
                cmd.ExecuteNonQuery()
                retval = True
            Catch e As Exception
                ExceptionManager.Publish(e)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
            End Try

            Return retval
        End Function

        ''' <summary>
        ''' Only _nobukti is sent; the other fields are ignored. True means the procedure ran
        ''' without error, not that a matching row existed.
        ''' </summary>
        Public Overrides Function Delete() As Boolean
            Dim retval As Boolean
            Dim cmd As New SqlCommand

            cmd.CommandText = "spfm_ReturResepHd_Delete"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = _mainConnection

            Try
                cmd.Parameters.Add(New SqlParameter("@snobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))

                _mainConnection.Open()
                cmd.ExecuteNonQuery()
                retval = True
            Catch e As Exception
                ExceptionManager.Publish(e)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
            End Try

            Return retval
        End Function

        ''' <summary>
        ''' Fills a table named fm_hdreturrsp with the rows the procedure returns and leaves the
        ''' fields unchanged. dataSet is assigned only after Fill succeeds, so on an error the
        ''' exception is published and Nothing is returned.
        ''' </summary>
        Public Overrides Function SelectAll() As DataTable
            Dim dataSet As DataTable
            Dim cmd As New SqlCommand
            cmd.CommandText = "spfm_ReturResepHd_SelectAll"
            cmd.CommandType = CommandType.StoredProcedure

            Dim dtb As New DataTable("fm_hdreturrsp")
            Dim dad As New SqlDataAdapter(cmd)
            ' The adapter holds a reference to the same cmd object, so setting the connection
            ' after creating the adapter still applies to Fill.
            cmd.Connection = _mainConnection

            Try
                _mainConnection.Open()
                ' Because the connection is already open, Fill leaves it open, and the Finally
                ' block is what closes it.
                dad.Fill(dtb)
                dataSet = dtb
            Catch e As Exception
                ExceptionManager.Publish(e)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
                dad.Dispose()
            End Try
            Return dataSet
        End Function

        ''' <summary>
        ''' Loads the row of the current Nobukti into the fields. Returns the table, empty when no
        ''' row matches, or Nothing when an error was published.
        ''' </summary>
        Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
            ' ExecuteTable is inherited, and the key is its only parameter. Only the first row is
            ' read.
            Dim table As DataTable = ExecuteTable("spfm_ReturResepHd_SelectOne", New SqlParameter("@snobukti", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nobukti))
            If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                With table.Rows(0)
                    ' A column is copied only when it is not DBNull, so a NULL column keeps the
                    ' field's previous value. For example, after loading a record whose tipe is
                    ' 'A' and then one whose tipe is NULL, Tipe still returns 'A'.
                    If Not IsDBNull(.Item("nobukti")) Then _nobukti = CStr(.Item("nobukti"))
                    If Not IsDBNull(.Item("tgtrans")) Then _tgtrans = CDate(.Item("tgtrans"))
                    If Not IsDBNull(.Item("kdgudang")) Then _kdgudang = CStr(.Item("kdgudang"))
                    If Not IsDBNull(.Item("kdlokasi")) Then _kdlokasi = CStr(.Item("kdlokasi"))
                    If Not IsDBNull(.Item("tipe")) Then _tipe = CStr(.Item("tipe"))
                    If Not IsDBNull(.Item("buktirsp")) Then _buktirsp = CStr(.Item("buktirsp"))
                    ' The CBool and CDbl results convert implicitly to SqlBoolean and SqlDouble,
                    ' which makes those fields non-Null.
                    If Not IsDBNull(.Item("ppn")) Then _ppn = CBool(.Item("ppn"))
                    If Not IsDBNull(.Item("fppn")) Then _fppn = CDbl(.Item("fppn"))
                    If Not IsDBNull(.Item("posting")) Then _posting = CBool(.Item("posting"))
                    If Not IsDBNull(.Item("lupdate1")) Then _lupdate1 = CDate(.Item("lupdate1"))
                    If Not IsDBNull(.Item("updater")) Then _updater = CStr(.Item("updater"))
                    If Not IsDBNull(.Item("kdalsretur")) Then _kdalsretur = CStr(.Item("kdalsretur"))
                    If Not IsDBNull(.Item("kdjenisretur")) Then _kdjenisretur = CStr(.Item("kdjenisretur"))
                End With
            End If
            Return table
        End Function

        ''' <summary>
        ''' As the default property, instance(date) returns the next number from
        ''' Helper.GenerateTransactionNo for that date, using code "707" over _mainConnection. On an
        ''' error the exception is published and an empty, non-Null SqlString comes back, which the
        ''' Nobukti setter would still accept.
        ''' </summary>
        Default Public ReadOnly Property NewTransactionNumber(ByVal tglTrans As Date) As SqlString
            Get
                Dim nextNo As String = ""
                Try
                    nextNo = Helper.GenerateTransactionNo(_mainConnection, "707", tglTrans)
                Catch e As Exception
                    ExceptionManager.Publish(e)
                End Try
                Return nextNo
            End Get
        End Property

        ''' <summary>
        ''' This is the key used by SelectOne, Update and Delete. The setter throws
        ''' ArgumentOutOfRangeException only for Null; an empty string passes.
        ''' </summary>
        Public Property Nobukti() As SqlString

            Get
                Return _nobukti
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Nobukti", "Nobukti can't be NULL")
                End If
                _nobukti = Value
            End Set
        End Property

        ''' <summary>
        ''' This and the other guarded setters reject only SQL Null; no length or range check is
        ''' made, so the parameter sizes in Insert and Update set what reaches the database.
        ''' </summary>
        Public Property Tgtrans() As SqlDateTime
            Get
                Return _tgtrans
            End Get
            Set(ByVal Value As SqlDateTime)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Tgtrans", "Tgtrans can't be NULL")
                End If
                _tgtrans = Value
            End Set
        End Property

        Public Property Kdgudang() As SqlString
            Get
                Return _kdgudang
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kdgudang", "Kdgudang can't be NULL")
                End If
                _kdgudang = Value
            End Set
        End Property

        Public Property Kdlokasi() As SqlString
            Get
                Return _kdlokasi
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kdlokasi", "Kdlokasi can't be NULL")
                End If
                _kdlokasi = Value
            End Set
        End Property

        Public Property Tipe() As SqlString
            Get
                Return _tipe
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Tipe", "Tipe can't be NULL")
                End If
                _tipe = Value
            End Set
        End Property

        Public Property BuktiRsp() As SqlString
            Get
                Return _buktirsp
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Buktirsp", "Buktirsp can't be NULL")
                End If
                _buktirsp = Value
            End Set
        End Property

        Public Property PPn() As SqlBoolean
            Get
                Return _ppn
            End Get
            Set(ByVal Value As SqlBoolean)
                _ppn = Value
            End Set
        End Property

        Public Property FPPn() As SqlDouble
            Get
                Return _fppn
            End Get
            Set(ByVal Value As SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("FPPn", "FPPn cant be NULL")
                End If
                _fppn = Value
            End Set
        End Property

        Public Property Posting() As SqlBoolean
            Get
                Return _posting
            End Get
            Set(ByVal Value As SqlBoolean)
                _posting = Value
            End Set
        End Property

        ''' <summary>
        ''' The caller must set this value; nothing in this class stamps the time before Insert or
        ''' Update.
        ''' </summary>
        Public Property Lupdate1() As SqlDateTime
            Get
                Return _lupdate1
            End Get
            Set(ByVal Value As SqlDateTime)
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

        Public Property KdAlsRetur() As SqlString
            Get
                Return _kdalsretur
            End Get
            Set(ByVal Value As SqlString)
                _kdalsretur = Value
            End Set
        End Property

        Public Property KdJenisRetur() As SqlString
            Get
                Return _kdjenisretur
            End Get
            Set(ByVal Value As SqlString)
                _kdjenisretur = Value
            End Set
        End Property

    End Class
End Namespace
