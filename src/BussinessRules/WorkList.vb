' Reads and writes one work order, its header row keyed by NoJO plus one detail row, through
' stored procedures on the inherited _mainConnection. Callers set the properties first and then
' call a method. Each method builds its SqlCommand from the current field values. Most methods
' open and close the connection themselves, and on error they publish the exception and return
' False or Nothing rather than throwing. The single-record reads copy the first returned row back
' into the fields, so later calls reuse those values. UpdateDTStatusTglRealisasi alone starts a
' transaction, and it runs fHeaderNotExistsDT and UpdateHDNoTransaksi inside that transaction on
' the connection it has already opened.
Imports System.Data.SqlClient
Imports System.Text
Imports DRAVANIX.Common
Imports DRAVANIX.SystemFrameWork
Imports DRAVANIX.Medinfras.Common


Namespace BussinessRules
    Public Class WorkList
        Inherits BRInteractionBase

        Private _NoJO As String
        Private _NoBukti As String
        Private _NoReg As String
        Private _NoRM As String
        Private _App As String
        Private _KdUnit As String
        Private _KdPMedis As String
        Private _NoTransaksi As String
        Private _UsrInsert As String
        Private _UsrUpdate As String
        ''' <summary>
        ''' Sent by Insert, InsertHDApp and UpdateValidasiByNoJO, and reloaded with CBool by the
        ''' header reads.
        ''' </summary>
        Private _Validasi As Boolean
        ''' <summary>
        ''' Used only by UpdateHDIsServiced; no read in this class fills it.
        ''' </summary>
        Private _IsServiced As Boolean
        ''' <summary>
        ''' Sent only by UpdateDTStatusTglRealisasi, on both its delete and non-delete paths.
        ''' </summary>
        Private _Tutup As Boolean
        Private _TglOrder As Date
        Private _TglRencanaRealisasi As Date
        Private _TglInsert As Date
        Private _Tglupdate As Date
        ''' <summary>
        ''' Filled by SelectOneDT and SelectByNobuktiNoRegKdPMedisApp but not sent by any command
        ''' here, so changing it has no effect on the database through this class.
        ''' </summary>
        Private _Resep As String
        Private _KdLayan As String
        Private _KdStatus As String
        Private _kdTipeResep As String
        Private _CatatanKlinis As String
        ''' <summary>
        ''' The planned time is kept as text beside the Date field TglRencanaRealisasi and is passed
        ''' unchanged to InsertHDApp and UpdateHDKdLokasiLayan.
        ''' </summary>
        Private _JamRencanaRealisasi As String
        Private _kdLokasiLayan As String
        Private _TglRealisasi As Date

        Public Property KdTipeResep As String
            Get
                Return _kdTipeResep
            End Get
            Set(ByVal value As String)
                _kdTipeResep = value
            End Set

        End Property
        Public Property KdLokasiLayan As String
            Get
                Return _kdLokasiLayan
            End Get
            Set(ByVal value As String)
                _kdLokasiLayan = value
            End Set
        End Property

        Public Property JamRencanaRealisasi As String
            Get
                Return _JamRencanaRealisasi
            End Get
            Set(ByVal value As String)
                _JamRencanaRealisasi = value
            End Set
        End Property

        Public Property NoJO() As String
            Get
                Return _NoJO
            End Get
            Set(ByVal Value As String)
                _NoJO = Value
            End Set
        End Property

        Public Property NoBukti() As String
            Get
                Return _NoBukti
            End Get
            Set(ByVal Value As String)
                _NoBukti = Value
            End Set
        End Property

        Public Property NoReg() As String
            Get
                Return _NoReg
            End Get
            Set(ByVal Value As String)
                _NoReg = Value
            End Set
        End Property

        Public Property App() As String
            Get
                Return _App
            End Get
            Set(ByVal Value As String)
                _App = Value
            End Set
        End Property

        Public Property KdUnit() As String
            Get
                Return _KdUnit
            End Get
            Set(ByVal Value As String)
                _KdUnit = Value
            End Set
        End Property

        Public Property KdPMedis() As String
            Get
                Return _KdPMedis
            End Get
            Set(ByVal Value As String)
                _KdPMedis = Value
            End Set
        End Property

        Public Property NoTransaksi() As String
            Get
                Return _NoTransaksi
            End Get
            Set(ByVal Value As String)
                _NoTransaksi = Value
            End Set
        End Property

        Public Property UsrInsert() As String
            Get
                Return _UsrInsert
            End Get
            Set(ByVal Value As String)
                _UsrInsert = Value
            End Set
        End Property

        Public Property UsrUpdate() As String
            Get
                Return _UsrUpdate
            End Get
            Set(ByVal Value As String)
                _UsrUpdate = Value
            End Set
        End Property

        Public Property Validasi() As Boolean
            Get
                Return _Validasi
            End Get
            Set(ByVal Value As Boolean)
                _Validasi = Value
            End Set
        End Property

        Public Property TglOrder() As Date
            Get
                Return _TglOrder
            End Get
            Set(ByVal Value As Date)
                _TglOrder = Value
            End Set
        End Property

        Public Property TglRencanaRealisasi() As Date
            Get
                Return _TglRencanaRealisasi
            End Get
            Set(ByVal Value As Date)
                _TglRencanaRealisasi = Value
            End Set
        End Property

        Public Property TglInsert() As Date
            Get
                Return _TglInsert
            End Get
            Set(ByVal Value As Date)
                _TglInsert = Value
            End Set
        End Property

        Public Property TglUpdate() As Date
            Get
                Return _Tglupdate
            End Get
            Set(ByVal Value As Date)
                _Tglupdate = Value
            End Set
        End Property

        Public Property Resep() As String
            Get
                Return _Resep
            End Get
            Set(ByVal Value As String)
                _Resep = Value
            End Set
        End Property

        Public Property KdLayan() As String
            Get
                Return _KdLayan
            End Get
            Set(ByVal Value As String)
                _KdLayan = Value
            End Set
        End Property

        Public Property KdStatus() As String
            Get
                Return _KdStatus
            End Get
            Set(ByVal Value As String)
                _KdStatus = Value
            End Set
        End Property

        Public Property TglRealisasi() As Date
            Get
                Return _TglRealisasi
            End Get
            Set(ByVal Value As Date)
                _TglRealisasi = Value
            End Set
        End Property

        Public Property IsServiced() As Boolean
            Get
                Return _IsServiced
            End Get
            Set(ByVal Value As Boolean)
                _IsServiced = Value
            End Set
        End Property
        Public Property Tutup() As Boolean
            Get
                Return _Tutup
            End Get
            Set(ByVal Value As Boolean)
                _Tutup = Value
            End Set
        End Property

        Public Property CatatanKlinis() As String
            Get
                Return _CatatanKlinis
            End Get
            Set(ByVal Value As String)
                _CatatanKlinis = Value
            End Set
        End Property

        Public Property NoRM() As String
            Get
                Return _NoRM
            End Get
            Set(ByVal Value As String)
                _NoRM = Value
            End Set
        End Property

        ''' <summary>
        ''' Each read asks Helper.GenerateTransactionNo for a number, using the fixed code "204" and
        ''' the current clock. On failure it publishes the error and returns an empty string, not
        ''' Nothing. The overload that takes TglOrder uses a separate date-prefixed scheme.
        ''' </summary>
        Public ReadOnly Property NewNoJO() As String
            Get
                Dim noRegistration As String = ""

                Try
                    ' The helper gets _mainConnection as it stands, so this property does not open
                    ' or close the connection itself.
                    noRegistration = Helper.GenerateTransactionNo(_mainConnection, "204", New SqlTypes.SqlDateTime(DateTime.Now))
                Catch ex As Exception
                    ExceptionManager.Publish(ex)
                End Try

                Return noRegistration

            End Get
        End Property

        ''' <summary>
        ''' Leaves the connection string to be set on the base class later; every method needs the
        ''' inherited connection to be usable before it is called.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Stores the string on the base class, which owns the _mainConnection used by every
        ''' command below.
        ''' </summary>
        Public Sub New(ByVal strConnectionString As String)
            MyBase.ConnectionString = strConnectionString
        End Sub

        ''' <summary>
        ''' Inserts the header with eleven parameters taken from the fields. TglOrder,
        ''' CatatanKlinis, the planned date, time and location are not sent here, and InsertHDApp is
        ''' the variant that carries them. It returns True only after the procedure runs. Any
        ''' exception is published and the function falls through to False.
        ''' </summary>
        Public Overrides Function Insert() As Boolean

            ' PEnyimpanan ke tabel WorkListHD dan WorkListDT
            'item ssudah dicek (validasi) sesuai dengan Check ListHD (24-09-2013)
            Dim cmd As New SqlCommand

            cmd.CommandText = "spmd_WorkListHD_Insert"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = _mainConnection

            Try
                ' Parameter types are inferred from the field values, so the fields must be set to
                ' the intended values before the call.
                cmd.Parameters.Add("@NoJO", _NoJO)
                cmd.Parameters.Add("@NoBukti", _NoBukti)
                cmd.Parameters.Add("@NoReg", _NoReg)
                cmd.Parameters.Add("@NoRM", _NoRM)
                cmd.Parameters.Add("@App", _App)
                cmd.Parameters.Add("@KdUnit", _KdUnit)
                cmd.Parameters.Add("@KdPMedis", _KdPMedis)
                cmd.Parameters.Add("@NoTransaksi", _NoTransaksi)
                cmd.Parameters.Add("@Validasi", _Validasi)
                cmd.Parameters.Add("@UsrInsert", _UsrInsert)
                cmd.Parameters.Add("@UsrUpdate", _UsrUpdate)

                ' Open throws if the connection is already open, so this method must be called
                ' with the connection closed. In that case it also returns False after publishing.
                _mainConnection.Open()
                cmd.ExecuteNonQuery()
                ' The Finally block still runs after this Return, so the connection is closed and
                ' the command disposed on success as well as failure.
                Return True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Sets the header's NoTransaksi for NoJO on its own connection with no transaction. It
        ''' uses the same procedure as UpdateHDNoTransaksi, which is meant to run inside a caller's
        ''' transaction, and UpdateHDNoTransaksiFromDeleteReturResep, which is identical to this
        ''' one.
        ''' </summary>
        Public Function UpdateNoTransaksi() As Boolean

            Dim cmd As New SqlCommand

            cmd.CommandText = "spmd_WorkListHD_UpdateNoTransaksi"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = _mainConnection

            Try
                cmd.Parameters.Add("@NoJO", _NoJO)
                cmd.Parameters.Add("@NoTransaksi", _NoTransaksi)
                cmd.Parameters.Add("@UsrUpdate", _UsrUpdate)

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
        ''' Changes one detail row (NoJO plus KdLayan) and then the header's NoTransaksi in one
        ''' transaction. IsDelete picks the procedure and whether the realization date is sent. If
        ''' any step fails, both changes are rolled back, the error is published and False is
        ''' returned.
        ''' </summary>
        Public Function UpdateDTStatusTglRealisasi(ByVal IsDelete As Boolean) As Boolean

            Dim cmd As New SqlCommand
            ' True runs the status-delete procedure. Any other value runs the realization-date
            ' procedure, which also receives @TglRealisasi below.
            Select Case IsDelete
                Case True
                    cmd.CommandText = "spmd_WorkListDT_UpdateStatusDelete"
                Case Else
                    cmd.CommandText = "spmd_WorkListDT_UpdateStatusTglRealisasi"
            End Select
            cmd.CommandType = CommandType.StoredProcedure

            ' The connection is opened and the parameters are added before the Try, so a failure
            ' at this point reaches the caller as an exception instead of returning False, and the
            ' Finally does not run.
            _mainConnection.Open()
            cmd.Connection = _mainConnection

            cmd.Parameters.Add("@NoJO", _NoJO)
            cmd.Parameters.Add("@KdLayan", _KdLayan)
            cmd.Parameters.Add("@KdStatus", _KdStatus)
            cmd.Parameters.Add("@Tutup", _Tutup)
            cmd.Parameters.Add("@UsrUpdate", _UsrUpdate)
            ' With IsDelete False, the unset TglRealisasi would be the Date minimum. That is below
            ' the range of SQL datetime, so the field must be set first.
            If Not IsDelete Then
                cmd.Parameters.Add("@TglRealisasi", _TglRealisasi)
            End If

            ' The command joins _transaction after Begintrans. fHeaderNotExistsDT and
            ' UpdateHDNoTransaksi attach the same _transaction and reuse the connection opened
            ' above, so their work commits or rolls back with this command.
            Me.Begintrans()
            cmd.Transaction = _transaction

            Try
                cmd.ExecuteNonQuery()

                ' Delete path: the header is updated only when fHeaderNotExistsDT returns True,
                ' meaning its query found no rows for NoJO within this transaction. If that check
                ' fails with an exception it returns False, so the header update is skipped but
                ' the detail change still commits.
                If IsDelete Then
                    If fHeaderNotExistsDT() Then
                        ' UpdateHDNoTransaksi reports failure only by returning False. Throwing
                        ' here turns that into an exception so the Catch rolls the detail change
                        ' back.
                        If Not UpdateHDNoTransaksi() Then Throw New Exception("spmd_WorkListHD_UpdateNoTransaksi did not complete.")
                    End If
                Else
                    ' Non-delete path: the header's NoTransaksi is always rewritten after the
                    ' detail row changes.
                    If Not UpdateHDNoTransaksi() Then Throw New Exception("spmd_WorkListHD_UpdateNoTransaksi did not complete.")
                End If


                Me.CommitTrans()
                Return True

            Catch ex As Exception
                ' Undoes the detail change and any header update that already ran. The error is
                ' then published, and the function returns False.
                RollBackTrans()
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
                ' The transaction is disposed on every exit, so a later call must begin a new one
                ' before these helpers can reuse _transaction.
                _transaction.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Helper for UpdateDTStatusTglRealisasi. It neither opens nor closes the connection, so it
        ''' needs the caller's open connection and active _transaction. Called alone on a closed
        ''' connection, ExecuteNonQuery fails, the error is published and False is returned.
        ''' </summary>
        Public Function UpdateHDNoTransaksi() As Boolean
            Dim cmdHD As New SqlCommand
            cmdHD.CommandText = "spmd_WorkListHD_UpdateNoTransaksi"
            cmdHD.CommandType = CommandType.StoredProcedure
            cmdHD.Connection = _mainConnection
            ' Attaching the caller's transaction makes this header update part of the same commit
            ' or rollback as the detail change.
            cmdHD.Transaction = _transaction

            Try
                cmdHD.Parameters.Add("@NoJO", _NoJO)
                cmdHD.Parameters.Add("@NoTransaksi", _NoTransaksi)
                cmdHD.Parameters.Add("@UsrUpdate", _UsrUpdate)

                ' No Finally close here, because the caller closes the connection once it has
                ' committed or rolled back.
                cmdHD.ExecuteNonQuery()

                Return True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                cmdHD.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Writes IsServiced for NoJO. Unlike UpdateHDNoTransaksi it opens the connection itself,
        ''' so it must be called with the connection closed. It cannot run inside
        ''' UpdateDTStatusTglRealisasi's open transaction.
        ''' </summary>
        Public Function UpdateHDIsServiced() As Boolean
            Dim cmd As New SqlCommand

            cmd.CommandText = "spmd_WorkListHD_UpdateIsServiced"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = _mainConnection
            cmd.Transaction = _transaction

            Try
                cmd.Parameters.Add("@NoJO", _NoJO)
                cmd.Parameters.Add("@IsServiced", _IsServiced)
                cmd.Parameters.Add("@UsrUpdate", _UsrUpdate)

                ' Open throws on an already open connection. That exception goes to the Catch, so
                ' the method returns False.
                cmd.Connection.Open()
                cmd.ExecuteNonQuery()
                Return True
            Catch ex As Exception
                If cmd.Connection.State = ConnectionState.Open Then
                    cmd.Connection.Close()
                End If
                ExceptionManager.Publish(ex)
            Finally
                ' The state check means the connection ends closed whether the procedure succeeded
                ' or the Catch already closed it.
                If cmd.Connection.State = ConnectionState.Open Then
                    cmd.Connection.Close()
                End If
                cmd.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Returns True when the header-exists procedure finds no rows for NoJO. It is used by the
        ''' delete path of UpdateDTStatusTglRealisasi to decide whether the header's NoTransaksi
        ''' must change.
        ''' </summary>
        Public Function fHeaderNotExistsDT() As Boolean
            Dim cmd As New SqlCommand

            cmd.CommandText = "spmd_WorkListHD_SelectOneExistsDT"
            cmd.CommandType = CommandType.StoredProcedure

            Dim dt As New DataTable("md_WorkListHD")
            Dim da As New SqlDataAdapter(cmd)
            cmd.Connection = _mainConnection
            ' Inside UpdateDTStatusTglRealisasi the connection is already open and in this
            ' transaction, so the query sees the detail change made moments earlier, before it is
            ' committed.
            cmd.Transaction = _transaction

            Try
                cmd.Parameters.Add("@NoJO", _NoJO)

                ' Fill works on the connection as it finds it, so there is no explicit Open or
                ' Close here.
                da.Fill(dt)
                Return (dt.Rows.Count = 0)
            Catch ex As Exception
                ' Errors are neither published nor rethrown. They read as "rows exist", which
                ' makes the delete path skip the header update.
                Return False
            Finally
                cmd.Dispose()
                da.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Stores only Validasi and UsrUpdate for NoJO on its own connection. Every other header
        ''' column is left as it is.
        ''' </summary>
        Public Function UpdateValidasiByNoJO() As Boolean
            'sudah di cek tapi belum di simpan (Validasi=1) untuk update hard code Catatan Klinis kosong
            '24-09-2013

            Dim cmd As New SqlCommand

            cmd.CommandText = "spmd_WorkListHD_UpdateValidasi"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = _mainConnection

            Try
                cmd.Parameters.Add("@NoJO", _NoJO)
                ' Validasi is sent exactly as it stands in the field, so set it before calling.
                cmd.Parameters.Add("@Validasi", _Validasi)
                cmd.Parameters.Add("@UsrUpdate", _UsrUpdate)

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

        Public Function UpdateHDNoTransaksiFromDeleteReturResep() As Boolean

            Dim cmd As New SqlCommand

            cmd.CommandText = "spmd_WorkListHD_UpdateNoTransaksi"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = _mainConnection

            Try
                cmd.Parameters.Add("@NoJO", _NoJO)
                cmd.Parameters.Add("@NoTransaksi", _NoTransaksi)
                cmd.Parameters.Add("@UsrUpdate", _UsrUpdate)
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

        Public Overrides Function Delete() As Boolean
        End Function

        Public Overrides Function SelectAll() As DataTable
        End Function

        Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
            Dim cmd As New SqlCommand

            ' Only CurrentRecord, NextRecord and PreviousRecord set CommandText.
            Select Case recStatus
                Case DRAVANIXRecStatus.CurrentRecord
                    cmd.CommandText = "spmd_WorkListHD_SelectOne"
                Case DRAVANIXRecStatus.NextRecord
                    cmd.CommandText = "spmd_WorkListHD_SelectOne"
                Case DRAVANIXRecStatus.PreviousRecord
                    cmd.CommandText = "spmd_WorkListHD_SelectOne"
            End Select

            cmd.CommandType = CommandType.StoredProcedure

            Dim dt As New DataTable("md_WorkListHD")
            Dim da As New SqlDataAdapter(cmd)
            cmd.Connection = _mainConnection

            Try
                cmd.Parameters.Add("@NoJO", _NoJO)

                _mainConnection.Open()
                da.Fill(dt)

                ' No rows leaves every field as it was and returns the empty table.
                If dt.Rows.Count > 0 Then

                    ' CStr and CBool throw on DBNull, so a null in any of these columns sends
                    ' control to the Catch and the method returns Nothing. The date columns are
                    ' read through ProcessNull instead.
                    _NoJO = CStr(dt.Rows(0).Item("noJO"))
                    _NoBukti = CStr(dt.Rows(0).Item("nobukti"))
                    _NoReg = CStr(dt.Rows(0).Item("noreg"))
                    _NoRM = CStr(dt.Rows(0).Item("norm"))
                    _App = CStr(dt.Rows(0).Item("app"))
                    _KdUnit = CStr(dt.Rows(0).Item("kdunit"))
                    _KdPMedis = CStr(dt.Rows(0).Item("kdpmedis"))
                    _NoTransaksi = CStr(dt.Rows(0).Item("notransaksi"))
                    _Validasi = CBool(dt.Rows(0).Item("validasi"))
                    _UsrInsert = CStr(dt.Rows(0).Item("usrinsert"))
                    _UsrUpdate = CStr(dt.Rows(0).Item("usrupdate"))
                    ' Unlike SelectOneHD, this read does not load CatatanKlinis, the service
                    ' location or the planned time.
                    _TglOrder = ProcessNull.GetDateTime(dt.Rows(0).Item("tglorder"))
                    _TglRencanaRealisasi = ProcessNull.GetDateTime(dt.Rows(0).Item("tglrencanarealisasi"))
                    _TglInsert = ProcessNull.GetDateTime(dt.Rows(0).Item("tglinsert"))
                    _Tglupdate = ProcessNull.GetDateTime(dt.Rows(0).Item("tglupdate"))
                Else

                End If

                Return dt
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
                da.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Loads the detail row for NoJO and KdLayan, so both must be set. It copies the
        ''' prescription, status, prescription type and clinical note from the first row into the
        ''' fields.
        ''' </summary>
        Public Function SelectOneDT() As DataTable
            Dim cmd As New SqlCommand

            cmd.CommandText = "spmd_WorkListDT_SelectOne"
            cmd.CommandType = CommandType.StoredProcedure

            Dim dt As New DataTable("spmd_WorkListDT_SelectOne")
            Dim da As New SqlDataAdapter(cmd)
            cmd.Connection = _mainConnection

            Try
                cmd.Parameters.Add("@NoJO", _NoJO)
                cmd.Parameters.Add("@KdLayan", _KdLayan)

                _mainConnection.Open()
                da.Fill(dt)

                ' Every column here is read with CStr, so a null in any of them makes the call
                ' publish and return Nothing.
                If dt.Rows.Count > 0 Then

                    _NoJO = CStr(dt.Rows(0).Item("noJO"))
                    _KdLayan = CStr(dt.Rows(0).Item("KdLayan"))
                    _Resep = CStr(dt.Rows(0).Item("resep"))
                    _KdStatus = CStr(dt.Rows(0).Item("kdstatus"))
                    _kdTipeResep = CStr(dt.Rows(0).Item("kdTipeResep"))
                    _CatatanKlinis = CStr(dt.Rows(0).Item("CatatanKlinis"))

                Else

                End If

                Return dt
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
                da.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Returns every detail row for NoJO without touching any field. Use it when the caller
        ''' needs the rows, not the object state.
        ''' </summary>
        Public Function SelectDTByNoJOEdit() As DataTable
            Dim cmd As New SqlCommand

            cmd.CommandText = "dbo.[spmd_WorkListDT_SelectByNoJOEdit]"
            cmd.CommandType = CommandType.StoredProcedure

            Dim dt As New DataTable("md_WorkListDT_SelectByNoJOEdit")
            Dim da As New SqlDataAdapter(cmd)
            cmd.Connection = _mainConnection

            Try
                cmd.Parameters.Add("@NoJO", _NoJO)

                _mainConnection.Open()
                da.Fill(dt)

                Return dt
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
                da.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Deletes the header for NoJO on its own connection with no transaction. Open runs before
        ''' the Try, so an already open or failing connection throws to the caller rather than
        ''' returning False.
        ''' </summary>
        Public Function DeleteHD() As Boolean
            Dim cmd As New SqlCommand

            cmd.CommandText = "dbo.[spmd_WorkListHD_Delete]"
            cmd.CommandType = CommandType.StoredProcedure

            ' Opening here, outside the Try, is what lets an Open failure bypass the Catch and the
            ' Finally.
            _mainConnection.Open()
            cmd.Connection = _mainConnection

            cmd.Parameters.Add("@NoJO", _NoJO)
            Try
                cmd.ExecuteNonQuery()
                Return True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                cmd.Dispose()
                _mainConnection.Close()
            End Try
        End Function

        ''' <summary>
        ''' Same procedure as SelectOne, but it also loads CatatanKlinis, kd_lokasilayan and
        ''' JamRencanaRealisasi. After this call every value UpdateHDKdLokasiLayan sends is filled,
        ''' so a caller can change one of them and keep the rest.
        ''' </summary>
        Public Function SelectOneHD() As DataTable
            Dim cmd As New SqlCommand

            cmd.CommandText = "dbo.[spmd_WorkListHD_SelectOne]"
            cmd.CommandType = CommandType.StoredProcedure

            Dim dt As New DataTable("md_WorkListHD_SelectOne")
            Dim da As New SqlDataAdapter(cmd)
            cmd.Connection = _mainConnection

            Try
                cmd.Parameters.Add("@NoJO", _NoJO)

                _mainConnection.Open()
                da.Fill(dt)
                If dt.Rows.Count > 0 Then

                    _NoJO = CStr(dt.Rows(0).Item("noJO"))
                    _NoBukti = CStr(dt.Rows(0).Item("nobukti"))
                    _NoReg = CStr(dt.Rows(0).Item("noreg"))
                    _NoRM = CStr(dt.Rows(0).Item("norm"))
                    _App = CStr(dt.Rows(0).Item("app"))
                    _KdUnit = CStr(dt.Rows(0).Item("kdunit"))
                    _KdPMedis = CStr(dt.Rows(0).Item("kdpmedis"))
                    _NoTransaksi = CStr(dt.Rows(0).Item("notransaksi"))
                    _Validasi = CBool(dt.Rows(0).Item("validasi"))
                    _UsrInsert = CStr(dt.Rows(0).Item("usrinsert"))
                    _UsrUpdate = CStr(dt.Rows(0).Item("usrupdate"))
                    _TglOrder = ProcessNull.GetDateTime(dt.Rows(0).Item("tglorder"))
                    _TglRencanaRealisasi = ProcessNull.GetDateTime(dt.Rows(0).Item("tglrencanarealisasi"))
                    ' CatatanKlinis uses CStr, so a null note fails the whole read. The location
                    ' and time that follow go through ProcessNull.GetString instead.
                    _CatatanKlinis = CStr(dt.Rows(0).Item("CatatanKlinis"))
                    _kdLokasiLayan = ProcessNull.GetString(dt.Rows(0).Item("kd_lokasilayan"))
                    _JamRencanaRealisasi = ProcessNull.GetString(dt.Rows(0).Item("JamRencanaRealisasi"))
                    _TglInsert = ProcessNull.GetDateTime(dt.Rows(0).Item("tglinsert"))
                    _Tglupdate = ProcessNull.GetDateTime(dt.Rows(0).Item("tglupdate"))

                Else
                End If

                Return dt
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
                da.Dispose()
            End Try

        End Function


        ''' <summary>
        ''' Updates the service location, planned date and planned time of the header for NoJO. It
        ''' opens its own connection, so it cannot run inside the transaction of
        ''' UpdateDTStatusTglRealisasi. TglRencanaRealisasi must be set, because the minimum Date is
        ''' outside SQL datetime.
        ''' </summary>
        Public Function UpdateHDKdLokasiLayan() As Boolean
            Dim cmd As New SqlCommand

            cmd.CommandText = "spmd_WorkListHD_UpdateKdLokasiLayan"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = _mainConnection
            cmd.Transaction = _transaction

            Try
                cmd.Parameters.Add("@NoJO", _NoJO)
                ' The procedure's parameter is named @kd_lokasilayan here, while InsertHDApp sends
                ' the same value as @KdLokasiLayan.
                cmd.Parameters.Add("@kd_lokasilayan", _kdLokasiLayan)
                cmd.Parameters.Add("@TglRencanaRealisasi", _TglRencanaRealisasi)
                cmd.Parameters.Add("@JamRencanaRealisasi", _JamRencanaRealisasi)
                cmd.Parameters.Add("@UsrUpdate", _UsrUpdate)

                cmd.Connection.Open()
                cmd.ExecuteNonQuery()
                Return True
            Catch ex As Exception
                If cmd.Connection.State = ConnectionState.Open Then
                    cmd.Connection.Close()
                End If
                ExceptionManager.Publish(ex)
            Finally
                If cmd.Connection.State = ConnectionState.Open Then
                    cmd.Connection.Close()
                End If
                cmd.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Inserts the header with sixteen parameters. Beyond what Insert sends, it adds the
        ''' clinical note, order date, planned date and time, and service location, so all of these
        ''' should be set first. On failure the error is published and False is returned.
        ''' </summary>
        Public Function InsertHDApp() As Boolean
            Dim cmd As New SqlCommand

            cmd.CommandText = "spmd_WorkListHD_Insert_App"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = _mainConnection

            Try
                cmd.Parameters.Add("@NoJO", _NoJO)
                cmd.Parameters.Add("@NoBukti", _NoBukti)
                cmd.Parameters.Add("@NoReg", _NoReg)
                cmd.Parameters.Add("@NoRM", _NoRM)
                cmd.Parameters.Add("@App", _App)
                cmd.Parameters.Add("@KdUnit", _KdUnit)
                cmd.Parameters.Add("@KdPMedis", _KdPMedis)
                cmd.Parameters.Add("@NoTransaksi", _NoTransaksi)
                cmd.Parameters.Add("@Validasi", _Validasi)

                cmd.Parameters.Add("@CatatanKlinis", _CatatanKlinis)
                ' TglOrder and TglRencanaRealisasi are both passed as datetime. Left unset, they
                ' hold the Date minimum, which is outside that range, so the insert would fail.
                cmd.Parameters.Add("@TglOrder", _TglOrder)
                cmd.Parameters.Add("@UsrInsert", _UsrInsert)
                cmd.Parameters.Add("@UsrUpdate", _UsrUpdate)
                cmd.Parameters.Add("@TglRencanaRealisasi", _TglRencanaRealisasi)
                cmd.Parameters.Add("@JamRencanaRealisasi", _JamRencanaRealisasi)
                cmd.Parameters.Add("@KdLokasiLayan", _kdLokasiLayan)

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
        ''' Builds the next order number for the day of TglOrder from the highest number the
        ''' procedure returns for that date. The result is the eight-digit date followed by a
        ''' counter of at least four digits. With no rows, or on error after publishing, the
        ''' property returns Nothing.
        ''' </summary>
        Public ReadOnly Property NewNoJO(ByVal TglOrder As DateTime) As String
            Get
                Dim cmd As New SqlCommand

                cmd.CommandText = "spmd_WorkListHD_maxNoJOByTglOrder"
                cmd.CommandType = CommandType.StoredProcedure

                Dim dt As New DataTable("MaxNoJO")
                Dim da As New SqlDataAdapter(cmd)
                Dim MaxNoJOAfter As String
                cmd.Connection = _mainConnection

                Try
                    cmd.Parameters.Add("@TglOrder", TglOrder)

                    _mainConnection.Open()

                    da.Fill(dt)

                    ' Rows with a blank maximum still produce a number. Only an empty result
                    ' leaves the property Nothing.
                    If dt.Rows.Count > 0 Then

                        Dim MaxNoJOBefore As String
                        MaxNoJOBefore = ProcessNull.GetString(dt.Rows(0).Item("NoJOMax"))
                        ' A maximum that is only spaces counts as empty and starts the day at
                        ' 0001.
                        If Len(Trim(MaxNoJOBefore)) > 0 Then
                            ' The first eight characters are compared with the order date string. A
                            ' highest number from another day, or an empty one, restarts the
                            ' counter at 0001.
                            If Format(TglOrder, "yyyyMMdd") = Left(MaxNoJOBefore, 8) Then
                                ' With order day D and a stored maximum of D followed by 0041,
                                ' Right takes "0041" and adds 1, and "0###" pads the result to
                                ' "0042". A counter past 9999 becomes 10000 and the number grows
                                ' by one character. A non-numeric last four characters makes CType
                                ' throw, so the call returns Nothing.
                                MaxNoJOAfter = Format(TglOrder, "yyyyMMdd") + Format(CType(Right(MaxNoJOBefore, 4), Integer) + 1, "0###")
                            Else
                                MaxNoJOAfter = Format(TglOrder, "yyyyMMdd") + Format(1, "0###")
                            End If
                        Else
                            MaxNoJOAfter = Format(TglOrder, "yyyyMMdd") + Format(1, "0###")
                        End If

                        ' Assigning to the property name sets its return value. Reaching the end
                        ' of Get without this line returns Nothing.
                        NewNoJO = MaxNoJOAfter
                    Else

                    End If

                Catch ex As Exception
                    ExceptionManager.Publish(ex)
                Finally
                    _mainConnection.Close()
                    cmd.Dispose()
                    da.Dispose()
                End Try

            End Get
        End Property

        ''' <summary>
        ''' A blank AsalPasien runs the procedure filtered only by planned date and KdPMedis.
        ''' Otherwise the variant that also filters by App runs, with the trimmed value.
        ''' AsalPasien.Trim is called before the Try, so Nothing throws to the caller.
        ''' </summary>
        Public Function SelectByTglRencanaRealisasiKdPMedisAndOrApp(ByVal AsalPasien As String) As DataTable
            Dim cmd As New SqlCommand
            ' Both the procedure choice and the @App parameter below test the same trimmed length,
            ' so the parameter list always matches the chosen procedure.
            If Len(AsalPasien.Trim) = 0 Then
                cmd.CommandText = "spmd_WorkListHD_SelectByTglRencanaRealisasiKdPMedis"
            Else
                cmd.CommandText = "spmd_WorkListHD_SelectByTglRencanaRealisasiKdPMedisApp"

            End If

            cmd.CommandType = CommandType.StoredProcedure

            Dim dt As New DataTable("md_WorkList")
            Dim da As New SqlDataAdapter(cmd)
            cmd.Connection = _mainConnection

            Try
                cmd.Parameters.Add("@TglRencanaRealisasi", _TglRencanaRealisasi)
                cmd.Parameters.Add("@KdPMedis", _KdPMedis)
                ' Only the App variant receives this parameter, and it gets the trimmed text, so
                ' leading or trailing spaces never reach the filter.
                If Len(AsalPasien.Trim) > 0 Then
                    cmd.Parameters.Add("@App", AsalPasien.Trim)
                End If

                _mainConnection.Open()
                da.Fill(dt)

                Return dt
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
                da.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Lists the prescription work items for the planned date in TglRencanaRealisasi. The
        ''' NotByDate variant below runs without any date.
        ''' </summary>
        Public Function SelectByTglRencanaRealisasiForResepRJ() As DataTable
            Dim cmd As New SqlCommand

            cmd.CommandText = "spmd_WorkList_SelectForResepRJ"
            cmd.CommandType = CommandType.StoredProcedure

            Dim dt As New DataTable("spmd_WorkList_SelectForResepRJ")
            Dim da As New SqlDataAdapter(cmd)
            cmd.Connection = _mainConnection

            Try
                cmd.Parameters.Add("@TglRencanaRealisasi", _TglRencanaRealisasi)

                _mainConnection.Open()
                da.Fill(dt)

                Return dt
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
                da.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Takes no parameters, so TglRencanaRealisasi is ignored. The DataTable shares its name
        ''' with the dated variant above, so the two results cannot be told apart by table name.
        ''' </summary>
        Public Function SelectByTglRencanaRealisasiForResepRJNotByDate() As DataTable
            Dim cmd As New SqlCommand

            cmd.CommandText = "spmd_WorkList_SelectForResepRJNotByDate"
            cmd.CommandType = CommandType.StoredProcedure

            Dim dt As New DataTable("spmd_WorkList_SelectForResepRJ")
            Dim da As New SqlDataAdapter(cmd)
            cmd.Connection = _mainConnection

            Try
                _mainConnection.Open()
                da.Fill(dt)

                Return dt
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
                da.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Same pattern as the dated list above with the RD procedure; only TglRencanaRealisasi
        ''' filters the rows.
        ''' </summary>
        Public Function SelectByTglRencanaRealisasiForResepRD() As DataTable
            Dim cmd As New SqlCommand

            cmd.CommandText = "spmd_WorkList_SelectForResepRD"
            cmd.CommandType = CommandType.StoredProcedure

            Dim dt As New DataTable("spmd_WorkList_SelectForResepRD")
            Dim da As New SqlDataAdapter(cmd)
            cmd.Connection = _mainConnection

            Try
                cmd.Parameters.Add("@TglRencanaRealisasi", _TglRencanaRealisasi)

                _mainConnection.Open()
                da.Fill(dt)

                Return dt
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
                da.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Parameterless RD list; the table name is the same as the dated RD variant's.
        ''' </summary>
        Public Function SelectByTglRencanaRealisasiForResepRDNotByDate() As DataTable
            Dim cmd As New SqlCommand

            cmd.CommandText = "spmd_WorkList_SelectForResepRDNotByDate"
            cmd.CommandType = CommandType.StoredProcedure

            Dim dt As New DataTable("spmd_WorkList_SelectForResepRD")
            Dim da As New SqlDataAdapter(cmd)
            cmd.Connection = _mainConnection

            Try
                _mainConnection.Open()
                da.Fill(dt)

                Return dt
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
                da.Dispose()
            End Try
        End Function


        ''' <summary>
        ''' Dated RI list filtered by TglRencanaRealisasi. On error it publishes and returns
        ''' Nothing, like the other lists.
        ''' </summary>
        Public Function SelectByTglRencanaRealisasiForResepRI() As DataTable
            Dim cmd As New SqlCommand

            cmd.CommandText = "spmd_WorkList_SelectForResepRI"
            cmd.CommandType = CommandType.StoredProcedure

            Dim dt As New DataTable("spmd_WorkList_SelectForResepRI")
            Dim da As New SqlDataAdapter(cmd)
            cmd.Connection = _mainConnection

            Try
                cmd.Parameters.Add("@TglRencanaRealisasi", _TglRencanaRealisasi)


                _mainConnection.Open()
                da.Fill(dt)

                Return dt
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
                da.Dispose()
            End Try
        End Function


        ''' <summary>
        ''' Parameterless RI list; any value in TglRencanaRealisasi has no effect.
        ''' </summary>
        Public Function SelectByTglRencanaRealisasiForResepRINotByDate() As DataTable
            Dim cmd As New SqlCommand

            cmd.CommandText = "spmd_WorkList_SelectForResepRINotByDate"
            cmd.CommandType = CommandType.StoredProcedure

            Dim dt As New DataTable("spmd_WorkList_SelectForResepRI")
            Dim da As New SqlDataAdapter(cmd)
            cmd.Connection = _mainConnection

            Try
                _mainConnection.Open()
                da.Fill(dt)

                Return dt
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
                da.Dispose()
            End Try
        End Function


        ''' <summary>
        ''' Returns the return-prescription work items for the planned date in TglRencanaRealisasi.
        ''' </summary>
        Public Function SelectByTglRencanaRealisasiForReturResepRI() As DataTable
            Dim cmd As New SqlCommand

            cmd.CommandText = "spmd_WorkList_SelectForReturResepRI"
            cmd.CommandType = CommandType.StoredProcedure

            Dim dt As New DataTable("spmd_WorkList_SelectForReturResepRI")
            Dim da As New SqlDataAdapter(cmd)
            cmd.Connection = _mainConnection

            Try
                cmd.Parameters.Add("@TglRencanaRealisasi", _TglRencanaRealisasi)

                _mainConnection.Open()
                da.Fill(dt)

                Return dt
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
                da.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Date-free return-prescription list; this one gives its table a name of its own.
        ''' </summary>
        Public Function SelectByTglRencanaRealisasiForReturResepRINotByDate() As DataTable
            Dim cmd As New SqlCommand

            cmd.CommandText = "spmd_WorkList_SelectForReturResepRINotByDate"
            cmd.CommandType = CommandType.StoredProcedure

            Dim dt As New DataTable("spmd_WorkList_SelectForReturResepRINotByDate")
            Dim da As New SqlDataAdapter(cmd)
            cmd.Connection = _mainConnection

            Try
                _mainConnection.Open()
                da.Fill(dt)

                Return dt
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
                da.Dispose()
            End Try
        End Function


        ''' <summary>
        ''' Lists the prescription receipts for the planned date. The table reuses the name of the
        ''' RI prescription list.
        ''' </summary>
        Public Function SelectByTglRencanaRealisasiForNotaResepRI() As DataTable
            Dim cmd As New SqlCommand

            cmd.CommandText = "spmd_WorkList_SelectForNotaResepRI"
            cmd.CommandType = CommandType.StoredProcedure

            Dim dt As New DataTable("spmd_WorkList_SelectForResepRI")
            Dim da As New SqlDataAdapter(cmd)
            cmd.Connection = _mainConnection

            Try
                cmd.Parameters.Add("@TglRencanaRealisasi", _TglRencanaRealisasi)

                _mainConnection.Open()
                da.Fill(dt)

                Return dt
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
                da.Dispose()
            End Try
        End Function
        ''' <summary>
        ''' RJ receipts for the planned date; the table name is the RJ prescription list's.
        ''' </summary>
        Public Function SelectByTglRencanaRealisasiForNotaResepRJ() As DataTable
            Dim cmd As New SqlCommand

            cmd.CommandText = "spmd_WorkList_SelectForNotaResepRJ"
            cmd.CommandType = CommandType.StoredProcedure

            Dim dt As New DataTable("spmd_WorkList_SelectForResepRJ")
            Dim da As New SqlDataAdapter(cmd)
            cmd.Connection = _mainConnection

            Try
                cmd.Parameters.Add("@TglRencanaRealisasi", _TglRencanaRealisasi)

                _mainConnection.Open()
                da.Fill(dt)

                Return dt
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
                da.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' RD receipts for the planned date; the table name is the RD prescription list's.
        ''' </summary>
        Public Function SelectByTglRencanaRealisasiForNotaResepRD() As DataTable
            Dim cmd As New SqlCommand

            cmd.CommandText = "spmd_WorkList_SelectForNotaResepRD"
            cmd.CommandType = CommandType.StoredProcedure

            Dim dt As New DataTable("spmd_WorkList_SelectForResepRD")
            Dim da As New SqlDataAdapter(cmd)
            cmd.Connection = _mainConnection

            Try
                cmd.Parameters.Add("@TglRencanaRealisasi", _TglRencanaRealisasi)

                _mainConnection.Open()
                da.Fill(dt)

                Return dt
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
                da.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' RB receipts for the planned date, filtered only by TglRencanaRealisasi.
        ''' </summary>
        Public Function SelectByTglRencanaRealisasiForNotaResepRB() As DataTable
            Dim cmd As New SqlCommand

            cmd.CommandText = "spmd_WorkList_SelectForNotaResepRB"
            cmd.CommandType = CommandType.StoredProcedure

            Dim dt As New DataTable("spmd_WorkList_SelectForNotaResepRB")
            Dim da As New SqlDataAdapter(cmd)
            cmd.Connection = _mainConnection

            Try
                cmd.Parameters.Add("@TglRencanaRealisasi", _TglRencanaRealisasi)

                _mainConnection.Open()
                da.Fill(dt)

                Return dt
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
                da.Dispose()
            End Try
        End Function
        ''' <summary>
        ''' Second RB receipt procedure with the same date parameter. Its table takes the name used
        ''' by the first RB variant.
        ''' </summary>
        Public Function SelectByTglRencanaRealisasiForNotaResepRB2() As DataTable
            Dim cmd As New SqlCommand

            cmd.CommandText = "spmd_WorkList_SelectForNotaResepRB2"
            cmd.CommandType = CommandType.StoredProcedure

            Dim dt As New DataTable("spmd_WorkList_SelectForNotaResepRB")
            Dim da As New SqlDataAdapter(cmd)
            cmd.Connection = _mainConnection

            Try
                cmd.Parameters.Add("@TglRencanaRealisasi", _TglRencanaRealisasi)

                _mainConnection.Open()
                da.Fill(dt)

                Return dt
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
                da.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Finds detail rows by NoBukti, NoReg, KdPMedis and App, so all four must be set. It
        ''' copies NoJO, Resep, KdLayan and KdTipeResep from the first row, which lets later calls
        ''' such as SelectOneDT or SelectOneHD work on the order found.
        ''' </summary>
        Public Function SelectByNobuktiNoRegKdPMedisApp() As DataTable
            Dim cmd As New SqlCommand

            cmd.CommandText = "spmd_WorkListDT_SelectByNobuktiNoRegKdPMedisApp"
            cmd.CommandType = CommandType.StoredProcedure

            Dim dt As New DataTable("md_WorkListDT")
            Dim da As New SqlDataAdapter(cmd)
            cmd.Connection = _mainConnection

            Try
                cmd.Parameters.Add("@NoBukti", _NoBukti)
                cmd.Parameters.Add("@NoReg", _NoReg)
                cmd.Parameters.Add("@KdPMedis", _KdPMedis)
                cmd.Parameters.Add("@App", _App)

                _mainConnection.Open()
                da.Fill(dt)

                ' With several matches only the first row sets the fields, and no match leaves
                ' NoJO and the rest unchanged.
                If dt.Rows.Count > 0 Then
                    _NoJO = CStr(dt.Rows(0).Item("NoJO"))
                    _Resep = CStr(dt.Rows(0).Item("Resep"))
                    _KdLayan = CStr(dt.Rows(0).Item("KdLayan"))
                    _kdTipeResep = CStr(dt.Rows(0).Item("KdTipeResep"))
                End If

                Return dt
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmd.Dispose()
                da.Dispose()
            End Try

        End Function

    End Class
End Namespace
