' Maps two master tables onto stored procedures. Lokasi holds one storage location keyed by a
' warehouse code and a location code, and markupDt holds a markup band keyed by a markup code plus
' a min_ to max_ money range. Callers set the key and data properties first, then call Insert,
' Update, Delete, a Delete-by variant or a Select method; every command reads the private fields
' at call time, so a field never set is sent as whatever it holds. Each database method opens the
' inherited _mainConnection, runs one procedure and closes it in Finally, so no connection stays
' open between calls. Database errors are published through ExceptionManager rather than thrown,
' and show only as a False or Nothing result, while SelectOne and CekRange write values back into
' the fields.
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.Common

Namespace BussinessRules
    ''' <summary>
    ''' The setters for the codes, name, start date, status and both lead times refuse null with
    ''' ArgumentOutOfRangeException, while the three flag setters accept any value, null included.
    ''' </summary>
    Public Class Lokasi
        Inherits BRInteractionBase

        ''' <summary>
        ''' The flag fields go out as Bit; because their setters do no null check, a null SqlBoolean
        ''' here reaches the procedure as a database NULL.
        ''' </summary>
        Private _discontinue As SqlBoolean
        Private _konsinyasi As SqlBoolean
        Private _temporari As SqlBoolean
        ''' <summary>
        ''' _kdGudang and _kdLokasi together form the key that Delete, SelectOne and
        ''' SelectByKdGudangKdLokasi send; each goes out as Char(5).
        ''' </summary>
        Private _kdLokasi As SqlString
        Private _kdGudang As SqlString
        Private _nmLokasi As SqlString
        Private _kdStatus As SqlString
        ''' <summary>
        ''' Sent as DateTime with precision 23 and scale 3.
        ''' </summary>
        Private _tglMulai As SqlDateTime
        ''' <summary>
        ''' Both lead times go out as 8-byte Float and are never checked against each other.
        ''' </summary>
        Private _leadtime As SqlDouble
        Private _leadtimemax As SqlDouble
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Stores the string in the inherited ConnectionString property before any command runs.
        ''' </summary>
        Public Sub New(ByVal strConnectionString As String)
            Me.ConnectionString = strConnectionString
        End Sub
        ''' <summary>
        ''' Sends all ten fields to the insert procedure and returns True only when ExecuteNonQuery
        ''' finished without an exception; any failure, whether building parameters, opening or
        ''' executing, is published and gives False, so callers must test the result.
        ''' </summary>
        Public Overrides Function Insert() As Boolean
            ' Starts as False by default, so every path that skips the assignment below reports
            ' failure.
            Dim IsInserted As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spfm_Lokasi_Insert"
            '#Stored Procedure Name
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection
            '#Parameter 
            Try
                ' SqlClient binds these by name, so their order need not match the procedure's
                ' declaration; each passes the SqlTypes field itself, so a null field is sent as
                ' NULL.
                cmdToExecute.Parameters.Add(New SqlParameter("@skdGudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdGudang))
                cmdToExecute.Parameters.Add(New SqlParameter("@skdLokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdLokasi))
                cmdToExecute.Parameters.Add(New SqlParameter("@snmLokasi", SqlDbType.Char, 25, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nmLokasi))
                cmdToExecute.Parameters.Add(New SqlParameter("@datglMulai", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tglMulai))
                cmdToExecute.Parameters.Add(New SqlParameter("@skdStatus", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdStatus))
                cmdToExecute.Parameters.Add(New SqlParameter("@bkonsinyasi", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _konsinyasi))
                cmdToExecute.Parameters.Add(New SqlParameter("@btemporari", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _temporari))
                cmdToExecute.Parameters.Add(New SqlParameter("@bdiscontinue", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _discontinue))
                cmdToExecute.Parameters.Add(New SqlParameter("@leadtime", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _leadtime))
                cmdToExecute.Parameters.Add(New SqlParameter("@leadtimemax", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _leadtimemax))

                ' Opened only after every parameter is built, so an error while building
                ' parameters never leaves the connection open.
                _mainConnection.Open()
                ' The affected-row count that ExecuteNonQuery returns is discarded, so True means
                ' the call ran, not that a row was written.
                cmdToExecute.ExecuteNonQuery()
                IsInserted = True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                ' Runs on success and failure alike; Close on a connection that never opened does
                ' nothing, so a failed Open is covered too.
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
            Return IsInserted
        End Function
        ''' <summary>
        ''' Sends the same ten values as Insert, keys included, with no separate old key, so which
        ''' row changes is decided by the procedure from the current KdGudang and KdLokasi. Returns
        ''' False after publishing any failure.
        ''' </summary>
        Public Overrides Function Update() As Boolean
            Dim IsUpdated As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spfm_Lokasi_Update"
            '#Stored Procedure Name
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection
            '#Parameter 
            Try
                cmdToExecute.Parameters.Add(New SqlParameter("@skdGudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdGudang))
                cmdToExecute.Parameters.Add(New SqlParameter("@skdLokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdLokasi))
                cmdToExecute.Parameters.Add(New SqlParameter("@snmLokasi", SqlDbType.Char, 25, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nmLokasi))
                cmdToExecute.Parameters.Add(New SqlParameter("@datglMulai", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tglMulai))
                cmdToExecute.Parameters.Add(New SqlParameter("@skdStatus", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdStatus))
                cmdToExecute.Parameters.Add(New SqlParameter("@bkonsinyasi", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _konsinyasi))
                cmdToExecute.Parameters.Add(New SqlParameter("@btemporari", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _temporari))
                cmdToExecute.Parameters.Add(New SqlParameter("@bdiscontinue", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _discontinue))
                cmdToExecute.Parameters.Add(New SqlParameter("@leadtime", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _leadtime))
                cmdToExecute.Parameters.Add(New SqlParameter("@leadtimemax", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _leadtimemax))
                _mainConnection.Open()
                cmdToExecute.ExecuteNonQuery()
                IsUpdated = True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
            Return IsUpdated
        End Function
        ''' <summary>
        ''' Passes only the warehouse and location codes, so the other fields need not be set first;
        ''' as in Insert, True means the call ran, not that a row was removed.
        ''' </summary>
        Public Overrides Function Delete() As Boolean
            Dim IsDeleted As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spfm_Lokasi_Delete"
            '#Stored Procedure Name
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection
            '#Parameter 
            Try

                cmdToExecute.Parameters.Add(New SqlParameter("@skdGudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdGudang))
                cmdToExecute.Parameters.Add(New SqlParameter("@skdLokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdLokasi))

                _mainConnection.Open()
                cmdToExecute.ExecuteNonQuery()
                IsDeleted = True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
            Return IsDeleted
        End Function
        ''' <summary>
        ''' Sends only KdGudang; KdLokasi is not passed here, unlike Delete, which sends both codes.
        ''' </summary>
        Public Function DeleteByKdGudang() As Boolean
            Dim IsDeleted As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spfm_Lokasi_DeleteByKdGudang"
            '#Stored Procedure Name
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection
            '#Parameter 
            Try

                cmdToExecute.Parameters.Add(New SqlParameter("@skdGudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdGudang))
                _mainConnection.Open()
                cmdToExecute.ExecuteNonQuery()
                IsDeleted = True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
            Return IsDeleted
        End Function
        ''' <summary>
        ''' Sends only KdLokasi, with no warehouse code, so the procedure has nothing to narrow the
        ''' match to one warehouse.
        ''' </summary>
        Public Function DeleteBykdLokasi() As Boolean
            Dim IsDeleted As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spfm_Lokasi_DeleteByKdLokasi"
            '#Stored Procedure Name
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection
            '#Parameter 
            Try

                cmdToExecute.Parameters.Add(New SqlParameter("@skdLokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdLokasi))
                _mainConnection.Open()
                cmdToExecute.ExecuteNonQuery()
                IsDeleted = True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
            Return IsDeleted
        End Function
        ''' <summary>
        ''' Fills a table named fm_lokasi; the return value is assigned only after Fill succeeds, so
        ''' a failure returns Nothing after publishing, never an empty table.
        ''' </summary>
        Public Overrides Function SelectAll() As DataTable
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spfm_Lokasi_SelectAll"
            '#Stored Procedure Name
            cmdToExecute.CommandType = CommandType.StoredProcedure
            Dim dt As DataTable = New DataTable("fm_lokasi")
            ' The adapter wraps cmdToExecute itself, so the Connection assigned on the next line
            ' is the one Fill uses.
            Dim da As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
            cmdToExecute.Connection = _mainConnection
            Try
                ' Opening here first makes Fill leave the connection open, so it is closed only
                ' once, in Finally.
                _mainConnection.Open()
                da.Fill(dt)
                SelectAll = dt
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
                da.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Loads the row of the current KdGudang and KdLokasi into the fields. Returns the table,
        ''' empty when no row matches, or Nothing when an error was published.
        ''' </summary>
        Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
            Dim table As DataTable = ExecuteTable("spfm_Lokasi_SelectOne", _
                New SqlParameter("@skdGudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdGudang), _
                New SqlParameter("@skdLokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdLokasi))
            ' Only the first row is read; a column holding DBNull leaves its field at the value it
            ' had before the call, and no row at all leaves every field unchanged.
            If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                With table.Rows(0)
                    If Not IsDBNull(.Item("kdGudang")) Then _kdGudang = CStr(.Item("kdGudang"))
                    If Not IsDBNull(.Item("kdLokasi")) Then _kdLokasi = CStr(.Item("kdLokasi"))
                    If Not IsDBNull(.Item("nmLokasi")) Then _nmLokasi = CStr(.Item("nmLokasi"))
                    ' CDate gives a DateTime, which converts to SqlDateTime on assignment.
                    If Not IsDBNull(.Item("tglMulai")) Then _tglMulai = CDate(.Item("tglMulai"))
                    If Not IsDBNull(.Item("kdStatus")) Then _kdStatus = CStr(.Item("kdStatus"))
                    ' CBool turns a bit value of 1 into True and 0 into False.
                    If Not IsDBNull(.Item("konsinyasi")) Then _konsinyasi = CBool(.Item("konsinyasi"))
                    If Not IsDBNull(.Item("temporari")) Then _temporari = CBool(.Item("temporari"))
                    If Not IsDBNull(.Item("discontinue")) Then _discontinue = CBool(.Item("discontinue"))
                    If Not IsDBNull(.Item("leadtime")) Then _leadtime = CDbl(.Item("leadtime"))
                    If Not IsDBNull(.Item("leadtimemax")) Then _leadtimemax = CDbl(.Item("leadtimemax"))
                End With
            End If
            Return table
        End Function

        ''' <summary>
        ''' Returns every row the procedure finds for KdGudang in a table named fm_lokasi; KdLokasi
        ''' is not sent. A failure is published and gives Nothing.
        ''' </summary>
        Public Function SelectByKdGudang() As DataTable
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spfm_Lokasi_SelectByKdGudang"
            '#Stored Procedure Name
            cmdToExecute.CommandType = CommandType.StoredProcedure
            Dim dt As DataTable = New DataTable("fm_lokasi")
            Dim da As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
            cmdToExecute.Connection = _mainConnection
            Try
                cmdToExecute.Parameters.Add(New SqlParameter("@skdGudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdGudang))
                _mainConnection.Open()
                da.Fill(dt)
                SelectByKdGudang = dt
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
                da.Dispose()
            End Try
        End Function
        ''' <summary>
        ''' Filters by both codes like SelectOne, but leaves the fields untouched and returns
        ''' Nothing, not an empty table, when the fill fails.
        ''' </summary>
        Public Function SelectByKdGudangKdLokasi() As DataTable
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spfm_Lokasi_SelectByKdGudang_KdLokasi"
            '#Stored Procedure Name
            cmdToExecute.CommandType = CommandType.StoredProcedure
            Dim dt As DataTable = New DataTable("fm_lokasi")
            Dim da As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
            cmdToExecute.Connection = _mainConnection
            Try
                cmdToExecute.Parameters.Add(New SqlParameter("@skdGudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdGudang))
                cmdToExecute.Parameters.Add(New SqlParameter("@sKdLokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdLokasi))
                _mainConnection.Open()
                da.Fill(dt)
                SelectByKdGudangKdLokasi = dt
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
                da.Dispose()
            End Try
        End Function
        ''' <summary>
        ''' Refuses null but does not check length, so any non-null string, empty included, is
        ''' stored and later sent as Char(5).
        ''' </summary>
        Public Property KdGudang() As SqlString
            Get
                KdGudang = _kdGudang
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdGudang", "KdGudang can't be NULL")
                Else
                    _kdGudang = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Same null rule as KdGudang; the two codes together identify one location row.
        ''' </summary>
        Public Property KdLokasi() As SqlString
            Get
                KdLokasi = _kdLokasi
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdLokasi", "KdLokasi can't be NULL")
                Else
                    _kdLokasi = Value
                End If
            End Set
        End Property
        Public Property NmLokasi() As SqlString
            Get
                NmLokasi = _nmLokasi
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("NmLokasi", "NmLokasi can't be NULL")
                Else
                    _nmLokasi = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Refuses null; the stored value is sent with millisecond scale 3.
        ''' </summary>
        Public Property TglMulai() As SqlDateTime
            Get
                TglMulai = _tglMulai
            End Get
            Set(ByVal Value As SqlDateTime)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("TglMulai", "TglMulai can't be NULL")
                Else
                    _tglMulai = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Refuses null and, like the codes, is sent as Char(5).
        ''' </summary>
        Public Property kdStatus() As SqlString
            Get
                kdStatus = _kdStatus
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("kdStatus", "kdStatus can't be NULL")
                Else
                    _kdStatus = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' No null check, so SqlBoolean.Null can be stored here and sent as NULL by Insert and
        ''' Update.
        ''' </summary>
        Public Property Konsinyasi() As SqlBoolean
            Get
                Konsinyasi = _konsinyasi
            End Get
            Set(ByVal Value As SqlBoolean)
                _konsinyasi = Value
            End Set
        End Property
        Public Property Temporari() As SqlBoolean
            Get
                Temporari = _temporari
            End Get
            Set(ByVal Value As SqlBoolean)
                _temporari = Value
            End Set
        End Property
        Public Property discontinue() As SqlBoolean
            Get
                discontinue = _discontinue
            End Get
            Set(ByVal Value As SqlBoolean)
                _discontinue = Value
            End Set
        End Property
        ''' <summary>
        ''' Refuses null, but negative values and a leadtime above LeadTimeMax are accepted here.
        ''' </summary>
        Public Property leadtime() As SqlDouble
            Get
                leadtime = _leadtime
            End Get
            Set(ByVal Value As SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Leadtime", "Leadtime can't be NULL")
                Else
                    _leadtime = Value
                End If
            End Set
            'Property Leadtime
        End Property
        ''' <summary>
        ''' Same null rule as leadtime; the two are not compared.
        ''' </summary>
        Public Property LeadTimeMax() As SqlDouble
            Get
                LeadTimeMax = _leadtimemax
            End Get
            Set(ByVal Value As SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("LeadTimeMax", "LeadTimeMax can't be NULL")
                Else
                    _leadtimemax = Value
                End If
            End Set
            'Property leadtimemax
        End Property
    End Class
    ''' <summary>
    ''' One markup band: Kdmarkup names a set of bands, Min_ and Max_ bound a money range, and
    ''' Markup is the Float rate for that range. Nilai is never sent to the database and only feeds
    ''' CekRange.
    ''' </summary>
    Public Class markupDt
        Inherits BRInteractionBase
        Private _kdmarkup As SqlString
        Private _markup As SqlDouble
        ''' <summary>
        ''' _min_ and _max_ go out as Money with precision 19 and scale 4 and, with _kdmarkup, form
        ''' the key that Delete and SelectOne send.
        ''' </summary>
        Private _max_ As SqlMoney
        Private _min_ As SqlMoney
        ''' <summary>
        ''' The amount CekRange tests against each band; it appears in no parameter.
        ''' </summary>
        Private _nilai As SqlMoney

        Public Sub New()
            MyBase.New()
        End Sub
        ''' <summary>
        ''' Calls the base constructor first, then stores the string in the inherited
        ''' ConnectionString.
        ''' </summary>
        Public Sub New(ByVal strConnectionString As String)
            MyBase.New()
            MyBase.ConnectionString = strConnectionString
        End Sub


        ''' <summary>
        ''' Sends code, both bounds and rate; returns True only when the call ran without an
        ''' exception, and False after publishing otherwise.
        ''' </summary>
        Public Overrides Function Insert() As Boolean

            Dim isInserted As Boolean
            Dim cmdToExecute As SqlCommand
            cmdToExecute = New SqlCommand
            cmdToExecute.CommandText = "spfm_MarkUpDT_Insert"
            '#Stored Procedure Name
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection
            '#Parameter 
            Try
                cmdToExecute.Parameters.Add(New SqlParameter("@skdmarkup", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdmarkup))
                cmdToExecute.Parameters.Add(New SqlParameter("@curmin_", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _min_))
                cmdToExecute.Parameters.Add(New SqlParameter("@curmax_", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _max_))
                cmdToExecute.Parameters.Add(New SqlParameter("@fmarkup", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _markup))

                _mainConnection.Open()


                'Execute the query
                cmdToExecute.ExecuteNonQuery()
                isInserted = True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
            Return isInserted


        End Function

        ''' <summary>
        ''' Sends the same four values as Insert, with no separate old key, so changing Min_ or Max_
        ''' before calling changes the trio the procedure receives.
        ''' </summary>
        Public Overrides Function Update() As Boolean
            Dim isUpdated As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spfm_MarkUpDT_Update"
            '#Stored Procedure Name
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection
            '#Parameter 
            Try
                cmdToExecute.Parameters.Add(New SqlParameter("@skdmarkup", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdmarkup))
                cmdToExecute.Parameters.Add(New SqlParameter("@curmin_", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _min_))
                cmdToExecute.Parameters.Add(New SqlParameter("@curmax_", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _max_))
                cmdToExecute.Parameters.Add(New SqlParameter("@fmarkup", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _markup))
                _mainConnection.Open()
                'Execute the query
                cmdToExecute.ExecuteNonQuery()
                isUpdated = True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
            Return isUpdated
        End Function

        ''' <summary>
        ''' Identifies the band by code plus both bounds and does not send Markup, so Min_ and Max_
        ''' must be set alongside Kdmarkup before the call.
        ''' </summary>
        Public Overrides Function Delete() As Boolean
            Dim IsDeleted As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spfm_MarkUpDT_Delete"
            '#Stored Procedure Name
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection
            '#Parameter 
            Try
                cmdToExecute.Parameters.Add(New SqlParameter("@skdmarkup", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdmarkup))
                cmdToExecute.Parameters.Add(New SqlParameter("@curmin_", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _min_))
                cmdToExecute.Parameters.Add(New SqlParameter("@curmax_", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _max_))
                _mainConnection.Open()
                'Execute the query
                cmdToExecute.ExecuteNonQuery()
                IsDeleted = True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
            Return IsDeleted
        End Function

        ''' <summary>
        ''' Sends only the code, without bounds, so no single band is singled out by this call.
        ''' </summary>
        Public Function DeleteByKdMarkUp() As Boolean
            Dim IsDeleted As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spfm_MarkUpDT_DeleteByKdMarkUp"
            '#Stored Procedure Name
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection
            '#Parameter 
            Try
                cmdToExecute.Parameters.Add(New SqlParameter("@skdmarkup", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdmarkup))
                _mainConnection.Open()
                'Execute the query
                cmdToExecute.ExecuteNonQuery()
                IsDeleted = True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
            Return IsDeleted
        End Function

        ''' <summary>
        ''' Same pattern as Lokasi.SelectAll with a table named fm_markup; a failure gives Nothing,
        ''' never an empty table.
        ''' </summary>
        Public Overrides Function SelectAll() As DataTable
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spfm_MarkUpDT_SelectAll"
            '#Stored Procedure Name
            cmdToExecute.CommandType = CommandType.StoredProcedure
            Dim dt As DataTable = New DataTable("fm_markup")
            Dim da As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
            cmdToExecute.Connection = _mainConnection

            Try
                'Launch the query
                _mainConnection.Open()
                da.Fill(dt)
                SelectAll = dt
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
                da.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Loads the row of the current Kdmarkup, Min_ and Max_ into the fields. Returns the table,
        ''' empty when no row matches, or Nothing when an error was published.
        ''' </summary>
        Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
            ' Sends the key trio of code and both bounds; Markup is left out because it is what
            ' this call loads.
            Dim table As DataTable = ExecuteTable("spfm_MarkUpDT_SelectOne", _
                New SqlParameter("@skdmarkup", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdmarkup), _
                New SqlParameter("@curmin_", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _min_), _
                New SqlParameter("@curmax_", SqlDbType.Money, 8, ParameterDirection.Input, False, 19, 4, "", DataRowVersion.Proposed, _max_))
            If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                With table.Rows(0)
                    If Not IsDBNull(.Item("kdmarkup")) Then _kdmarkup = CStr(.Item("kdmarkup"))
                    ' CDec gives a Decimal that converts to SqlMoney on assignment, matching the
                    ' scale 4 of the Money parameters.
                    If Not IsDBNull(.Item("min_")) Then _min_ = CDec(.Item("min_"))
                    If Not IsDBNull(.Item("max_")) Then _max_ = CDec(.Item("max_"))
                    If Not IsDBNull(.Item("markup")) Then _markup = CDbl(.Item("markup"))
                End With
            End If
            Return table
        End Function

        ''' <summary>
        ''' Lists every band under Kdmarkup in a fm_markup table; CekRange builds on it and receives
        ''' Nothing when it fails.
        ''' </summary>
        Public Function SelectByKdMarkUp() As DataTable
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "spfm_MarkUpDT_SelectByKdMarkUp"
            '#Stored Procedure Name
            cmdToExecute.CommandType = CommandType.StoredProcedure
            Dim dt As DataTable = New DataTable("fm_markup")
            Dim da As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
            cmdToExecute.Connection = _mainConnection
            Try
                ' This parameter is sized 10, like the other markup calls.
                cmdToExecute.Parameters.Add(New SqlParameter("@skdMarkUp", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdmarkup))
                _mainConnection.Open()
                da.Fill(dt)
                SelectByKdMarkUp = dt
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
                da.Dispose()
            End Try
        End Function
        ''' <summary>
        ''' The band of markup code Kdmarkup whose min_ to max_ range (both inclusive) holds Nilai,
        ''' read from SelectByKdMarkUp; the first such band fills Markup. An empty table means no
        ''' band holds the value.
        ''' </summary>
        Public Function CekRange() As DataTable
            ' Nilai must be set before this call, because reading Value of a null SqlMoney throws
            ' SqlNullValueException, and the comparison below runs outside any Try.
            Dim bands As DataTable = SelectByKdMarkUp()
            ' The failure was already published by SelectByKdMarkUp, so Nothing is passed straight
            ' through.
            If bands Is Nothing Then Return Nothing
            ' Clone copies the columns without rows, giving an empty table with the same schema
            ' for ImportRow to fill.
            Dim inRange As DataTable = bands.Clone()
            For Each row As DataRow In bands.Rows
                ' Both ends are inclusive. With bands 0 to 100000 at 20 and 100000 to 500000 at
                ' 15, a Nilai of 100000 matches both and both rows are kept, while 600000 matches
                ' neither and leaves the table empty.
                If _nilai.Value >= ProcessNull.GetDecimal(row("min_")) AndAlso _nilai.Value <= ProcessNull.GetDecimal(row("max_")) Then inRange.ImportRow(row)
            Next
            ' Table order decides the rate: in the example above the 0 to 100000 band comes first,
            ' so Markup becomes 20. When nothing matches, Markup keeps its earlier value, so check
            ' the row count before reading it.
            If inRange.Rows.Count > 0 Then _markup = ProcessNull.GetDouble(inRange.Rows(0)("markup"))
            Return inRange
        End Function

        ''' <summary>
        ''' Refuses null; sent as Char(10), unlike the Char(5) codes in Lokasi.
        ''' </summary>
        Public Property Kdmarkup() As SqlString
            Get
                Kdmarkup = _kdmarkup
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kdmarkup", "Kdmarkup can't be NULL")
                Else
                    _kdmarkup = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Refuses null, but Min_ and Max_ are not compared here, so a Min_ above Max_ is accepted,
        ''' and no Nilai can then satisfy both bounds in CekRange.
        ''' </summary>
        Public Property Min_() As SqlMoney
            Get
                Min_ = _min_
            End Get
            Set(ByVal Value As SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Min_", "Min_ can't be NULL")
                Else
                    _min_ = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same null rule as Min_; together with Kdmarkup it forms the key for Delete and
        ''' SelectOne.
        ''' </summary>
        Public Property Max_() As SqlMoney
            Get
                Max_ = _max_
            End Get
            Set(ByVal Value As SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Max_", "Max_ can't be NULL")
                Else
                    _max_ = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Set directly, or filled by SelectOne and by CekRange when a band matches.
        ''' </summary>
        Public Property Markup() As SqlDouble
            Get
                Markup = _markup
            End Get
            Set(ByVal Value As SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Markup", "Markup can't be NULL")
                Else
                    _markup = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Input for CekRange only; once a value is set here, the null check keeps the Value read
        ''' in CekRange from throwing.
        ''' </summary>
        Public Property Nilai() As SqlMoney
            Get
                Nilai = _nilai
            End Get
            Set(ByVal Value As SqlMoney)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("_nilai", "_nilai can't be NULL")
                Else
                    _nilai = Value
                End If
            End Set
        End Property
    End Class

End Namespace
