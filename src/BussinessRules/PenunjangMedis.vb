' Keeps one record's values in typed SQL fields and sends them to the database through stored
' procedures. Property setters fill the fields, and Insert, Update and Delete read them, so every
' property a procedure needs must be set before the call. Each data method builds its own
' SqlCommand on the inherited _mainConnection, opens the connection, runs the procedure and closes
' it again in Finally. Errors are handed to ExceptionManager.Publish instead of being rethrown, so
' callers learn of failure only from a False or Nothing result.
#Region "Namespace"

Imports System
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.SqlClient

Imports DRAVANIX.Common
Imports DRAVANIX.SystemFrameWork
Imports DRAVANIX.BussinessRules

#End Region


Namespace BussinessRules

    Public Class PenunjangMedis : Inherits BRInteractionBase
        ''' <summary>
        ''' SqlString and SqlBoolean default to their Null state, so a field whose property was
        ''' never set goes to the procedure as a database NULL, even though the setters reject NULL.
        ''' </summary>
        Private _kdpmedis As SqlString
        Private _nmpmedis As SqlString
        Private _inisial As SqlString
        Private _kdaccount As SqlString
        Private _kdgudang As SqlString
        Private _kdgudanglg As SqlString
        Private _kdlokasilg As SqlString
        Private _kdgedung As SqlString
        Private _kdlantai As SqlString
        Private _kdlokasi As SqlString
        Private _aktif As SqlBoolean
        ''' <summary>
        ''' These four flags are set and read through properties without a null check, and none of
        ''' the shown data methods passes them to a procedure.
        ''' </summary>
        Private _locklokasifm As SqlBoolean
        Private _locklokasilg As SqlBoolean
        Private _SalinTransaksi As SqlBoolean
        Private _chkCetakTracer As SqlBoolean
        ''' <summary>
        ''' Sends eleven field values to spmd_pnjmedis_insert and returns True only if
        ''' ExecuteNonQuery returned without throwing; the affected row count is not checked.
        ''' </summary>
        Public Overrides Function Insert() As Boolean
            Dim IsSuccess As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand

            cmdToExecute.CommandText = "spmd_pnjmedis_insert"
            cmdToExecute.CommandType = CommandType.StoredProcedure

            cmdToExecute.Connection = _mainConnection

            Try
                ' The sizes limit input strings, so a value longer than 10 characters is cut to 10
                ' before it reaches the Char parameter; for example, a 12-character code loses its
                ' last 2 characters.
                cmdToExecute.Parameters.Add(New SqlParameter("@kdpmedis", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdpmedis))
                ' Name is VarChar 25, so a 30-character name is sent as its first 25 characters,
                ' while Char parameters are padded by the server to their full width.
                cmdToExecute.Parameters.Add(New SqlParameter("@nmpmedis", SqlDbType.VarChar, 25, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nmpmedis))
                cmdToExecute.Parameters.Add(New SqlParameter("@inisial", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _inisial))
                ' SourceColumn "" and DataRowVersion.Proposed only matter when a data adapter maps
                ' rows, and here the command is run directly with the field value.
                cmdToExecute.Parameters.Add(New SqlParameter("@aktif", SqlDbType.Bit, 1, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _aktif))
                cmdToExecute.Parameters.Add(New SqlParameter("@kdaccount", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdaccount))
                cmdToExecute.Parameters.Add(New SqlParameter("@kdgudang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
                cmdToExecute.Parameters.Add(New SqlParameter("@kdlokasi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
                cmdToExecute.Parameters.Add(New SqlParameter("@kdgudanglg", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudanglg))
                cmdToExecute.Parameters.Add(New SqlParameter("@kdlokasilg", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasilg))
                cmdToExecute.Parameters.Add(New SqlParameter("@kdgedung", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgedung))
                cmdToExecute.Parameters.Add(New SqlParameter("@kdlantai", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlantai))
                ' The connection is opened only after all parameters are added, so a failure while
                ' building parameters reaches Catch without a connection having been opened.
                _mainConnection.Open()
                cmdToExecute.ExecuteNonQuery()
                IsSuccess = True
            Catch ex As Exception
                ' Publishing swallows the exception, so IsSuccess keeps its default False and the
                ' method returns normally.
                ExceptionManager.Publish(ex)
            Finally
                ' Closing an unopened SqlConnection does not throw, so this Finally also runs
                ' cleanly when Open itself failed.
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try
            Return IsSuccess
        End Function
        Public Overrides Function Update() As Boolean
            Dim IsSuccess As Boolean

            Dim cmdToExecute As SqlCommand = New SqlCommand

            ' The parameter list must stay in step with Insert's when either procedure's signature
            ' changes.
            cmdToExecute.CommandText = "spmd_pnjmedis_update"
            cmdToExecute.CommandType = CommandType.StoredProcedure

            cmdToExecute.Connection = _mainConnection

            Try
                cmdToExecute.Parameters.Add(New SqlParameter("@kdpmedis", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdpmedis))
                cmdToExecute.Parameters.Add(New SqlParameter("@nmpmedis", SqlDbType.VarChar, 25, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nmpmedis))
                cmdToExecute.Parameters.Add(New SqlParameter("@inisial", SqlDbType.Char, 5, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _inisial))
                cmdToExecute.Parameters.Add(New SqlParameter("@aktif", SqlDbType.Bit, 1, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _aktif))
                cmdToExecute.Parameters.Add(New SqlParameter("@kdaccount", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdaccount))
                cmdToExecute.Parameters.Add(New SqlParameter("@kdgudang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
                cmdToExecute.Parameters.Add(New SqlParameter("@kdlokasi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
                cmdToExecute.Parameters.Add(New SqlParameter("@kdgudanglg", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudanglg))
                cmdToExecute.Parameters.Add(New SqlParameter("@kdlokasilg", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasilg))
                cmdToExecute.Parameters.Add(New SqlParameter("@kdgedung", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgedung))
                cmdToExecute.Parameters.Add(New SqlParameter("@kdlantai", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlantai))
                _mainConnection.Open()
                cmdToExecute.ExecuteNonQuery()
                IsSuccess = True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try

            Return IsSuccess
        End Function

        ''' <summary>
        ''' Only _kdpmedis is sent, so this is the one property that must be set before calling; any
        ''' other fields are ignored.
        ''' </summary>
        Public Overrides Function Delete() As Boolean
            Dim IsSuccess As Boolean

            Dim cmdToExecute As SqlCommand = New SqlCommand

            cmdToExecute.CommandText = "spmd_pnjmedis_delete"
            cmdToExecute.CommandType = CommandType.StoredProcedure

            cmdToExecute.Connection = _mainConnection

            Try
                ' An unset KdpMedis is still sent, as a NULL, because the default field value
                ' never passes through the null-checking setter.
                cmdToExecute.Parameters.Add(New SqlParameter("@kdpmedis", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdpmedis))
                _mainConnection.Open()
                cmdToExecute.ExecuteNonQuery()
                IsSuccess = True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
            End Try

            Return IsSuccess
        End Function

        ''' <summary>
        ''' Returns every row the procedure yields in a table named "pnjmedis", or Nothing if the
        ''' query fails, so callers must test for Nothing before using the result.
        ''' </summary>
        Public Overrides Function SelectAll() As DataTable
            Dim retVal As DataTable
            Dim dt As DataTable
            Dim da As SqlDataAdapter
            Dim cmdToExecute As SqlCommand = New SqlCommand

            cmdToExecute.CommandText = "spmd_pnjmedis_selectall"
            cmdToExecute.CommandType = CommandType.StoredProcedure

            ' The table name is kept the same by all three select methods, so the tables they
            ' return look alike to callers that look them up by name.
            dt = New DataTable("pnjmedis")
            ' The adapter keeps a reference to this command object, so assigning the connection on
            ' the next line still applies to the Fill.
            da = New SqlDataAdapter(cmdToExecute)
            cmdToExecute.Connection = _mainConnection

            Try
                ' Because the connection is already open, Fill leaves it open rather than closing
                ' it, and the Finally block closes it.
                _mainConnection.Open()
                da.Fill(dt)
                retVal = dt
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
                da.Dispose()
            End Try

            ' retVal is only set after Fill succeeds, so on a published error it is still Nothing.
            Return retVal
        End Function
        ''' <summary>
        ''' Works like SelectAll but calls spmd_pnjmedis_selectbyaktif with no parameters; the Aktif
        ''' property is not sent, so any selection happens inside the procedure.
        ''' </summary>
        Public Function SelectByAktif() As DataTable
            Dim retVal As DataTable
            Dim dt As DataTable
            Dim da As SqlDataAdapter
            Dim cmdToExecute As SqlCommand = New SqlCommand

            ' Only the procedure name differs from SelectAll; opening, filling, error handling and
            ' disposal are identical.
            cmdToExecute.CommandText = "spmd_pnjmedis_selectbyaktif"
            cmdToExecute.CommandType = CommandType.StoredProcedure

            dt = New DataTable("pnjmedis")
            da = New SqlDataAdapter(cmdToExecute)
            cmdToExecute.Connection = _mainConnection

            Try
                _mainConnection.Open()
                da.Fill(dt)
                retVal = dt
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
                da.Dispose()
            End Try

            Return retVal
        End Function
        ''' <summary>
        ''' Same pattern again with spmd_pnjmedis_selectbyaktifdanvisible and no parameters,
        ''' returning Nothing if the call fails.
        ''' </summary>
        Public Function SelectByAktifDanVisible() As DataTable
            Dim retVal As DataTable
            Dim dt As DataTable
            Dim da As SqlDataAdapter
            Dim cmdToExecute As SqlCommand = New SqlCommand

            cmdToExecute.CommandText = "spmd_pnjmedis_selectbyaktifdanvisible"
            cmdToExecute.CommandType = CommandType.StoredProcedure

            dt = New DataTable("pnjmedis")
            da = New SqlDataAdapter(cmdToExecute)
            cmdToExecute.Connection = _mainConnection

            Try
                _mainConnection.Open()
                da.Fill(dt)
                retVal = dt
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                cmdToExecute.Dispose()
                da.Dispose()
            End Try

            Return retVal
        End Function

        ' Constructor
        Public Sub New()

        End Sub

        ' Overloaded constructor which takes a connection string
        Public Sub New(ByVal strConnectionString As String)
            ' Hands the string to the inherited ConnectionString property; the parameterless
            ' constructor leaves it untouched, so it must then be set on the object before any
            ' data method runs.
            ConnectionString = strConnectionString
        End Sub

        'atribut
        Public Property KdpMedis() As SqlString
            Get
                Return _kdpmedis
            End Get
            Set(ByVal Value As SqlString)
                ' Each string and Aktif setter throws ArgumentOutOfRangeException, naming the
                ' property, when given a Null value, and the field keeps its previous value.
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdpMedis", "Kode Ruang can't be NULL")
                End If
                _kdpmedis = Value
            End Set
        End Property
        Public Property NmpMedis() As SqlString
            Get
                Return _nmpmedis
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("NmpMedis", "Nama Ruang can't be NULL")
                End If
                _nmpmedis = Value
            End Set
        End Property
        Public Property Inisial() As SqlString
            Get
                Return _inisial
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Inisial", "Indikator Can't be Null")
                End If
                _inisial = Value
            End Set
        End Property
        ''' <summary>
        ''' Aktif is the only Boolean sent to the procedures and, unlike the four flags below,
        ''' refuses Null.
        ''' </summary>
        Public Property Aktif() As SqlBoolean
            Get
                Return _aktif
            End Get
            Set(ByVal Value As SqlBoolean)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("Aktif", "Aktif Can't be Null")
                End If
                _aktif = Value
            End Set
        End Property
        Public Property KdAccount() As SqlString
            Get
                Return _kdaccount
            End Get
            Set(ByVal Value As SqlString)
                ' An empty SqlString is not Null, so the setter accepts it and the procedure
                ' receives an empty or space-padded code.
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdAccount", "Kode Pelayanan Can't be Null")
                End If
                _kdaccount = Value
            End Set
        End Property
        Public Property KdGudang() As SqlString
            Get
                Return _kdgudang
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdGudang", "Kode Gudang Can't be Null")
                End If
                _kdgudang = Value
            End Set
        End Property
        Public Property KdLokasi() As SqlString
            Get
                Return _kdlokasi
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdLokasi", "Kode Lokasi Can't be Null")
                End If
                _kdlokasi = Value
            End Set
        End Property
        ''' <summary>
        ''' KdGudangLg and KdLokasiLg are a second store and location pair, sent alongside KdGudang
        ''' and KdLokasi in both Insert and Update.
        ''' </summary>
        Public Property KdGudangLg() As SqlString
            Get
                Return _kdgudanglg
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdGudangLg", "KdGudangLg Can't be Null")
                End If
                _kdgudanglg = Value
            End Set
        End Property
        Public Property KdLokasiLg() As SqlString
            Get
                Return _kdlokasilg
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdLokasiLg", "KdLokasiLg Can't be Null")
                End If
                _kdlokasilg = Value
            End Set
        End Property
        Public Property KdGedung() As SqlString
            Get
                Return _kdgedung
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdGedung", "Kode Gedung Can't be Null")
                End If
                _kdgedung = Value
            End Set
        End Property
        Public Property KdLantai() As SqlString
            Get
                Return _kdlantai
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("KdLantai", "Lantai Can't be Null")
                End If
                _kdlantai = Value
            End Set
        End Property

        ''' <summary>
        ''' The flag properties below store any value, including SqlBoolean.Null, since their
        ''' setters have no check.
        ''' </summary>
        Public Property LockLokasiFm() As SqlBoolean
            Get
                Return _locklokasifm
            End Get
            Set(ByVal value As SqlBoolean)
                _locklokasifm = value
            End Set
        End Property

        Public Property LockLokasiLg() As SqlBoolean
            Get
                Return _locklokasilg
            End Get
            Set(ByVal value As SqlBoolean)
                _locklokasilg = value
            End Set
        End Property

        Public Property SalinTransaksi() As SqlBoolean
            Get
                Return _SalinTransaksi
            End Get
            Set(ByVal value As SqlBoolean)
                _SalinTransaksi = value
            End Set
        End Property
        ''' <summary>
        ''' Same unchecked pattern as the other flags; the value lives only in this object unless
        ''' other code reads it.
        ''' </summary>
        Public Property chkCetakTracer() As SqlBoolean
            Get
                Return _chkCetakTracer
            End Get
            Set(ByVal value As SqlBoolean)
                _chkCetakTracer = value
            End Set
        End Property
    End Class
End Namespace
