Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes

Imports DRAVANIX.Common

Namespace BussinessRules
    ''' <summary>
    ''' Opening-stock record for one item in one warehouse and storage location. Each method runs
    ''' one stored procedure on the inherited _mainConnection and takes its inputs from the
    ''' properties below, not from method arguments.
    ''' </summary>
    Public Class inisialisasi
        Inherits BRInteractionBase

#Region " Member Variables "

        ''' <summary>
        ''' Every field starts as Null. Only the property setters change them, and the key setters
        ''' refuse Null.
        ''' </summary>
        Private _kdgudang As SqlString
        Private _kdlokasi As SqlString
        Private _nama As SqlString
        Private _kdbarang As SqlString
        Private _satuan As SqlString
        Private _updater As SqlString
        Private _qty As SqlDouble
        Private _lupdate1 As SqlDateTime
        Private _Ex As SqlClient.SqlException

#End Region

#Region " Constructors "

        Public Sub New()
        End Sub

        ''' <summary>
        ''' The parameterless constructor sets no connection string. This one stores it on the base
        ''' class, which owns _mainConnection.
        ''' </summary>
        Public Sub New(ByVal strConnectionString As String)
            MyBase.ConnectionString = strConnectionString
        End Sub

#End Region

#Region " Method Insert "

        ''' <summary>
        ''' Writes one row from KdBarang, KdGudang, KdLokasi, Qty, Satuan, lupdate1 and updater. A
        ''' SqlString or SqlDouble field whose setter was never called is still Null and reaches the
        ''' procedure as SQL NULL.
        ''' </summary>
        Public Overloads Overrides Function Insert() As Boolean

            Dim cmdToExecute As SqlCommand = New SqlCommand

            With cmdToExecute
                .CommandText = "spfm_Inisialisasi_Insert"
                .CommandType = CommandType.StoredProcedure
                .Connection = _mainConnection
            End With

            ' Any exception from building the parameters, from Open or from the procedure is
            ' published and not rethrown. Insert then ends without reaching Return True and yields
            ' False, so callers must check the result.
            Try
                ' Sizes cut longer inputs before sending: item code, unit and updater to 10
                ' characters, warehouse and location to 5. DataRowVersion.Proposed and the empty
                ' source column have no effect, since the command runs directly and not through a
                ' DataAdapter update.
                With cmdToExecute.Parameters
                    ' @sKdBarang
                    .Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, _
                        "", DataRowVersion.Proposed, _kdbarang))

                    ' @sKdGudang
                    .Add(New SqlParameter("@skdGudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, _
                        "", DataRowVersion.Proposed, _kdgudang))

                    ' @sKdLokasi
                    .Add(New SqlParameter("@skdLokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, _
                        "", DataRowVersion.Proposed, _kdlokasi))
                    ' @fqty
                    .Add(New SqlParameter("@fqty", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, _
                        "", DataRowVersion.Proposed, _qty))
                    ' @sSATUAN
                    .Add(New SqlParameter("@ssatuan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, _
                        "", DataRowVersion.Proposed, _satuan))
                    ' @dalupdate1
                    .Add(New SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, _
                        "", DataRowVersion.Proposed, _lupdate1))

                    ' @sUpdater
                    .Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, _
                        "", DataRowVersion.Proposed, updater))
                End With


                ' Open throws if _mainConnection is already open, so every method here must leave
                ' it closed. The Finally block closes it after success and after failure alike,
                ' and closing an unopened connection does nothing.
                _mainConnection.Open()
                cmdToExecute.ExecuteNonQuery()

                Return True

            Catch ex As Exception
                ' some error occured. Publish the Exception object
                ExceptionManager.Publish(ex)
            Finally
                ' Close connection.
                _mainConnection.Close()
                ' Only the command is disposed. The connection is kept because it is inherited and
                ' the next call opens it again.
                cmdToExecute.Dispose()
            End Try

        End Function

#End Region

#Region " Method Update "

        ''' <summary>
        ''' Sends the same seven parameters as Insert, with the same names, types and sizes. Keep
        ''' the two lists in step when a column changes. Returns False when the call fails.
        ''' </summary>
        Public Overloads Overrides Function Update() As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand

            With cmdToExecute
                .CommandText = "spfm_Inisialisasi_Update"
                .CommandType = CommandType.StoredProcedure
                .Connection = _mainConnection
            End With

            Try
                With cmdToExecute.Parameters
                    ' @sKdBarang
                    .Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, _
                        "", DataRowVersion.Proposed, _kdbarang))

                    ' @sKdGudang
                    .Add(New SqlParameter("@skdGudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, _
                        "", DataRowVersion.Proposed, _kdgudang))

                    ' @sKdLokasi
                    .Add(New SqlParameter("@skdLokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, _
                        "", DataRowVersion.Proposed, _kdlokasi))
                    ' @fqty
                    .Add(New SqlParameter("@fqty", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, _
                        "", DataRowVersion.Proposed, _qty))
                    ' @sSATUAN
                    .Add(New SqlParameter("@ssatuan", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, _
                        "", DataRowVersion.Proposed, _satuan))
                    ' @dalupdate1
                    .Add(New SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, _
                        "", DataRowVersion.Proposed, _lupdate1))

                    ' @sUpdater
                    .Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, _
                        "", DataRowVersion.Proposed, updater))
                End With


                _mainConnection.Open()
                cmdToExecute.ExecuteNonQuery()

                Return True

            Catch ex As Exception
                ' some error occured. Publish the Exception object
                ExceptionManager.Publish(ex)
            Finally
                ' Close connection.
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try

        End Function

#End Region

#Region " Method Delete "
        ''' <summary>
        ''' Sends only the three-part key of item, warehouse and location. Qty, Satuan and the
        ''' update fields are not needed here. Returns False on failure, as Insert does.
        ''' </summary>
        Public Overloads Overrides Function Delete() As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand

            With cmdToExecute
                .CommandText = "spfm_inisialisasi_Delete"
                ' mengeset tipe command, dalam hal ini stored procedure
                .CommandType = CommandType.StoredProcedure
                ' menentukan koneksi, dalam hal ini mempergunakan system koneksi baku dari si sistem
                .Connection = _mainConnection

            End With

            Try
                ' menambahkan parameter-parameter sesuai dengan stored procedurenya
                With cmdToExecute.Parameters
                    .Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, _
                    "", DataRowVersion.Proposed, _kdbarang))
                    .Add(New SqlParameter("@skdGudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, _
                    "", DataRowVersion.Proposed, _kdgudang))
                    .Add(New SqlParameter("@skdLokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, _
                    "", DataRowVersion.Proposed, _kdlokasi))

                End With
                ' membuka koneksi, dan eksekusi stored procedure diatas
                _mainConnection.Open()
                cmdToExecute.ExecuteNonQuery()

                Return True
            Catch ex As Exception
                ' some error occured. Publish the Exception object
                ExceptionManager.Publish(ex)
            Finally
                ' Close connection.
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
        End Function
#End Region

#Region " Method SelectOne "
        ''' <summary>
        ''' recStatus is not read. The lookup uses item, warehouse and location only. On failure the
        ''' exception is published and Nothing is returned.
        ''' </summary>
        Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
            Dim cmdToExecute As SqlCommand = New SqlCommand
            ' nama stored procedure
            cmdToExecute.CommandText = "spfm_inisialisasi_SelectOneByGdLokasi"
            ' mengeset tipe command, dalam hal ini stored procedure
            cmdToExecute.CommandType = CommandType.StoredProcedure
            ' menampung hasil dari select statement
            Dim result As DataTable = New DataTable("inisialisasi")
            ' menentukan sqlDataAdapter, dalam hal ini hanya diperlukan satu tabel saja
            Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)

            ' menentukan koneksi, dalam hal ini mempergunakan system koneksi baku dari si sistem
            cmdToExecute.Connection = _mainConnection

            Try
                ' menambahkan parameter-parameter sesuai dengan stored procedure-nya
                ' dalam hal ini cuma ada parameter kunci tabel,
                cmdToExecute.Parameters.Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, _
                    "", DataRowVersion.Proposed, _kdbarang))
                cmdToExecute.Parameters.Add(New SqlParameter("@skdGudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, _
                    "", DataRowVersion.Proposed, _kdgudang))
                cmdToExecute.Parameters.Add(New SqlParameter("@skdLokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, _
                   "", DataRowVersion.Proposed, _kdlokasi))

                ' buka koneksi, isi dataset dengan memanggil method Fill dari SqlDataAdapter
                _mainConnection.Open()
                ' The connection was opened by hand above, so Fill leaves it open. The Finally
                ' block is what closes it.
                adapter.Fill(result)
                Return result
            Catch ex As Exception
                ' some error occured. Publish the Exception object
                ExceptionManager.Publish(ex)
                result.Dispose()
            Finally
                ' Close connection.
                _mainConnection.Close()
                cmdToExecute.Dispose()
                adapter.Dispose()
            End Try
        End Function

#End Region

        ''' <summary>
        ''' True only when the procedure returns at least one row for this item, warehouse and
        ''' location. With no rows, or after an exception is published, the function ends without
        ''' Return and yields False. So False alone does not show that no history exists.
        ''' </summary>
        Public Overloads Function _IfHistoryExist() As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand
            ' nama stored procedure
            cmdToExecute.CommandText = "spfm_inisialisasi_IfHistoryExists"
            ' mengeset tipe command, dalam hal ini stored procedure
            cmdToExecute.CommandType = CommandType.StoredProcedure
            ' menampung hasil dari select statement
            Dim result As DataTable = New DataTable("inisialisasi")
            ' menentukan sqlDataAdapter, dalam hal ini hanya diperlukan satu tabel saja
            Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)

            ' menentukan koneksi, dalam hal ini mempergunakan system koneksi baku dari si sistem
            cmdToExecute.Connection = _mainConnection

            Try
                ' menambahkan parameter-parameter sesuai dengan stored procedure-nya
                ' dalam hal ini cuma ada parameter kunci tabel,
                cmdToExecute.Parameters.Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, _
                    "", DataRowVersion.Proposed, _kdbarang))
                cmdToExecute.Parameters.Add(New SqlParameter("@skdGudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, _
                    "", DataRowVersion.Proposed, _kdgudang))
                cmdToExecute.Parameters.Add(New SqlParameter("@skdLokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, _
                   "", DataRowVersion.Proposed, _kdlokasi))

                ' buka koneksi, isi dataset dengan memanggil method Fill dari SqlDataAdapter
                _mainConnection.Open()
                ' Only the row count is used. The columns the procedure returns do not matter
                ' here.
                adapter.Fill(result)
                If result.Rows.Count > 0 Then
                    Return True
                End If
            Catch ex As Exception
                ' some error occured. Publish the Exception object
                ExceptionManager.Publish(ex)
            Finally
                ' Close connection.
                _mainConnection.Close()
                cmdToExecute.Dispose()
                adapter.Dispose()
                result.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Only the item code is sent, so the answer ignores KdGudang and KdLokasi. True means at
        ''' least one row came back. No rows, or a published exception, give False.
        ''' </summary>
        Public Overloads Function _IfHargaEmpty() As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand
            ' nama stored procedure
            cmdToExecute.CommandText = "spfm_inisialisasi_IfHargaEmpty"
            ' mengeset tipe command, dalam hal ini stored procedure
            cmdToExecute.CommandType = CommandType.StoredProcedure
            ' menampung hasil dari select statement
            Dim result As DataTable = New DataTable("inisialisasi")
            ' menentukan sqlDataAdapter, dalam hal ini hanya diperlukan satu tabel saja
            Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)

            ' menentukan koneksi, dalam hal ini mempergunakan system koneksi baku dari si sistem
            cmdToExecute.Connection = _mainConnection

            Try
                ' menambahkan parameter-parameter sesuai dengan stored procedure-nya
                ' dalam hal ini cuma ada parameter kunci tabel,
                cmdToExecute.Parameters.Add(New SqlParameter("@skdBarang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, _
                    "", DataRowVersion.Proposed, _kdbarang))

                ' buka koneksi, isi dataset dengan memanggil method Fill dari SqlDataAdapter
                _mainConnection.Open()
                adapter.Fill(result)
                If result.Rows.Count > 0 Then
                    Return True
                End If
            Catch ex As Exception
                ' some error occured. Publish the Exception object
                ExceptionManager.Publish(ex)
            Finally
                ' Close connection.
                _mainConnection.Close()
                cmdToExecute.Dispose()
                adapter.Dispose()
                result.Dispose()
            End Try
        End Function

#Region " Method SelectAll "

        ''' <summary>
        ''' Lists items of one warehouse and location for checking, narrowed by the first character
        ''' of Nama. On failure the exception is published and Nothing is returned.
        ''' </summary>
        Public Function SelectForGridCheckItem() As DataTable
            Dim cmdToExecute As SqlCommand = New SqlCommand
            ' nama stored procedure
            cmdToExecute.CommandText = "spfm_inisialisasi_CheckList"
            ' mengeset tipe command, dalam hal ini stored procedure
            cmdToExecute.CommandType = CommandType.StoredProcedure
            ' menampung hasil dari select statement
            Dim result As DataTable = New DataTable("inisialisasi")
            ' menentukan sqlDataAdapter, dalam hal ini hanya diperlukan satu tabel saja
            Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)

            ' menentukan koneksi, dalam hal ini mempergunakan system koneksi baku dari si sistem
            cmdToExecute.Connection = _mainConnection

            Try
                ' menambahkan parameter-parameter sesuai dengan stored procedure-nya
                cmdToExecute.Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, _
                    "", DataRowVersion.Proposed, _kdgudang))
                cmdToExecute.Parameters.Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, _
                    "", DataRowVersion.Proposed, _kdlokasi))

                ' The parameter size is 1, so only the first character of Nama reaches the
                ' procedure. For example, "Amoxicillin" is sent as "A".
                cmdToExecute.Parameters.Add(New SqlParameter("@snama", SqlDbType.Char, 1, ParameterDirection.Input, False, 0, 0, _
                    "", DataRowVersion.Proposed, _nama))

                ' buka koneksi, isi dataset dengan memanggil method Fill dari SqlDataAdapter
                _mainConnection.Open()
                adapter.Fill(result)
                Return result

            Catch ex As Exception
                ' some error occured. Publish the Exception object
                ExceptionManager.Publish(ex)
            Finally
                ' Close connection.
                _mainConnection.Close()
                ' result is not disposed here because it is the table handed back to the caller.
                cmdToExecute.Dispose()
                adapter.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Takes the same three inputs as SelectForGridCheckItem but runs a different procedure.
        ''' Returns Nothing on failure.
        ''' </summary>
        Public Function SelectForItemPostedByName() As DataTable
            Dim cmdToExecute As SqlCommand = New SqlCommand
            ' nama stored procedure
            cmdToExecute.CommandText = "spfm_inisialisasi_SelectForItemPostedByName"
            ' mengeset tipe command, dalam hal ini stored procedure
            cmdToExecute.CommandType = CommandType.StoredProcedure
            ' menampung hasil dari select statement
            Dim result As DataTable = New DataTable("inisialisasi")
            ' menentukan sqlDataAdapter, dalam hal ini hanya diperlukan satu tabel saja
            Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)

            ' menentukan koneksi, dalam hal ini mempergunakan system koneksi baku dari si sistem
            cmdToExecute.Connection = _mainConnection

            Try
                ' menambahkan parameter-parameter sesuai dengan stored procedure-nya
                cmdToExecute.Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, _
                    "", DataRowVersion.Proposed, _kdgudang))
                cmdToExecute.Parameters.Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, _
                    "", DataRowVersion.Proposed, _kdlokasi))

                ' As in SelectForGridCheckItem, only the first character of Nama is sent, because
                ' the size is 1.
                cmdToExecute.Parameters.Add(New SqlParameter("@snama", SqlDbType.Char, 1, ParameterDirection.Input, False, 0, 0, _
                    "", DataRowVersion.Proposed, _nama))

                ' buka koneksi, isi dataset dengan memanggil method Fill dari SqlDataAdapter
                _mainConnection.Open()
                adapter.Fill(result)
                Return result

            Catch ex As Exception
                ' some error occured. Publish the Exception object
                ExceptionManager.Publish(ex)
            Finally
                ' Close connection.
                _mainConnection.Close()
                cmdToExecute.Dispose()
                adapter.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Sends only warehouse and location. Nama is ignored even when it is set.
        ''' </summary>
        Public Function SelectForSearchList() As DataTable
            Dim cmdToExecute As SqlCommand = New SqlCommand
            ' nama stored procedure
            cmdToExecute.CommandText = "spfm_inisialisasi_ListSearch"
            ' mengeset tipe command, dalam hal ini stored procedure
            cmdToExecute.CommandType = CommandType.StoredProcedure
            ' menampung hasil dari select statement
            Dim result As DataTable = New DataTable("inisialisasi")
            ' menentukan sqlDataAdapter, dalam hal ini hanya diperlukan satu tabel saja
            Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)

            ' menentukan koneksi, dalam hal ini mempergunakan system koneksi baku dari si sistem
            cmdToExecute.Connection = _mainConnection

            Try
                ' menambahkan parameter-parameter sesuai dengan stored procedure-nya
                cmdToExecute.Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, _
                    "", DataRowVersion.Proposed, _kdgudang))
                cmdToExecute.Parameters.Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, _
                    "", DataRowVersion.Proposed, _kdlokasi))

                ' buka koneksi, isi dataset dengan memanggil method Fill dari SqlDataAdapter
                _mainConnection.Open()
                adapter.Fill(result)
                Return result

            Catch ex As Exception
                ' some error occured. Publish the Exception object
                ExceptionManager.Publish(ex)
            Finally
                ' Close connection.
                _mainConnection.Close()
                cmdToExecute.Dispose()
                adapter.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Sends warehouse and location only. KdBarang is not used, so every row for that place can
        ''' come back.
        ''' </summary>
        Public Function SelectByGudangLokasi() As DataTable
            Dim cmdToExecute As SqlCommand = New SqlCommand
            ' nama stored procedure
            cmdToExecute.CommandText = "spfm_inisialisasi_SelectByGdLokasi"
            ' mengeset tipe command, dalam hal ini stored procedure
            cmdToExecute.CommandType = CommandType.StoredProcedure
            ' menampung hasil dari select statement
            Dim result As DataTable = New DataTable("inisialisasi")
            ' menentukan sqlDataAdapter, dalam hal ini hanya diperlukan satu tabel saja
            Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)

            ' menentukan koneksi, dalam hal ini mempergunakan system koneksi baku dari si sistem
            cmdToExecute.Connection = _mainConnection

            Try
                ' menambahkan parameter-parameter sesuai dengan stored procedure-nya
                cmdToExecute.Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, _
                    "", DataRowVersion.Proposed, _kdgudang))
                cmdToExecute.Parameters.Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, _
                    "", DataRowVersion.Proposed, _kdlokasi))

                ' buka koneksi, isi dataset dengan memanggil method Fill dari SqlDataAdapter
                _mainConnection.Open()
                adapter.Fill(result)
                Return result

            Catch ex As Exception
                ' some error occured. Publish the Exception object
                ExceptionManager.Publish(ex)
            Finally
                ' Close connection.
                _mainConnection.Close()
                cmdToExecute.Dispose()
                adapter.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Takes the same inputs as SelectByGudangLokasi. Only the procedure differs, so any
        ''' filtering of rows happens there.
        ''' </summary>
        Public Function SelectByGudangLokasiNotPosted() As DataTable
            Dim cmdToExecute As SqlCommand = New SqlCommand
            ' nama stored procedure
            cmdToExecute.CommandText = "spfm_inisialisasi_SelectByGdLokasiNotPosted"
            ' mengeset tipe command, dalam hal ini stored procedure
            cmdToExecute.CommandType = CommandType.StoredProcedure
            ' menampung hasil dari select statement
            Dim result As DataTable = New DataTable("inisialisasi")
            ' menentukan sqlDataAdapter, dalam hal ini hanya diperlukan satu tabel saja
            Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)

            ' menentukan koneksi, dalam hal ini mempergunakan system koneksi baku dari si sistem
            cmdToExecute.Connection = _mainConnection

            Try
                ' menambahkan parameter-parameter sesuai dengan stored procedure-nya
                cmdToExecute.Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, _
                    "", DataRowVersion.Proposed, _kdgudang))
                cmdToExecute.Parameters.Add(New SqlParameter("@skdlokasi", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, _
                    "", DataRowVersion.Proposed, _kdlokasi))

                ' buka koneksi, isi dataset dengan memanggil method Fill dari SqlDataAdapter
                _mainConnection.Open()
                adapter.Fill(result)
                Return result

            Catch ex As Exception
                ' some error occured. Publish the Exception object
                ExceptionManager.Publish(ex)
            Finally
                ' Close connection.
                _mainConnection.Close()
                cmdToExecute.Dispose()
                adapter.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' The body is empty, so this always returns Nothing. Callers that need rows must use the
        ''' warehouse and location selects above.
        ''' </summary>
        Public Overrides Function SelectAll() As DataTable
            'function ini sengaja dikosongkan seperti ini...
            'tidak dibenarkan menggunakan function ini...
        End Function

#End Region

        ''' <summary>
        ''' Saves the opening stock rows in <paramref name="rows"/> dated <paramref name="tgl"/>
        ''' under <paramref name="user"/>, all in one transaction.
        ''' </summary>
        Public Function InsertInisialisasi(ByVal rows As DataTable, ByVal tgl As Date, ByVal user As String) As Boolean
            Return ExecuteEachRow("spfm_Inisialisasi_InsertInisialisasi", rows, New SqlParameter("@lupdate1", tgl), New SqlParameter("@updater", user))
        End Function

#Region " Properties "
        Public Property KdGudang() As SqlString
            Get
                Return _kdgudang
            End Get
            Set(ByVal Value As SqlString)
                ' Null is refused with ArgumentOutOfRangeException, so once set, the key cannot go
                ' back to Null through this property. Before the first set it is still Null.
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdGudang", "KdGudang can't be NULL")
                Else
                    _kdgudang = Value
                End If
            End Set
        End Property
        Public Property KdLokasi() As SqlString
            Get
                Return _kdlokasi
            End Get
            Set(ByVal Value As SqlString)
                ' Same Null rule as KdGudang. Location is sent as Char(5), so longer codes are cut
                ' to 5 characters.
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdLokasi", "KdLokasi can't be NULL")
                Else
                    _kdlokasi = Value
                End If
            End Set
        End Property
        Public Property KdBarang() As SqlString
            Get
                Return _kdbarang
            End Get
            Set(ByVal Value As SqlString)
                ' Same Null rule. The item code is the key for every procedure here except the
                ' list methods, and it is sent as Char(10).
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdBarang", "KdBarang can't be NULL")
                Else
                    _kdbarang = Value
                End If
            End Set
        End Property
        Public Property Nama() As SqlString
            Get
                Return _nama
            End Get
            Set(ByVal Value As SqlString)
                ' Same Null rule, but only the first character of Nama is ever sent, in
                ' SelectForGridCheckItem and SelectForItemPostedByName.
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Nama", "Nama can't be NULL")
                Else
                    _nama = Value
                End If
            End Set
        End Property
        Public Property Qty() As SqlDouble
            Get
                Return _qty
            End Get
            Set(ByVal Value As SqlDouble)
                ' Null is refused, but zero and negative quantities pass through unchanged to
                ' @fqty.
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Qty", "Qty can't be NULL")
                Else
                    _qty = Value
                End If
            End Set
        End Property

        Public Property Satuan() As SqlString
            Get
                Return _satuan
            End Get
            Set(ByVal Value As SqlString)
                ' Same Null rule. The unit is sent as Char(10).
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Satuan", "Satuan can't be NULL")
                Else
                    _satuan = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Unlike the key properties, updater accepts Null, and Null is passed to the procedure as
        ''' is. Values longer than 10 characters are cut when sent.
        ''' </summary>
        Public Property updater() As SqlString
            Get
                Return _updater
            End Get
            Set(ByVal Value As SqlString)
                _updater = Value
            End Set
        End Property

        ''' <summary>
        ''' lupdate1 also accepts Null and is not filled in automatically. Callers must set it
        ''' before Insert or Update if the procedure needs a date.
        ''' </summary>
        Public Property lupdate1() As SqlDateTime
            Get
                Return _lupdate1
            End Get
            Set(ByVal Value As SqlDateTime)
                _lupdate1 = Value
            End Set
        End Property
#End Region

    End Class
End Namespace
