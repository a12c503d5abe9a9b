' Reads and writes the detail lines of goods requests ("nominta" numbers) through SQL Server
' stored procedures, one row's values being held in the private fields. Callers set the properties
' first, then call a method; each method copies the needed fields into parameters of a new
' SqlCommand, opens the base class's shared _mainConnection, runs the procedure and closes the
' connection in Finally. Because every method opens and closes that one connection itself, calls
' on the same instance must run one after another, never nested or concurrently. SelectOne works
' the other way, copying a fetched row back into the fields. Errors are handed to
' ExceptionManager.Publish rather than returned.
Imports DRAVANIX.Common

Namespace BussinessRules

    ''' <summary>
    ''' One instance holds one request line plus the filter values (warehouse, location, user codes)
    ''' that the selection methods need; the same fields feed every command, so a value left over
    ''' from an earlier call is sent again unless the caller changes it.
    ''' </summary>
    Public Class PermintaanBarangDT
        Inherits BRInteractionBase

#Region " Class Member Declarations "
        ''' <summary>
        ''' Like every SqlTypes field here, these start out Null because a default SqlBoolean,
        ''' SqlString, SqlDouble, SqlInt32 or SqlGuid has IsNull = True; a field never set reaches
        ''' the procedure as a database NULL.
        ''' </summary>
        Private _batal, _proses, _approval As SqlTypes.SqlBoolean
        Private _nominta, _kdline, _kdbarang, _namabarang, _satuan, _user As SqlTypes.SqlString
        ''' <summary>
        ''' The "t" fields are used only by the per-warehouse branch of SelectForKontrol, and the
        ''' first two also by the other Kontrol and information queries.
        ''' </summary>
        Private _kdgudang, _kdlokasi, _kdgudangt, _kdlokasit, _kdpemakai As SqlTypes.SqlString
        Private _QtysaldoAkhir As SqlTypes.SqlInt32
        Private _qtyminta, _faktor As SqlTypes.SqlDouble
        Private _counter As SqlTypes.SqlGuid
        Private _Ex As Exception = Nothing
#End Region

#Region " Class Constructors "

        ''' <summary>
        ''' Leaves the connection string to whatever the base class provides by default.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Sets the base ConnectionString once, before any command runs, so every method of this
        ''' instance talks to that database.
        ''' </summary>
        Public Sub New(ByVal strConnectionString As String)
            MyBase.New()
            Me.ConnectionString = strConnectionString
        End Sub

#End Region

#Region " Class Method Declarations "

        ''' <summary>
        ''' Adds one request line from the current field values and returns True once the procedure
        ''' ran without an exception. Returns False when the exception is published and Publish
        ''' returns instead of throwing, because the function then ends with no Return and Boolean
        ''' defaults to False.
        ''' </summary>
        Public Overrides Function Insert() As Boolean
            ' A fresh command per call keeps parameters from piling up between calls; only the
            ' connection is shared.
            Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
            cmdToExecute.CommandText = "spfm_PermintaanBarangDT_Insert"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            ' Use base class' connection object
            cmdToExecute.Connection = _mainConnection
            Try

                ' Seven inputs, each a Char(10) or Float bound to a field; a Null field goes as DB
                ' NULL, and a string longer than the declared Size of 10 is cut to 10 characters
                ' by the parameter.
                With cmdToExecute.Parameters
                    .Add(New SqlClient.SqlParameter("@nominta", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nominta))
                    .Add(New SqlClient.SqlParameter("@kdline", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdline))
                    .Add(New SqlClient.SqlParameter("@kdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdbarang))
                    ' The procedure's @qty comes from _qtyminta (property QtyMinta), not from a
                    ' field named qty.
                    .Add(New SqlClient.SqlParameter("@qty", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtyminta))
                    .Add(New SqlClient.SqlParameter("@satuan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _satuan))
                    .Add(New SqlClient.SqlParameter("@faktor", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _faktor))
                    .Add(New SqlClient.SqlParameter("@user", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _user))
                End With

                'buka koneksi dan jalankan query
                _mainConnection.Open()
                ' ExecuteNonQuery discards the affected-row count, so True means only "no
                ' exception", not "a row was written".
                cmdToExecute.ExecuteNonQuery()
                ' Returning from inside Try still runs Finally first, so the connection is closed
                ' before the caller sees True.
                Return True

            Catch ex As Exception
                ' The Catch block publishes the error; the comment further down in this file says
                ' Publish may also throw, in which case the exception passes on to the caller
                ' after Finally has run.
                ExceptionManager.Publish(ex)

            Finally

                ' Close rather than Dispose, so the shared base connection can be opened again by
                ' the next method; Close also runs when Open itself failed.
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
        End Function

        Public Overrides Function Update() As Boolean
            Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
            cmdToExecute.CommandText = "spfm_PermintaanBarangDT_Update"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            ' Use base class' connection object
            cmdToExecute.Connection = _mainConnection
            Try

                With cmdToExecute.Parameters
                    ' The key goes first; a Null _counter is sent as NULL and the procedure
                    ' decides what that matches.
                    .Add(New SqlClient.SqlParameter("@counter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))
                    .Add(New SqlClient.SqlParameter("@nominta", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nominta))
                    .Add(New SqlClient.SqlParameter("@kdline", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdline))
                    .Add(New SqlClient.SqlParameter("@kdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdbarang))
                    .Add(New SqlClient.SqlParameter("@qty", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _qtyminta))
                    .Add(New SqlClient.SqlParameter("@satuan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _satuan))
                    .Add(New SqlClient.SqlParameter("@faktor", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _faktor))
                    .Add(New SqlClient.SqlParameter("@user", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _user))
                End With

                'buka koneksi dan jalankan query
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
        ''' Sets only the cancel flag of one line, keyed by _counter and _nominta, and records
        ''' _user; the other fields are not sent, so their values do not matter here.
        ''' </summary>
        Public Function UpdateBatal() As Boolean
            Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
            cmdToExecute.CommandText = "spfm_PermintaanBarangDT_UpdateBatal"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            ' Use base class' connection object
            cmdToExecute.Connection = _mainConnection
            Try
                With cmdToExecute.Parameters
                    .Add(New SqlClient.SqlParameter("@counter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))
                    .Add(New SqlClient.SqlParameter("@nominta", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nominta))
                    ' _batal is a SqlBoolean sent as a Bit; its default is Null, not False, so set
                    ' Batal explicitly before calling.
                    .Add(New SqlClient.SqlParameter("@batal", SqlDbType.Bit, 1, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _batal))
                    .Add(New SqlClient.SqlParameter("@user", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _user))
                End With

                'buka koneksi dan jalankan query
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
        ''' Same shape as UpdateBatal but sends the _proses flag; a Null Proses is passed as NULL.
        ''' </summary>
        Public Function UpdateProses() As Boolean
            Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
            cmdToExecute.CommandText = "spfm_PermintaanBarangDT_UpdateProses"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            ' Use base class' connection object
            cmdToExecute.Connection = _mainConnection
            Try
                With cmdToExecute.Parameters
                    .Add(New SqlClient.SqlParameter("@counter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))
                    .Add(New SqlClient.SqlParameter("@nominta", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nominta))
                    .Add(New SqlClient.SqlParameter("@proses", SqlDbType.Bit, 1, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _proses))
                    .Add(New SqlClient.SqlParameter("@user", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _user))
                End With

                'buka koneksi dan jalankan query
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
        ''' Sets the process flag by request number and item code instead of by _counter, so it can
        ''' touch every line of that request carrying that item, not one keyed row.
        ''' </summary>
        Public Function UpdateProses2() As Boolean
            Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
            cmdToExecute.CommandText = "spfm_PermintaanBarangDT_UpdateProses2"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            ' Use base class' connection object
            cmdToExecute.Connection = _mainConnection
            Try
                With cmdToExecute.Parameters
                    ' _kdbarang must hold the item code here; the Kdbarang property refuses Null,
                    ' but a field never set is still Null.
                    .Add(New SqlClient.SqlParameter("@kdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdbarang))
                    .Add(New SqlClient.SqlParameter("@nominta", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nominta))
                    .Add(New SqlClient.SqlParameter("@proses", SqlDbType.Bit, 1, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _proses))
                    .Add(New SqlClient.SqlParameter("@user", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _user))
                End With

                'buka koneksi dan jalankan query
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

        Public Function UpdatePosting() As Boolean
            Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
            cmdToExecute.CommandText = "spfm_PermintaanBarangDT_UpdatePosting"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            ' Use base class' connection object
            cmdToExecute.Connection = _mainConnection
            Try
                With cmdToExecute.Parameters
                    .Add(New SqlClient.SqlParameter("@nominta", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nominta))
                    ' Same _counter value that Update and Delete send as @counter.
                    .Add(New SqlClient.SqlParameter("@guidcounter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))
                    ' The user who posts is taken from _user, as in the other updates.
                    .Add(New SqlClient.SqlParameter("@updater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _user))
                End With

                'buka koneksi dan jalankan query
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
        ''' Deletes the single line matching both _nominta and _counter; True again means only that
        ''' no exception occurred, even when no row matched.
        ''' </summary>
        Public Overrides Function Delete() As Boolean
            Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
            cmdToExecute.CommandText = "spfm_PermintaanBarangDT_Delete"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            ' Use base class' connection object
            cmdToExecute.Connection = _mainConnection
            Try

                With cmdToExecute.Parameters
                    ' Both key parts are required by the call; with a Null _counter the outcome
                    ' depends on how the procedure compares NULL.
                    .Add(New SqlClient.SqlParameter("@nominta", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nominta))
                    .Add(New SqlClient.SqlParameter("@counter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))
                End With

                _mainConnection.Open()
                cmdToExecute.ExecuteNonQuery()
                Return True

            Catch ex As Exception
                ' Gagal baca DB atau DB NULL, publish/throw error
                ExceptionManager.Publish(ex)

            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
        End Function


        ''' <summary>
        ''' Removes every line of request _nominta in one call, with no row key, so it suits
        ''' clearing a request before its lines are saved again.
        ''' </summary>
        Public Function DeleteByNoMinta() As Boolean
            Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
            cmdToExecute.CommandText = "spfm_PermintaanBarangDT_DeleteByNoMinta"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            ' Use base class' connection object
            cmdToExecute.Connection = _mainConnection
            Try

                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@nominta", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nominta))

                _mainConnection.Open()
                cmdToExecute.ExecuteNonQuery()
                Return True

            Catch ex As Exception
                ' Gagal baca DB atau DB NULL, publish/throw error
                ExceptionManager.Publish(ex)

            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
        End Function


        ''' <summary>
        ''' Returns the lines of request _nominta for item _kdbarang as a new DataTable named
        ''' "fm_permintaandt"; returns Nothing when the error is published and Publish returns,
        ''' since the function then ends without a Return.
        ''' </summary>
        Public Function SelectByKdBarang() As DataTable
            ' Each call builds its own table, so the caller owns the result and earlier results
            ' are not changed.
            Dim dt As New DataTable("fm_permintaandt")
            Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
            Dim adapter As New SqlClient.SqlDataAdapter(cmdToExecute)

            cmdToExecute.CommandText = "spfm_PermintaanBarangDT_SelectByKdBarang"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection

            Try
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@nominta", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nominta))
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@kdbarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdbarang))
                _mainConnection.Open()
                ' Fill adds one DataRow per result row; an empty result gives a table with columns
                ' but zero rows, not Nothing.
                adapter.Fill(dt)
                Return dt

            Catch ex As Exception
                ' Gagal baca DB atau DB NULL, publish/throw error
                ExceptionManager.Publish(ex)

            Finally
                ' The adapter is disposed along with the command; the filled table stays usable
                ' because it is detached from both.
                _mainConnection.Close()
                cmdToExecute.Dispose()
                adapter.Dispose()

            End Try
        End Function

        ''' <summary>
        ''' Returns all lines of request _nominta; recStatus does not reach the procedure, only
        ''' _nominta does.
        ''' </summary>
        Public Function SelectByNoMinta(Optional ByVal recStatus As DRAVANIX.BussinessRules.DRAVANIXRecStatus = DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord) As DataTable
            Dim dt As New DataTable("fm_permintaandt")
            Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
            Dim adapter As New SqlClient.SqlDataAdapter(cmdToExecute)

            cmdToExecute.CommandText = "spfm_PermintaanBarangDT_SelectByNoMinta"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection

            Try
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@nominta", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nominta))
                _mainConnection.Open()
                adapter.Fill(dt)
                Return dt

            Catch ex As Exception
                ' Gagal baca DB atau DB NULL, publish/throw error
                ExceptionManager.Publish(ex)

            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
                adapter.Dispose()

            End Try
        End Function

        ''' <summary>
        ''' Same filter as SelectByNoMinta but through the procedure for lines not yet processed;
        ''' which rows count as processed is decided by that procedure.
        ''' </summary>
        Public Function SelectByNoMinta_BelumProses() As DataTable
            Dim dt As New DataTable("fm_permintaandt")
            Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
            Dim adapter As New SqlClient.SqlDataAdapter(cmdToExecute)

            cmdToExecute.CommandText = "spfm_PermintaanBarangDT_SelectByNoMinta_BelumProses"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection

            Try
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@nominta", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nominta))
                _mainConnection.Open()
                adapter.Fill(dt)
                Return dt

            Catch ex As Exception
                ' Gagal baca DB atau DB NULL, publish/throw error
                ExceptionManager.Publish(ex)

            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
                adapter.Dispose()

            End Try
        End Function

        Public Function SelectByNoMinta_SudahProses() As DataTable
            Dim dt As New DataTable("fm_permintaandt")
            Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
            Dim adapter As New SqlClient.SqlDataAdapter(cmdToExecute)

            cmdToExecute.CommandText = "spfm_PermintaanBarangDT_SelectByNoMinta_SudahProses"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection

            Try
                cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@nominta", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nominta))
                _mainConnection.Open()
                adapter.Fill(dt)
                Return dt

            Catch ex As Exception
                ' Gagal baca DB atau DB NULL, publish/throw error
                ExceptionManager.Publish(ex)

            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
                adapter.Dispose()

            End Try
        End Function

        ''' <summary>
        ''' Returns every row the SelectAll procedure gives, with no parameters; its procedure name
        ''' uses "PermintaanDt" rather than "PermintaanBarangDT" like the rest.
        ''' </summary>
        Public Overrides Function SelectAll() As DataTable
            Dim dt As New DataTable("fm_permintaandt")
            Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
            Dim adapter As New SqlClient.SqlDataAdapter(cmdToExecute)

            cmdToExecute.CommandText = "spfm_PermintaanDt_SelectAll"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection

            Try
                _mainConnection.Open()
                adapter.Fill(dt)
                Return dt

            Catch ex As Exception
                ' Gagal baca DB atau DB NULL, publish/throw error
                ExceptionManager.Publish(ex)

            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
                adapter.Dispose()

            End Try
        End Function

        ''' <summary>
        ''' Loads the row of the current nominta and Counter into the fields. Returns the table,
        ''' empty when no row matches, or Nothing when an error was published.
        ''' </summary>
        Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
            ' ExecuteTable comes from the base class and receives the procedure name plus the key
            ' pair; the code below treats a Nothing result as "nothing to copy".
            Dim table As DataTable = ExecuteTable("spfm_PermintaanBarangDT_SelectOne", _
                New SqlClient.SqlParameter("@nominta", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nominta), _
                New SqlClient.SqlParameter("@counter", SqlDbType.UniqueIdentifier, 16, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _counter))
            ' Only the first row is copied; further rows returned for the same key are ignored.
            If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                With table.Rows(0)
                    ' A DBNull column is skipped, so the field keeps its previous value instead of
                    ' becoming Null; e.g. with qty = DBNull, QtyMinta still shows the quantity
                    ' from the line loaded before.
                    If Not IsDBNull(.Item("nominta")) Then _nominta = CStr(.Item("nominta"))
                    If Not IsDBNull(.Item("kdline")) Then _kdline = CStr(.Item("kdline"))
                    If Not IsDBNull(.Item("kdbarang")) Then _kdbarang = CStr(.Item("kdbarang"))
                    ' CDbl gives a Double that converts implicitly to SqlDouble; a qty of 12.5
                    ' lands in _qtyminta as 12.5 and is what Update later sends as @qty.
                    If Not IsDBNull(.Item("qty")) Then _qtyminta = CDbl(.Item("qty"))
                    If Not IsDBNull(.Item("satuan")) Then _satuan = CStr(.Item("satuan"))
                    If Not IsDBNull(.Item("faktor")) Then _faktor = CDbl(.Item("faktor"))
                    If Not IsDBNull(.Item("user")) Then _user = CStr(.Item("user"))
                    ' Every column named here must exist in the result; a missing one makes .Item
                    ' throw ArgumentException. The setters' Null checks are bypassed, which is
                    ' harmless because DBNull columns are skipped.
                    If Not IsDBNull(.Item("counter")) Then _counter = CType(.Item("counter"), Guid)
                End With
            End If
            ' The same table is returned so the caller can also read columns that are not mapped
            ' to fields.
            Return table
        End Function

        ''' <summary>
        ''' Chooses between two Kontrol procedures: with bolSelectAll True only _kdgudang and
        ''' _kdlokasi are sent; with False the per-warehouse procedure also gets _kdgudangt and
        ''' _kdlokasit.
        ''' </summary>
        Public Function SelectForKontrol(ByVal bolSelectAll As Boolean) As DataTable
            Dim dt As New DataTable("fm_permintaandt")
            Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
            Dim adapter As New SqlClient.SqlDataAdapter(cmdToExecute)


            cmdToExecute.CommandType = CommandType.StoredProcedure
            ' E.g. bolSelectAll = False with KdGudangT and KdLokasiT never set sends those two as
            ' NULL, because the write-only properties have no other source.
            If bolSelectAll Then
                cmdToExecute.CommandText = "spfm_PermintaanBarangDT_SelectForKontrol"
                With cmdToExecute.Parameters
                    .Add(New SqlClient.SqlParameter("@kdgudang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
                    .Add(New SqlClient.SqlParameter("@kdlokasi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
                End With
            Else
                ' The four parameter names must match this procedure; the other branch would
                ' reject the extra two.
                cmdToExecute.CommandText = "spfm_PermintaanBarangDT_SelectForKontrolPerGudang"
                With cmdToExecute.Parameters
                    .Add(New SqlClient.SqlParameter("@kdgudang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
                    .Add(New SqlClient.SqlParameter("@kdlokasi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
                    .Add(New SqlClient.SqlParameter("@kdgudangt", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudangt))
                    .Add(New SqlClient.SqlParameter("@kdlokasit", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasit))
                End With
            End If

            ' The connection can be attached after the parameters, since nothing runs before Open
            ' below.
            cmdToExecute.Connection = _mainConnection
            Try
                _mainConnection.Open()
                adapter.Fill(dt)
                Return dt

            Catch ex As Exception
                ' Gagal baca DB atau DB NULL, publish/throw error
                ExceptionManager.Publish(ex)

            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
                adapter.Dispose()

            End Try
        End Function


        ''' <summary>
        ''' needApp True selects the PerBagian procedure, False the PerBagian2 one; both receive the
        ''' same three inputs, so only the server-side filtering differs.
        ''' </summary>
        Public Function SelectForKontrolPerBagian(ByVal needApp As Boolean) As DataTable
            Dim dt As New DataTable("fm_permintaandt")
            Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
            Dim adapter As New SqlClient.SqlDataAdapter(cmdToExecute)


            cmdToExecute.CommandType = CommandType.StoredProcedure
            ' A Boolean Select Case covers both values, so CommandText is always set before
            ' execution.
            Select Case needApp
                Case True
                    cmdToExecute.CommandText = "spfm_PermintaanBarangDT_SelectForKontrolPerBagian"
                Case False
                    cmdToExecute.CommandText = "spfm_PermintaanBarangDT_SelectForKontrolPerBagian2"
            End Select

            ' _kdpemakai, _kdgudang and _kdlokasi must be set through KdPemakai, KdGudang and
            ' KdLokasi; they start as Null.
            With cmdToExecute.Parameters
                .Add(New SqlClient.SqlParameter("@kdpemakai", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdpemakai))
                .Add(New SqlClient.SqlParameter("@kdgudang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
                .Add(New SqlClient.SqlParameter("@kdlokasi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
            End With

            cmdToExecute.Connection = _mainConnection
            Try
                _mainConnection.Open()
                adapter.Fill(dt)
                Return dt

            Catch ex As Exception
                ' Gagal baca DB atau DB NULL, publish/throw error
                ExceptionManager.Publish(ex)

            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
                adapter.Dispose()

            End Try
        End Function


        ''' <summary>
        ''' Lists the lines of one user group awaiting approval, filtered only by _kdpemakai;
        ''' warehouse and location fields are not sent.
        ''' </summary>
        Public Function SelectForKontrolPerBagian_ForApproval() As DataTable
            Dim dt As New DataTable("fm_permintaandt")
            Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
            Dim adapter As New SqlClient.SqlDataAdapter(cmdToExecute)


            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.CommandText = "spfm_PermintaanBarangDT_SelectForKontrolPerBagian_ForApproval"
            With cmdToExecute.Parameters
                .Add(New SqlClient.SqlParameter("@kdpemakai", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdpemakai))
            End With

            cmdToExecute.Connection = _mainConnection
            Try
                _mainConnection.Open()
                adapter.Fill(dt)
                Return dt

            Catch ex As Exception
                ' Gagal baca DB atau DB NULL, publish/throw error
                ExceptionManager.Publish(ex)

            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
                adapter.Dispose()

            End Try
        End Function

        ''' <summary>
        ''' Runs the not-yet-processed information procedure filtered by warehouse, location and
        ''' item; its name lacks the "DT" part used by the other procedures.
        ''' </summary>
        Public Function SelectForInformasiPermintaanBlmProses() As DataTable
            Dim dt As New DataTable("fm_permintaandt")
            Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand
            Dim adapter As New SqlClient.SqlDataAdapter(cmdToExecute)

            cmdToExecute.CommandText = "spfm_PermintaanBarang_BelumProses"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = _mainConnection

            Try
                ' This Add(name, value) overload infers the SQL type and size from the SqlString
                ' value instead of fixing Char(10), so the values are not cut to 10 characters
                ' here.
                cmdToExecute.Parameters.Add("@kdgudang", _kdgudang)
                cmdToExecute.Parameters.Add("@kdlokasi", _kdlokasi)
                cmdToExecute.Parameters.Add("@kdbarang", _kdbarang)
                _mainConnection.Open()
                adapter.Fill(dt)
                Return dt

            Catch ex As Exception
                ' Gagal baca DB atau DB NULL, publish/throw error
                ExceptionManager.Publish(ex)

            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
                adapter.Dispose()

            End Try
        End Function

#End Region

        ''' <summary>
        ''' Saves the lines in <paramref name="rows"/> as lines of request <paramref name="nominta"/>
        ''' under User, all in one transaction.
        ''' </summary>
        Public Function InsertPermintaan(ByVal rows As DataTable, ByVal nominta As String) As Boolean
            ' Passes the whole table and two shared parameters to the base helper ExecuteEachRow;
            ' the request number comes from the nominta argument, not from _nominta, which stays
            ' unchanged, and the result is whatever that helper returns.
            Return ExecuteEachRow("spfm_PermintaanBarangDT_InsertPermintaan", rows, New SqlClient.SqlParameter("@nominta", nominta), New SqlClient.SqlParameter("@user", _user))
        End Function

        ''' <summary>
        ''' Approves or closes the request lines in <paramref name="rows"/> under User, all in one
        ''' transaction.
        ''' </summary>
        Public Function UpdateStatusPermintaan_ApprovalDeactive(ByVal rows As DataTable) As Boolean
            ' Only @user is shared across rows; everything else the procedure needs must come from
            ' the rows themselves.
            Return ExecuteEachRow("spfm_PermintaanBarangDT_UpdateStatusPermintaan_ApprovalDeactive", rows, New SqlClient.SqlParameter("@user", _user))
        End Function

#Region " Class Property Declarations "
        ''' <summary>
        ''' Accepts Null, unlike the key-like setters below; a Null Counter makes Update, Delete and
        ''' SelectOne send NULL as the key.
        ''' </summary>
        Public Property [Counter]() As SqlTypes.SqlGuid
            Get
                Return _counter
            End Get
            Set(ByVal Value As SqlTypes.SqlGuid)
                _counter = Value
            End Set
        End Property
        Public Property nominta() As SqlTypes.SqlString
            Get
                Return _nominta
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                ' Null is refused at once with ArgumentOutOfRangeException, so a property set can
                ' never clear the request number; the field can still be Null if it is never set.
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("nominta", "nominta can't be NULL")
                Else
                    _nominta = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Held only on this object; no command in this class sends it.
        ''' </summary>
        Public Property QtySaldoAkhir() As SqlTypes.SqlInt32
            Get
                Return _QtysaldoAkhir
            End Get
            Set(ByVal Value As SqlTypes.SqlInt32)
                _QtysaldoAkhir = Value
            End Set
        End Property
        Public Property KdLine() As SqlTypes.SqlString
            Get
                Return _kdline
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                _kdline = Value
            End Set
        End Property
        ''' <summary>
        ''' Same Null guard as nominta; an item code longer than 10 characters is still accepted
        ''' here and cut later by the Char(10) parameters.
        ''' </summary>
        Public Property Kdbarang() As SqlTypes.SqlString
            Get
                Return _kdbarang
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Kdbarang", "Kdbarang can't be NULL")
                Else
                    _kdbarang = Value
                End If
            End Set
        End Property
        Public Property QtyMinta() As SqlTypes.SqlDouble
            Get
                Return _qtyminta
            End Get
            Set(ByVal Value As SqlTypes.SqlDouble)
                If value.IsNull Then
                    Throw New ArgumentOutOfRangeException("qtyminta", "qtyminta can't be NULL")
                Else
                    _qtyminta = Value
                End If
            End Set
        End Property
        Public Property Satuan() As SqlTypes.SqlString
            Get
                Return _satuan
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                If value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Satuan", "Satuan can't be NULL")
                Else
                    _satuan = Value
                End If
            End Set
        End Property
        Public Property Faktor() As SqlTypes.SqlDouble
            Get
                Return _faktor
            End Get
            Set(ByVal Value As SqlTypes.SqlDouble)
                If value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Faktor", "Faktor can't be NULL")
                Else
                    _faktor = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Unlike the guarded setters, Batal, Proses and Approval take Null, which the update
        ''' methods then send as a NULL Bit.
        ''' </summary>
        Public Property Batal() As SqlTypes.SqlBoolean
            Get
                Return _batal
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                _batal = Value
            End Set
        End Property
        Public Property Proses() As SqlTypes.SqlBoolean
            Get
                Return _proses
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                _proses = Value
            End Set
        End Property
        Public Property Approval() As SqlTypes.SqlBoolean
            Get
                Return _approval
            End Get
            Set(ByVal Value As SqlTypes.SqlBoolean)
                _approval = Value
            End Set
        End Property

        Public Property User() As SqlTypes.SqlString
            Get
                Return _user
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                _user = Value
            End Set
        End Property
        ''' <summary>
        ''' Read-only: none of the methods here assigns _namabarang, so its value depends on code
        ''' beyond this class's methods.
        ''' </summary>
        Public ReadOnly Property NamaBarang() As System.Data.SqlTypes.SqlString
            Get
                Return _namabarang
            End Get
        End Property
        Public Property KdPemakai() As SqlTypes.SqlString
            Get
                Return _kdpemakai
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                _kdpemakai = Value
            End Set
        End Property
        ''' <summary>
        ''' Write-only filter for the Kontrol, PerBagian and information queries; it cannot be read
        ''' back, so callers must track what they set.
        ''' </summary>
        Public WriteOnly Property KdGudang() As System.Data.SqlTypes.SqlString
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                _kdgudang = Value
            End Set
        End Property
        Public WriteOnly Property KdLokasi() As System.Data.SqlTypes.SqlString
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                _kdlokasi = Value
            End Set
        End Property
        ''' <summary>
        ''' Sent only by the per-warehouse branch of SelectForKontrol, together with KdLokasiT.
        ''' </summary>
        Public WriteOnly Property KdGudangT() As System.Data.SqlTypes.SqlString
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                _kdgudangt = Value
            End Set
        End Property
        Public WriteOnly Property KdLokasiT() As System.Data.SqlTypes.SqlString
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                _kdlokasit = Value
            End Set
        End Property
#End Region

    End Class


End Namespace
