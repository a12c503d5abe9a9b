' Wraps a set of SQL Server stored procedures for stock-opname records behind one stateful object.
' Callers first assign properties such as document number, date, warehouse and location codes,
' group, item, quantities and updater, then call a command or query method, which copies the
' matching private fields into named parameters. Most methods run on the class's _mainConnection,
' opening it just before execution and closing it in a Finally block, while InsertStockOpname
' opens its own connection from ConnectionString and runs in a transaction. Database errors go to
' ExceptionManager.Publish and are not rethrown, so callers get False, Nothing or a default value
' instead of an exception.
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Text
Imports DRAVANIX.Common

Namespace BussinessRules
    ''' <summary>
    ''' Each instance keeps the last values assigned through its properties, and every method reads
    ''' those fields directly, so a value set for one call stays in place for the next until it is
    ''' overwritten.
    ''' </summary>
    Public Class StockOpname2
        Inherits BRInteractionBase

#Region " Class Member Declarations "
        ''' <summary>
        ''' Key and text fields are SqlString so that a database null can be held apart from an
        ''' empty string; most setters below refuse null.
        ''' </summary>
        Private _noBukti, _kdgudang, _Group, _kdlokasi, _kdbarang, _satadjust As SqlString
        Private _ketadjust, _ketopname, _status, _updater, _satnow As SqlString
        Private _nama As SqlString
        Private _BeritaAcara As SqlString
        Private _Qty, _qtynow, _harganow As SqlDouble
        Private _QtySelisih As Decimal
        Private _Page As SqlInt16
        Private _tglOpname, _expired, _lupdate1 As SqlDateTime
        Private _stopname, _posting As SqlBoolean
        Private _Ex As Exception
        Private _SubGroup As String

#End Region

#Region " Class Property Declarations "

        ''' <summary>
        ''' Page accepts any value, including null, with no range check.
        ''' </summary>
        Public Property Page() As SqlInt16
            Get
                Return Me._Page
            End Get
            Set(ByVal Value As SqlInt16)
                Me._Page = Value
            End Set
        End Property

        ''' <summary>
        ''' The document number is the only key Delete uses and is sent by the three per-item update
        ''' methods; assigning a null throws ArgumentOutOfRangeException and keeps the previous
        ''' value.
        ''' </summary>
        Public Property NoBukti() As SqlString
            Get
                Return _noBukti
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("NoBukti", "NoBukti can't be NULL")
                Else
                    _noBukti = Value
                End If
            End Set
        End Property

        Public Property TglOpname() As SqlDateTime
            Get
                Return _tglOpname
            End Get
            Set(ByVal Value As SqlDateTime)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("tglOpname", "tglOpname can't be NULL")
                Else
                    _tglOpname = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' The warehouse code is passed by nearly every method; the check-list queries cut it to 5
        ''' characters.
        ''' </summary>
        Public Property KdGudang() As SqlString
            Get
                Return _kdgudang
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdGudang", "KdGudang can't be NULL")
                Else
                    _kdgudang = Value
                End If
            End Set
        End Property

        Public Property [Group]() As SqlString
            Get
                Return _Group
            End Get
            Set(ByVal Value As SqlString)
                _Group = Value
            End Set
        End Property

        Public Property KdLokasi() As SqlString
            Get
                Return _kdlokasi
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdLokasi", "KdLokasi can't be NULL")
                Else
                    _kdlokasi = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Used by the per-item updates and the not-posted check, which cuts it to 10 characters.
        ''' </summary>
        Public Property KdBarang() As SqlString
            Get
                Return _kdbarang
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdBarang", "KdBarang can't be NULL")
                Else
                    _kdbarang = Value
                End If
            End Set
        End Property

        Public Property Qty() As SqlDouble
            Get
                Return _Qty
            End Get
            Set(ByVal Value As SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Qty", "Qty can't be NULL")
                Else
                    _Qty = Value
                End If
            End Set
        End Property

        Public Property SatAdjust() As SqlString
            Get
                Return _satadjust
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("SatAdjust", "SatAdjust can't be NULL")
                Else
                    _satadjust = Value
                End If
            End Set
        End Property

        Public Property Expired() As SqlDateTime
            Get
                Return _expired
            End Get
            Set(ByVal Value As SqlDateTime)
                _expired = Value
            End Set
        End Property

        Public Property KetAdjust() As SqlString
            Get
                Return _ketadjust
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KetAdjust", "KetAdjust can't be NULL")
                Else
                    _ketadjust = Value
                End If
            End Set
        End Property

        Public Property KetOpname() As SqlString
            Get
                Return _ketopname
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KetOpname", "KetOpname can't be NULL")
                Else
                    _ketopname = Value
                End If
            End Set
        End Property

        Public Property Status() As SqlString
            Get
                Return _status
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Status", "Status can't be NULL")
                Else
                    _status = Value
                End If
            End Set
        End Property

        Public Property Lupdate1() As SqlDateTime
            Get
                Return _lupdate1
            End Get
            Set(ByVal Value As SqlDateTime)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Lupdate1", "Lupdate1 can't be NULL")
                Else
                    _lupdate1 = Value
                End If
            End Set
        End Property

        Public Property StOpname() As SqlBoolean
            Get
                Return _stopname
            End Get
            Set(ByVal Value As SqlBoolean)
                _stopname = Value
            End Set
        End Property

        Public Property QtyNow() As SqlDouble
            Get
                Return _qtynow
            End Get
            Set(ByVal Value As SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("QtyNow", "QtyNow can't be NULL")
                Else
                    _qtynow = Value
                End If
            End Set
        End Property

        Public Property SatNow() As SqlString
            Get
                Return _satnow
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("SatNow", "SatNow can't be NULL")
                Else
                    _satnow = Value
                End If
            End Set
        End Property

        Public Property HargaNow() As SqlDouble
            Get
                Return _harganow
            End Get
            Set(ByVal Value As SqlDouble)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("HargaNow", "HargaNow can't be NULL")
                Else
                    _harganow = Value
                End If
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
        ''' Nama reaches the check-list grid queries as a single character.
        ''' </summary>
        Public Property Nama() As SqlString
            Get
                Return _nama
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Nama", "Nama can't be NULL")
                Else
                    _nama = Value
                End If
            End Set
        End Property

        Public Property BeritaAcara() As SqlString
            Get
                Return _BeritaAcara
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Alamat", "Alamat can't be NULL")
                Else
                    _BeritaAcara = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' No null check; if never set, UpdateDt sends the Decimal default of 0.
        ''' </summary>
        Public Property QtySelisih() As Decimal
            Get
                Return _QtySelisih
            End Get
            Set(ByVal Value As Decimal)
                _QtySelisih = Value
            End Set
        End Property
        Public Property SubGroup() As String
            Get
                Return _SubGroup
            End Get
            Set(ByVal Value As String)
                _SubGroup = Value
            End Set
        End Property
#End Region

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Sets ConnectionString, which InsertStockOpname needs to open its own connection; with
        ''' the parameterless constructor it must be assigned before that call.
        ''' </summary>
        Public Sub New(ByVal strConnectionString As String)
            MyBase.New()
            Me.ConnectionString = strConnectionString
        End Sub

        ''' <summary>
        ''' Creates the header through spfm_StockOpname_Insert from NoBukti, TglOpname, KdGudang,
        ''' KdLokasi, Group and BeritaAcara; returns True once the procedure runs without error and
        ''' the default False after a published exception.
        ''' </summary>
        Public Overrides Function Insert() As Boolean
            Dim oSqlCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand

            oSqlCommand.CommandText = "spfm_StockOpname_Insert"
            oSqlCommand.CommandType = CommandType.StoredProcedure
            oSqlCommand.Connection = _mainConnection

            Try

                oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@snobukti", _noBukti))
                oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@datgadjust", _tglOpname))
                oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@skdgudang", _kdgudang))
                oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@skdlokasi", _kdlokasi))
                oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@sgroup", _Group))
                oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@sBeritaAcara", _BeritaAcara))
                ' The connection is opened only after all parameters are attached, and the Finally
                ' block closes it whether Open or the procedure fails.
                _mainConnection.Open()
                oSqlCommand.ExecuteNonQuery()
                Return True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                oSqlCommand.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Runs spfm_StockOpnameDt_AutoGenerate on a fresh connection inside a transaction, passing
        ''' warehouse, location, group, date, updater, document number, report text and SubGroup. It
        ''' returns an empty DataTable on success and Nothing after a rollback, so callers must test
        ''' for Nothing rather than for rows.
        ''' </summary>
        Public Function InsertStockOpname() As DataTable
            Dim cn As New SqlConnection(Me.ConnectionString)
            Dim trans As SqlClient.SqlTransaction
            Dim dta As SqlDataAdapter
            Dim blnSuccess As Boolean
            Dim sbSQL As New StringBuilder

            With sbSQL
                .Append("spfm_StockOpnameDt_AutoGenerate")
            End With
            ' Open sits outside the Try, so a failure to connect reaches the caller as an
            ' exception instead of being published.
            cn.Open()

            Try
                trans = cn.BeginTransaction
                Dim oSqlCommand As New SqlClient.SqlCommand

                With oSqlCommand
                    .CommandText = sbSQL.ToString
                    .CommandType = CommandType.StoredProcedure
                    .Connection = cn
                    .Transaction = trans
                End With

                With oSqlCommand


                    .Parameters.Add(New SqlClient.SqlParameter("@skdgudang", _kdgudang))
                    .Parameters.Add(New SqlClient.SqlParameter("@skdlokasi", _kdlokasi))

                    .Parameters.Add(New SqlClient.SqlParameter("@sgroup", _Group))
                    .Parameters.Add(New SqlClient.SqlParameter("@datgadjust", _tglOpname))
                    .Parameters.Add(New SqlClient.SqlParameter("@Updater", _updater))
                    .Parameters.Add(New SqlClient.SqlParameter("@snobukti", _noBukti))
                    .Parameters.Add(New SqlClient.SqlParameter("@sBeritaAcara", _BeritaAcara))
                    .Parameters.Add(New SqlClient.SqlParameter("@sSubGroup", _SubGroup))
                End With
                oSqlCommand.ExecuteNonQuery()
                ' Commit follows ExecuteNonQuery, so any error raised by the procedure leaves the
                ' work uncommitted and flows into the rollback below.
                trans.Commit()
                blnSuccess = True
                Return New DataTable
            Catch ex As Exception
                ' A rollback that itself fails is published separately, and the original exception
                ' is still published after it.
                If Not trans Is Nothing Then
                    Try
                        trans.Rollback()
                    Catch exRollback As Exception
                        ExceptionManager.Publish(exRollback)
                    End Try
                End If
                ExceptionManager.Publish(ex)
            Finally
                ' The connection is closed only while still open and then disposed, on the success
                ' path and the failure path alike.
                If (Not cn Is Nothing) Then
                    If (cn.State = System.Data.ConnectionState.Open) Then
                        cn.Close()
                    End If
                End If
                cn.Dispose()
                cn = Nothing
            End Try
        End Function

        ''' <summary>
        ''' Rewrites the header for NoBukti through spfm_StockOpname_Update with the same fields as
        ''' Insert plus SubGroup; True on success, False after a published error.
        ''' </summary>
        Public Overrides Function Update() As Boolean
            Dim oSqlCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand

            oSqlCommand.CommandText = "spfm_StockOpname_Update"
            oSqlCommand.CommandType = CommandType.StoredProcedure
            oSqlCommand.Connection = _mainConnection
            Try
                oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@snobukti", _noBukti))
                oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@datgadjust", _tglOpname))
                oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@skdgudang", _kdgudang))
                oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@skdlokasi", _kdlokasi))
                oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@sgroup", _Group))
                oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@sBeritaAcara", _BeritaAcara))
                oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@sSubGroup", _SubGroup))
                _mainConnection.Open()
                oSqlCommand.ExecuteNonQuery()
                Return True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                oSqlCommand.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Sends one counted quantity for item KdBarang on page Page of document NoBukti to
        ''' spfm_UpdateStockOpnameQty. Nothing is computed here: Qty and QtySelisih go out exactly
        ''' as set, so the caller must work out the difference. Returns an empty DataTable on
        ''' success and Nothing after a published error.
        ''' </summary>
        Public Function UpdateDt() As DataTable
            Dim oSqlCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand

            oSqlCommand.CommandText = "spfm_UpdateStockOpnameQty"
            oSqlCommand.CommandType = CommandType.StoredProcedure
            oSqlCommand.Connection = _mainConnection

            Try

                oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@sNoBukti", _noBukti))
                oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@sPage", _Page))
                oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@skdBarang", _kdbarang))
                oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@sUpdater", _updater))
                oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@skdgudang", _kdgudang))
                oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@skdlokasi", _kdlokasi))
                oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@Qty", _Qty))
                oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@QtySelisih", _QtySelisih))

                _mainConnection.Open()
                oSqlCommand.ExecuteNonQuery()
                Return New DataTable
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                oSqlCommand.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Deletes by NoBukti alone; every other field on the object is ignored.
        ''' </summary>
        Public Overrides Function Delete() As Boolean
            Dim oSqlCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand

            oSqlCommand.CommandText = "spfm_StockOpname_Delete"
            oSqlCommand.CommandType = CommandType.StoredProcedure
            oSqlCommand.Connection = _mainConnection
            Try
                oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@snobukti", _noBukti))
                _mainConnection.Open()
                oSqlCommand.ExecuteNonQuery()
                Return True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                oSqlCommand.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Fills a table named fm_adjust from spfm_Adjustment_SelectAll with no parameters; returns
        ''' Nothing if the query fails.
        ''' </summary>
        Public Overrides Function SelectAll() As DataTable
            Dim oSqlCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand
            Dim oSqlDataAdapter As SqlClient.SqlDataAdapter
            Dim oDataTable As DataTable = New DataTable("fm_adjust")

            oSqlCommand.CommandText = "spfm_Adjustment_SelectAll"
            oSqlCommand.CommandType = CommandType.StoredProcedure
            ' The adapter wraps the command before the connection is assigned, which works because
            ' Fill reads the command's connection only when it runs.
            oSqlDataAdapter = New SqlClient.SqlDataAdapter(oSqlCommand)
            oSqlCommand.Connection = _mainConnection

            Try
                _mainConnection.Open()
                ' Fill finds the connection already open and leaves it that way, so closing it
                ' falls to the Finally block.
                oSqlDataAdapter.Fill(oDataTable)

                Return oDataTable

            Catch ex As Exception
                ExceptionManager.Publish(ex)

            Finally
                _mainConnection.Close()
                oSqlCommand.Dispose()
                oSqlDataAdapter.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Returns the grid rows from spfm_StockOpname_ViewGrid for TglOpname, KdGudang, KdLokasi
        ''' and Group; these parameter names lack the s prefix used by the write procedures.
        ''' </summary>
        Public Function SelectByGudangLokasiTglNotPosted() As DataTable
            Dim oSqlCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand
            Dim oSqlDataAdapter As SqlClient.SqlDataAdapter
            Dim oDataTable As DataTable = New DataTable("stockopname")

            oSqlCommand.CommandText = "spfm_StockOpname_ViewGrid"
            oSqlCommand.CommandType = CommandType.StoredProcedure
            oSqlDataAdapter = New SqlClient.SqlDataAdapter(oSqlCommand)
            oSqlCommand.Connection = _mainConnection

            Try
                oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@tgadjust", _tglOpname))
                oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@kdgudang", _kdgudang))
                oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@kdlokasi", _kdlokasi))
                oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@kdGroup", _Group))

                _mainConnection.Open()
                ' The 360-second timeout is set before Fill, which is when the command executes,
                ' so it covers this query; every other method keeps the 30-second default.
                oSqlCommand.CommandTimeout = 360
                oSqlDataAdapter.Fill(oDataTable)

                Return oDataTable

            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                oSqlCommand.Dispose()
                oSqlDataAdapter.Dispose()
            End Try
        End Function
        ''' <summary>
        ''' Reads rows from spfm_StockOpnameCheckList_SelectForGridCheckAllItem for the warehouse,
        ''' location and Nama set on the object; returns Nothing if the query fails.
        ''' </summary>
        Public Function SelectForGridCheckAllItem() As DataTable
            Dim oSqlCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand
            Dim oSqlDataAdapter As SqlClient.SqlDataAdapter
            Dim oDataTable As DataTable = New DataTable("inisialisasi")

            oSqlCommand.CommandText = "spfm_StockOpnameCheckList_SelectForGridCheckAllItem"
            oSqlCommand.CommandType = CommandType.StoredProcedure
            oSqlDataAdapter = New SqlClient.SqlDataAdapter(oSqlCommand)
            oSqlCommand.Connection = _mainConnection
            Try
                ' These parameters are typed Char with fixed sizes, so SqlClient cuts longer input
                ' to size: warehouse and location codes to 5 characters and Nama to its first
                ' character, so a Nama of "Bx" arrives as "B".
                oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@kdgudang", System.Data.SqlDbType.Char, 5, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Proposed, _kdgudang))
                oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@kdlokasi", System.Data.SqlDbType.Char, 5, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Proposed, _kdlokasi))
                oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@nama", System.Data.SqlDbType.Char, 1, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Proposed, _nama))
                _mainConnection.Open()

                oSqlDataAdapter.Fill(oDataTable)

                Return oDataTable

            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                oSqlCommand.Dispose()
                oSqlDataAdapter.Dispose()
            End Try
        End Function
        ''' <summary>
        ''' Same parameters, sizes and result table name as SelectForGridCheckAllItem, against
        ''' spfm_StockOpnameCheckList_SelectForGridCheckItem.
        ''' </summary>
        Public Function SelectForGridCheckItem() As DataTable
            Dim oSqlCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand
            Dim oSqlDataAdapter As SqlClient.SqlDataAdapter
            Dim oDataTable As DataTable = New DataTable("inisialisasi")

            oSqlCommand.CommandText = "spfm_StockOpnameCheckList_SelectForGridCheckItem"
            oSqlCommand.CommandType = CommandType.StoredProcedure
            oSqlDataAdapter = New SqlClient.SqlDataAdapter(oSqlCommand)
            oSqlCommand.Connection = _mainConnection
            Try
                oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@kdgudang", System.Data.SqlDbType.Char, 5, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Proposed, _kdgudang))
                oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@kdlokasi", System.Data.SqlDbType.Char, 5, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Proposed, _kdlokasi))
                oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@nama", System.Data.SqlDbType.Char, 1, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Proposed, _nama))
                _mainConnection.Open()

                oSqlDataAdapter.Fill(oDataTable)

                Return oDataTable

            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                oSqlCommand.Dispose()
                oSqlDataAdapter.Dispose()
            End Try
        End Function
        ''' <summary>
        ''' Takes no parameters, so none of the object's fields affect this list; returns Nothing if
        ''' the query fails.
        ''' </summary>
        Public Function SelectForSearchList() As DataTable
            Dim oSqlCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand
            Dim oSqlDataAdapter As SqlClient.SqlDataAdapter
            Dim oDataTable As DataTable = New DataTable("stockopname")

            oSqlCommand.CommandText = "spfm_StockOpnameCheckList_ListSearch"
            oSqlCommand.CommandType = CommandType.StoredProcedure
            oSqlDataAdapter = New SqlClient.SqlDataAdapter(oSqlCommand)
            oSqlCommand.Connection = _mainConnection

            Try

                _mainConnection.Open()
                oSqlDataAdapter.Fill(oDataTable)

                Return oDataTable

            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                oSqlCommand.Dispose()
                oSqlDataAdapter.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Reports whether spfm_StockOpnameCheckList_SelectNotPostedByItem returns any row for the
        ''' warehouse, location, item and date on the object. Only a non-empty result returns True;
        ''' an empty result and a published error both fall through to the default False, so the
        ''' caller cannot tell them apart.
        ''' </summary>
        Public Function If_ItemByGudangLokasiTglNotPosted_Exists() As Boolean
            Dim oSqlCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand
            Dim oSqlDataAdapter As SqlClient.SqlDataAdapter
            Dim oDataTable As DataTable = New DataTable("stockopname")

            oSqlCommand.CommandText = "spfm_StockOpnameCheckList_SelectNotPostedByItem"
            oSqlCommand.CommandType = CommandType.StoredProcedure
            oSqlDataAdapter = New SqlClient.SqlDataAdapter(oSqlCommand)
            oSqlCommand.Connection = _mainConnection

            Try
                oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@kdgudang", System.Data.SqlDbType.Char, 5, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Proposed, _kdgudang))
                oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@kdlokasi", System.Data.SqlDbType.Char, 5, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Proposed, _kdlokasi))
                ' KdBarang is sent as Char(10), so item codes longer than ten characters are cut
                ' before they reach the procedure.
                oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@kdbarang", System.Data.SqlDbType.Char, 10, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Proposed, _kdbarang))
                ' Typed explicitly as SQL datetime, so TglOpname is passed with its time part.
                oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@tanggal", SqlDbType.DateTime, 8, ParameterDirection.Input, False, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, _tglOpname))

                _mainConnection.Open()
                oSqlDataAdapter.Fill(oDataTable)
                If oDataTable.Rows.Count > 0 Then
                    Return True
                End If

            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                oSqlCommand.Dispose()
                oSqlDataAdapter.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Sends NoBukti, Page, KdBarang, Updater, KdGudang and KdLokasi to
        ''' spfm_UpdateStockOpnameStartCount; all six must be set first. Returns an empty DataTable
        ''' on success and Nothing after a published error.
        ''' </summary>
        Public Function UpdateStartCount() As DataTable
            Dim oSqlCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand

            oSqlCommand.CommandText = "spfm_UpdateStockOpnameStartCount"
            oSqlCommand.CommandType = CommandType.StoredProcedure
            oSqlCommand.Connection = _mainConnection

            Try

                oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@sNoBukti", _noBukti))
                oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@sPage", _Page))
                oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@skdBarang", _kdbarang))
                oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@sUpdater", _updater))
                oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@skdgudang", _kdgudang))
                oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@skdlokasi", _kdlokasi))

                _mainConnection.Open()
                oSqlCommand.ExecuteNonQuery()
                Return New DataTable
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                oSqlCommand.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' IsUseTglJamSelesai picks the procedure. With False, the six shared fields go to
        ''' spfm_UpdateStockOpnameStopCount and TglSelesai and JamSelesai are ignored. With True,
        ''' the WithTglJamSelesai variant is called and both are appended.
        ''' </summary>
        Public Function UpdateStopCount(ByVal IsUseTglJamSelesai As Boolean, Optional ByVal TglSelesai As Date = Nothing, Optional ByVal JamSelesai As String = "") As DataTable
            Dim oSqlCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand


            If IsUseTglJamSelesai Then
                oSqlCommand.CommandText = "spfm_UpdateStockOpnameStopCountWithTglJamSelesai"
            Else
                oSqlCommand.CommandText = "spfm_UpdateStockOpnameStopCount"
            End If
            oSqlCommand.CommandType = CommandType.StoredProcedure
            oSqlCommand.Connection = _mainConnection

            Try

                oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@sNoBukti", _noBukti))
                oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@sPage", _Page))
                oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@skdBarang", _kdbarang))
                oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@sUpdater", _updater))
                oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@skdgudang", _kdgudang))
                oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@skdlokasi", _kdlokasi))

                If IsUseTglJamSelesai Then
                    ' When this branch runs, TglSelesai should be supplied, because the Date
                    ' default lies below the SQL datetime range and the command would fail with
                    ' only a published error; JamSelesai is passed as the raw string it was given.
                    oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@tglStopOpname", TglSelesai))
                    oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@JamStopOpname", JamSelesai))
                End If

                _mainConnection.Open()
                oSqlCommand.ExecuteNonQuery()
                Return New DataTable
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                oSqlCommand.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' As the class's default property, it is read with index syntax, obj(awalan, stopname,
        ''' tglTrans). It asks spfm_StockOpnameHD_GetMaxNoAdjust_checklist for the highest number
        ''' for the prefix and date, then returns the trimmed prefix, the two-digit year of tglTrans
        ''' and a six-digit sequence.
        ''' </summary>
        Default Public ReadOnly Property NewTransactionNumber(ByVal awalan As String, ByVal stopname As Boolean, ByVal tglTrans As DateTime) As SqlString
            Get
                Dim oSqlCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand
                Dim oSqlDataAdapter As SqlClient.SqlDataAdapter
                Dim oDataTable As DataTable = New DataTable("fm_StockOpnameHD")
                Dim sbSQL As New StringBuilder
                oSqlCommand.CommandText = "spfm_StockOpnameHD_GetMaxNoAdjust_checklist"
                oSqlCommand.CommandType = CommandType.StoredProcedure
                oSqlDataAdapter = New SqlClient.SqlDataAdapter(oSqlCommand)
                oSqlCommand.Connection = _mainConnection
                Dim hasil As String
                Dim kode As String

                Try
                    oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@datgltrans", tglTrans))
                    ' @snobukti receives only the prefix, not a full document number.
                    oSqlCommand.Parameters.Add(New SqlClient.SqlParameter("@snobukti", awalan))

                    _mainConnection.Open()
                    oSqlDataAdapter.Fill(oDataTable)

                    ' If the procedure returns no rows, or any step throws, the Get ends without a
                    ' Return and the default SqlString value is what the caller receives.
                    If oDataTable.Rows.Count > 0 Then
                        ' A DBNull in noAdjustMax makes CStr throw; that error is published and
                        ' the default result comes back.
                        hasil = CStr(oDataTable.Rows(0).Item("noAdjustMax"))
                        If Len(Trim(hasil)) > 0 Then
                            ' Only the last six characters are parsed. With awalan "AB " and hasil
                            ' ending in "000042", the sequence becomes 43, padded by "0#####" to
                            ' "000043", giving "AB" + yy + "000043". A non-numeric tail makes CInt
                            ' throw, and after "999999" the next value 1000000 prints as seven
                            ' digits.
                            kode = Trim(awalan) & Format(tglTrans, "yy") & Format((CInt(Right(hasil, 6)) + 1), "0#####")
                        Else
                            ' A blank maximum starts the sequence at "000001".
                            kode = Trim(awalan) & Format(tglTrans, "yy") & Format(1, "0#####")
                        End If
                        Return New SqlString(kode)
                    End If

                Catch ex As Exception
                    ExceptionManager.Publish(ex)
                Finally
                    _mainConnection.Close()
                    oSqlCommand.Dispose()
                    oSqlDataAdapter.Dispose()
                End Try
            End Get
        End Property

    End Class
End Namespace
