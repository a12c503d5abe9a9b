' Maps one record of eleven stored columns, keyed by kdpmedis, between the fields of this class
' and a set of stored procedures run over the _mainConnection inherited from BRInteractionBase.
' Callers fill the fields through the properties and then call Insert, Update or Delete, or they
' set KdpMedis and call SelectOne to pull a row back into the fields. SelectAll and the two
' SelectBy methods return whole tables without touching the fields. Each method opens the
' connection itself and closes it in Finally, and errors are published through ExceptionManager
' rather than thrown, so callers see False or Nothing on failure. Four further flags are held only
' in memory.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.Common

Namespace BussinessRules
    Public Class pnjmedis : Inherits BRInteractionBase
#Region " Class Member Declarations "
        ''' <summary>
        ''' Together with _aktif, these ten string fields form the eleven values that Insert and
        ''' Update send and SelectOne loads. All of them start as SQL null.
        ''' </summary>
        Private _kdpmedis, _nmpmedis, _inisial, _kdaccount, _kdgudang, _kdgudanglg, _kdlokasilg, _kdgedung, _kdlantai, _kdlokasi As SqlString
        Private _aktif As SqlBoolean
        ''' <summary>
        ''' These four flags also start as SQL null and change only through their properties.
        ''' </summary>
        Private _locklokasifm, _locklokasilg, _SalinTransaksi, _chkCetakTracer As SqlBoolean
#End Region

        Public Sub New()
        End Sub
        Public Sub New(ByVal strConnectionString As String)
            ' Sets the base class's ConnectionString, which the inherited _mainConnection used by
            ' every method here depends on.
            ConnectionString = strConnectionString
        End Sub

        ''' <summary>
        ''' Sends every stored field to spmd_pnjmedis_insert. It returns True when the call
        ''' completes and False when anything in the Try block throws.
        ''' </summary>
        Public Overrides Function Insert() As Boolean
            Dim retVal As Boolean
            Dim myCommand As SqlCommand = New SqlCommand()

            myCommand.CommandText = "spmd_pnjmedis_insert"
            myCommand.CommandType = CommandType.StoredProcedure
            myCommand.Connection = _mainConnection
            Try
                ' Each parameter carries its field as it stands. A field that was never set is
                ' still the default null SqlString, which SqlClient sends as a database NULL, so
                ' the procedure decides whether that value is allowed.
                myCommand.Parameters.Add(New SqlParameter("@kdpmedis", SqlDbType.Char, 10, ParameterDirection.Input, _
                                                           False, 0, 0, "", DataRowVersion.Proposed, _kdpmedis))
                myCommand.Parameters.Add(New SqlParameter("@nmpmedis", SqlDbType.VarChar, 25, ParameterDirection.Input, _
                                                           False, 0, 0, "", DataRowVersion.Proposed, _nmpmedis))
                myCommand.Parameters.Add(New SqlParameter("@inisial", SqlDbType.Char, 5, ParameterDirection.Input, _
                                                           False, 0, 0, "", DataRowVersion.Proposed, _inisial))
                myCommand.Parameters.Add(New SqlParameter("@aktif", SqlDbType.Bit, 1, ParameterDirection.Input, _
                                                           False, 0, 0, "", DataRowVersion.Proposed, _aktif))
                myCommand.Parameters.Add(New SqlParameter("@kdaccount", SqlDbType.Char, 10, ParameterDirection.Input, _
                                                           False, 0, 0, "", DataRowVersion.Proposed, _kdaccount))
                myCommand.Parameters.Add(New SqlParameter("@kdgudang", SqlDbType.Char, 10, ParameterDirection.Input, _
                                                           False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
                myCommand.Parameters.Add(New SqlParameter("@kdlokasi", SqlDbType.Char, 10, ParameterDirection.Input, _
                                                           False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
                myCommand.Parameters.Add(New SqlParameter("@kdgudanglg", SqlDbType.Char, 10, ParameterDirection.Input, _
                                                           False, 0, 0, "", DataRowVersion.Proposed, _kdgudanglg))
                myCommand.Parameters.Add(New SqlParameter("@kdlokasilg", SqlDbType.Char, 10, ParameterDirection.Input, _
                                                           False, 0, 0, "", DataRowVersion.Proposed, _kdlokasilg))
                myCommand.Parameters.Add(New SqlParameter("@kdgedung", SqlDbType.Char, 10, ParameterDirection.Input, _
                                                           False, 0, 0, "", DataRowVersion.Proposed, _kdgedung))
                myCommand.Parameters.Add(New SqlParameter("@kdlantai", SqlDbType.Char, 10, ParameterDirection.Input, _
                                                           False, 0, 0, "", DataRowVersion.Proposed, _kdlantai))
                ' Open sits inside Try after the parameters are built, so a connection failure is
                ' published and reported as False, the same as any procedure error.
                _mainConnection.Open()
                myCommand.ExecuteNonQuery()

                ' retVal starts False and becomes True only after ExecuteNonQuery returns without
                ' throwing. The affected row count is not checked, so the result is True whenever
                ' the procedure runs.
                retVal = True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                ' Close runs even when Open failed, since closing a SqlConnection that is not open
                ' does nothing. The command is disposed, but the connection is only closed, so the
                ' next call can open it again.
                _mainConnection.Close()
                myCommand.Dispose()
            End Try
            Return retVal
        End Function

        ''' <summary>
        ''' Sends the same eleven parameters as Insert, in the same order, with kdpmedis identifying
        ''' the row. An update whose key matches no row still returns True, because only exceptions
        ''' turn the result to False. If a column is added, this list, Insert and SelectOne all need
        ''' the same change to stay in step.
        ''' </summary>
        Public Overrides Function Update() As Boolean
            Dim retVal As Boolean
            Dim myCommand As SqlCommand = New SqlCommand()

            myCommand.CommandText = "spmd_pnjmedis_update"
            myCommand.CommandType = CommandType.StoredProcedure
            myCommand.Connection = _mainConnection
            Try
                ' The key parameter has the same type and size here as in Insert, Delete and
                ' SelectOne, so all four address a row by the same kdpmedis value.
                myCommand.Parameters.Add(New SqlParameter("@kdpmedis", SqlDbType.Char, 10, ParameterDirection.Input, _
                                                           False, 0, 0, "", DataRowVersion.Proposed, _kdpmedis))
                myCommand.Parameters.Add(New SqlParameter("@nmpmedis", SqlDbType.VarChar, 25, ParameterDirection.Input, _
                                                           False, 0, 0, "", DataRowVersion.Proposed, _nmpmedis))
                myCommand.Parameters.Add(New SqlParameter("@inisial", SqlDbType.Char, 5, ParameterDirection.Input, _
                                                           False, 0, 0, "", DataRowVersion.Proposed, _inisial))
                myCommand.Parameters.Add(New SqlParameter("@aktif", SqlDbType.Bit, 1, ParameterDirection.Input, _
                                                           False, 0, 0, "", DataRowVersion.Proposed, _aktif))
                myCommand.Parameters.Add(New SqlParameter("@kdaccount", SqlDbType.Char, 10, ParameterDirection.Input, _
                                                           False, 0, 0, "", DataRowVersion.Proposed, _kdaccount))
                myCommand.Parameters.Add(New SqlParameter("@kdgudang", SqlDbType.Char, 10, ParameterDirection.Input, _
                                                           False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
                myCommand.Parameters.Add(New SqlParameter("@kdlokasi", SqlDbType.Char, 10, ParameterDirection.Input, _
                                                           False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
                myCommand.Parameters.Add(New SqlParameter("@kdgudanglg", SqlDbType.Char, 10, ParameterDirection.Input, _
                                                           False, 0, 0, "", DataRowVersion.Proposed, _kdgudanglg))
                myCommand.Parameters.Add(New SqlParameter("@kdlokasilg", SqlDbType.Char, 10, ParameterDirection.Input, _
                                                           False, 0, 0, "", DataRowVersion.Proposed, _kdlokasilg))
                myCommand.Parameters.Add(New SqlParameter("@kdgedung", SqlDbType.Char, 10, ParameterDirection.Input, _
                                                           False, 0, 0, "", DataRowVersion.Proposed, _kdgedung))
                myCommand.Parameters.Add(New SqlParameter("@kdlantai", SqlDbType.Char, 10, ParameterDirection.Input, _
                                                           False, 0, 0, "", DataRowVersion.Proposed, _kdlantai))
                _mainConnection.Open()
                myCommand.ExecuteNonQuery()

                ' A key that matches no row is not an error here. For example, setting KdpMedis to
                ' an unused code and calling Update still reaches this line and returns True.
                retVal = True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                myCommand.Dispose()
            End Try
            Return retVal
        End Function

        ''' <summary>
        ''' Sends only the key. The other fields keep their values after a successful delete, so the
        ''' object still describes the row that was removed.
        ''' </summary>
        Public Overrides Function Delete() As Boolean
            Dim retVal As Boolean
            Dim myCommand As SqlCommand = New SqlCommand()

            myCommand.CommandText = "spmd_pnjmedis_delete"
            myCommand.CommandType = CommandType.StoredProcedure
            myCommand.Connection = _mainConnection
            Try
                ' Only _kdpmedis is read, so KdpMedis must be set before this call; an unset key
                ' goes out as NULL.
                myCommand.Parameters.Add(New SqlParameter("@kdpmedis", SqlDbType.Char, 10, ParameterDirection.Input, _
                                                          False, 0, 0, "", DataRowVersion.Proposed, _kdpmedis))
                _mainConnection.Open()
                myCommand.ExecuteNonQuery()

                ' As with Insert and Update, True means the procedure ran without throwing, not
                ' that a row was removed.
                retVal = True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                myCommand.Dispose()
            End Try
            Return retVal
        End Function

        ''' <summary>
        ''' Fills a new table named pnjmedis from a procedure that takes no parameters. The fields
        ''' of this object are neither used nor changed.
        ''' </summary>
        Public Overrides Function SelectAll() As DataTable
            Dim tbl As DataTable
            Dim myCommand As SqlCommand = New SqlCommand()
            myCommand.CommandText = "spmd_pnjmedis_selectall"
            myCommand.CommandType = CommandType.StoredProcedure
            tbl = New DataTable("pnjmedis")
            Dim ad As SqlDataAdapter = New SqlDataAdapter(myCommand)

            myCommand.Connection = _mainConnection
            Try
                _mainConnection.Open()
                ad.Fill(tbl)
                ' Returning inside Try still passes through Finally. On a thrown error the
                ' function falls off its end and returns Nothing, which callers must check before
                ' reading Rows.
                Return tbl
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                myCommand.Dispose()
                ad.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Loads the row of the current KdpMedis into the fields. Returns the table, empty when no
        ''' row matches, or Nothing when an error was published.
        ''' </summary>
        Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
            ' ExecuteTable comes from the base class and receives only the key parameter, built
            ' from the current _kdpmedis, so KdpMedis must be set first.
            Dim table As DataTable = ExecuteTable("spmd_pnjmedis_selectone", New SqlParameter("@kdpmedis", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdpmedis))
            If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                ' Only the first row is copied into the fields. If the procedure returns several
                ' rows, the rest stay in the returned table but do not affect this object.
                With table.Rows(0)
                    ' A DBNull column skips its assignment and keeps the previous value. For
                    ' example, after loading a row whose nmpmedis is "A", setting KdpMedis to a
                    ' key whose nmpmedis is DBNull and calling SelectOne again still leaves
                    ' NmpMedis at "A". Each named column must exist in the result, because Item
                    ' throws for an unknown column and nothing here catches that.
                    If Not IsDBNull(.Item("kdpmedis")) Then _kdpmedis = CStr(.Item("kdpmedis"))
                    If Not IsDBNull(.Item("nmpmedis")) Then _nmpmedis = CStr(.Item("nmpmedis"))
                    If Not IsDBNull(.Item("inisial")) Then _inisial = CStr(.Item("inisial"))
                    ' Because DBNull is filtered out first, CBool and the implicit conversion to
                    ' SqlBoolean always store a plain True or False here, never SQL null.
                    If Not IsDBNull(.Item("aktif")) Then _aktif = CBool(.Item("aktif"))
                    If Not IsDBNull(.Item("kdaccount")) Then _kdaccount = CStr(.Item("kdaccount"))
                    If Not IsDBNull(.Item("kdgudang")) Then _kdgudang = CStr(.Item("kdgudang"))
                    If Not IsDBNull(.Item("kdlokasi")) Then _kdlokasi = CStr(.Item("kdlokasi"))
                    If Not IsDBNull(.Item("kdgudanglg")) Then _kdgudanglg = CStr(.Item("kdgudanglg"))
                    If Not IsDBNull(.Item("kdlokasilg")) Then _kdlokasilg = CStr(.Item("kdlokasilg"))
                    If Not IsDBNull(.Item("kdgedung")) Then _kdgedung = CStr(.Item("kdgedung"))
                    If Not IsDBNull(.Item("kdlantai")) Then _kdlantai = CStr(.Item("kdlantai"))
                End With
            End If
            Return table
        End Function

        ''' <summary>
        ''' Runs spmd_pnjmedis_selectbyaktif with no parameters, so any filtering happens inside the
        ''' procedure and not through this object's fields. Like SelectAll, it returns Nothing after
        ''' a published error.
        ''' </summary>
        Public Function SelectByAktif() As DataTable
            Dim tbl As DataTable
            Dim myCommand As SqlCommand = New SqlCommand()
            myCommand.CommandText = "spmd_pnjmedis_selectbyaktif"
            myCommand.CommandType = CommandType.StoredProcedure
            tbl = New DataTable("pnjmedis")
            Dim ad As SqlDataAdapter = New SqlDataAdapter(myCommand)

            myCommand.Connection = _mainConnection
            Try
                _mainConnection.Open()
                ad.Fill(tbl)
                Return tbl
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                myCommand.Dispose()
                ad.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Has the same shape as SelectByAktif but calls a different parameterless procedure. The
        ''' returned table is also named pnjmedis, so callers cannot tell the two results apart by
        ''' TableName.
        ''' </summary>
        Public Function SelectByAktifDanVisible() As DataTable
            Dim tbl As DataTable
            Dim myCommand As SqlCommand = New SqlCommand()
            myCommand.CommandText = "spmd_pnjmedis_selectbyaktifdanvisible"
            myCommand.CommandType = CommandType.StoredProcedure
            tbl = New DataTable("pnjmedis")
            Dim ad As SqlDataAdapter = New SqlDataAdapter(myCommand)

            myCommand.Connection = _mainConnection
            Try
                _mainConnection.Open()
                ad.Fill(tbl)
                Return tbl
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                myCommand.Dispose()
                ad.Dispose()
            End Try
        End Function

        Public Property KdpMedis() As SqlString
            Get
                Return _kdpmedis
            End Get
            Set(ByVal Value As SqlString)
                ' This property and every other stored string property below reject
                ' SqlString.Null, so a field set through a property cannot return to null.
                ' SelectOne writes the fields directly but never assigns null either. Empty
                ' strings pass the check.
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdpMedis", "Kode Ruang can't be NULL")
                Else
                    _kdpmedis = Value
                End If
            End Set
        End Property

        Public Property NmpMedis() As SqlString
            Get
                Return _nmpmedis
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("NmpMedis", "Nama Ruang can't be NULL")
                Else
                    _nmpmedis = Value
                End If
            End Set
        End Property

        Public Property Inisial() As SqlString
            Get
                Return _inisial
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Inisial", "Indikator Can't be Null")
                Else
                    _inisial = Value
                End If
            End Set
        End Property

        Public Property Aktif() As SqlBoolean
            Get
                Return _aktif
            End Get
            Set(ByVal Value As SqlBoolean)
                ' Aktif is the only stored flag. It goes out as a Bit parameter in Insert and
                ' Update and comes back through CBool in SelectOne.
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Aktif", "Aktif Can't be Null")
                Else
                    _aktif = Value
                End If
            End Set
        End Property

        Public Property KdAccount() As SqlString
            Get
                Return _kdaccount
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdAccount", "Kode Pelayanan Can't be Null")
                Else
                    _kdaccount = Value
                End If
            End Set
        End Property

        Public Property KdGudang() As SqlString
            Get
                Return _kdgudang
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdGudang", "Kode Gudang Can't be Null")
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
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdLokasi", "Kode Lokasi Can't be Null")
                Else
                    _kdlokasi = Value
                End If
            End Set
        End Property

        Public Property KdGudangLg() As SqlString
            Get
                Return _kdgudanglg
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdGudangLg", "KdGudangLg Can't be Null")
                Else
                    _kdgudanglg = Value
                End If
            End Set
        End Property

        Public Property KdLokasiLg() As SqlString
            Get
                Return _kdlokasilg
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdLokasiLg", "KdLokasiLg Can't be Null")
                Else
                    _kdlokasilg = Value
                End If
            End Set
        End Property


        Public Property KdGedung() As SqlString
            Get
                Return _kdgedung
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdGedung", "Kode Gedung Can't be Null")
                Else
                    _kdgedung = Value
                End If
            End Set
        End Property

        Public Property KdLantai() As SqlString
            Get
                Return _kdlantai
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdLantai", "Lantai Can't be Null")
                Else
                    _kdlantai = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Unlike the stored fields, the four flags from here down have no null check. Insert and
        ''' Update never send them and SelectOne never loads them, so their values exist only in
        ''' this object.
        ''' </summary>
        Public Property LockLokasiFm() As SqlBoolean
            Get
                Return _locklokasifm
            End Get
            Set(ByVal Value As SqlBoolean)
                _locklokasifm = Value
            End Set
        End Property

        Public Property LockLokasiLg() As SqlBoolean
            Get
                Return _locklokasilg
            End Get
            Set(ByVal Value As SqlBoolean)
                _locklokasilg = Value
            End Set
        End Property

        Public Property SalinTransaksi() As SqlBoolean
            Get
                Return _SalinTransaksi
            End Get
            Set(ByVal Value As SqlBoolean)
                _SalinTransaksi = Value
            End Set
        End Property

        Public Property chkCetakTracer() As SqlBoolean
            Get
                Return _chkCetakTracer
            End Get
            Set(ByVal Value As SqlBoolean)
                _chkCetakTracer = Value
            End Set
        End Property
    End Class
End Namespace
