' Stores one goods-request header record, keyed by nominta, in SQL Server through stored
' procedures. Callers fill the fields through the properties, or load them with SelectOne, and
' then call Insert, Update, UpdateStatusPosting or Delete. Each data method builds its own
' SqlCommand on the inherited _mainConnection and opens the connection just for that call. Its
' Finally block closes the connection and disposes the command, so no connection stays open
' between calls. On any exception the error goes to ExceptionManager.Publish and the method
' returns its type's default: False, Nothing, or a default SqlString. NewTransactionNumber derives
' the next request number from the highest number the database reports for a date.
Imports System
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports System.Text
Imports DRAVANIX.Common
Imports DRAVANIX.SystemFrameWork

Namespace BussinessRules
    Public Class PermintaanBarangHD
        Inherits BRInteractionBase

#Region " Class Constructor "

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Only sets the inherited ConnectionString; every data method below works through
        ''' _mainConnection, which is not declared in this class.
        ''' </summary>
        Public Sub New(ByVal strConnectionString As [String])
            ConnectionString = strConnectionString
        End Sub

#End Region

#Region " Class Member Declarations "
        ''' <summary>
        ''' Fields start as default SqlString values; most setters reject Null, so a field that was
        ''' never assigned is the only way a Null reaches the procedures.
        ''' </summary>
        Private _nominta, _kdgudang, _kdlokasi, _keterangan, _kdpemakai, _kdDeskripsi, _user As SqlString
        Private _tglminta As SqlDateTime
        Private _posting As SqlBoolean
#End Region

#Region " Insert Method "
        ''' <summary>
        ''' Sends every column except posting, so the procedure alone decides the initial posting
        ''' state; nominta must already be set, for example from NewTransactionNumber.
        ''' </summary>
        Public Overrides Function Insert() As Boolean
            Dim objcommand As New SqlCommand()
            objcommand.CommandText = "spfm_PermintaanBarangHD_Insert"
            objcommand.CommandType = CommandType.StoredProcedure
            objcommand.Connection = _mainConnection

            Try
                With objcommand.Parameters
                    ' In this constructor the arguments after the direction (nullable flag,
                    ' precision, scale, source column, row version) only matter for DataAdapter
                    ' updates; here only type, size and value affect the call, and a Char size of
                    ' 10 bounds the characters sent.
                    .Add(New SqlParameter("@nominta", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nominta))
                    ' Precision 23 and scale 3 are the dimensions of a SQL DateTime with
                    ' milliseconds.
                    .Add(New SqlParameter("@tglminta", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tglminta))
                    .Add(New SqlParameter("@kdgudang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
                    .Add(New SqlParameter("@kdlokasi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
                    .Add(New SqlParameter("@keterangan", SqlDbType.VarChar, 200, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _keterangan))
                    .Add(New SqlParameter("@kdpemakai", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdPemakai))
                    .Add(New SqlParameter("@kdDeskripsi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdDeskripsi))
                    .Add(New SqlParameter("@user", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _user))
                End With
                ' Open is inside Try so a connection failure is also published; Close in Finally
                ' runs even if Open failed, which SqlConnection allows on a closed connection.
                _mainConnection.Open()
                objcommand.ExecuteNonQuery()
                ' True means only that the procedure ran without an exception; it says nothing
                ' about how many rows were affected.
                Return True
            Catch ex As Exception
                ' After publishing, control leaves the function without a Return, so the caller
                ' gets False.
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                objcommand.Dispose()
            End Try
        End Function

#End Region

#Region " Update Method "
        ''' <summary>
        ''' Same parameters as Insert except tglminta, so the request date cannot be changed through
        ''' Update.
        ''' </summary>
        Public Overrides Function Update() As Boolean
            Dim objcommand As New SqlCommand()
            objcommand.CommandText = "spfm_PermintaanBarangHD_Update"
            objcommand.CommandType = CommandType.StoredProcedure
            objcommand.Connection = _mainConnection

            Try
                With objcommand.Parameters
                    .Add(New SqlParameter("@nominta", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nominta))
                    .Add(New SqlParameter("@kdgudang", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
                    .Add(New SqlParameter("@kdlokasi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdlokasi))
                    .Add(New SqlParameter("@keterangan", SqlDbType.VarChar, 200, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _keterangan))
                    .Add(New SqlParameter("@kdpemakai", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdPemakai))
                    .Add(New SqlParameter("@kdDeskripsi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdDeskripsi))
                    .Add(New SqlParameter("@user", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _user))
                End With
                _mainConnection.Open()
                objcommand.ExecuteNonQuery()
                Return True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                objcommand.Dispose()
            End Try
        End Function

#End Region

#Region " Update Method "
        ''' <summary>
        ''' Sends only the key, posting and user; posting has no Null check in its setter, so load
        ''' or set it before calling.
        ''' </summary>
        Public Function UpdateStatusPosting() As Boolean
            Dim objcommand As New SqlCommand()
            Dim objstring As New StringBuilder()
            objcommand.CommandText = "spfm_PermintaanBarangHD_UpdatePosting"
            objcommand.CommandType = CommandType.StoredProcedure
            objcommand.Connection = _mainConnection

            Try
                With objcommand.Parameters
                    .Add(New SqlParameter("@nominta", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nominta))
                    .Add(New SqlParameter("@posting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _posting))
                    .Add(New SqlParameter("@user", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _user))
                End With

                _mainConnection.Open()
                objcommand.ExecuteNonQuery()
                Return True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                objcommand.Dispose()
            End Try

        End Function
#End Region

#Region " Delete Method "
        ''' <summary>
        ''' Removes by nominta alone; every other field is ignored.
        ''' </summary>
        Public Overrides Function Delete() As Boolean
            Dim objcommand As New SqlCommand()
            objcommand.CommandText = "spfm_PermintaanBarangHD_Delete"
            objcommand.CommandType = CommandType.StoredProcedure
            objcommand.Connection = _mainConnection

            Try
                With objcommand.Parameters
                    .Add(New SqlParameter("@nominta", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nominta))
                End With
                _mainConnection.Open()
                objcommand.ExecuteNonQuery()
                Return True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                objcommand.Dispose()
            End Try
        End Function

#End Region

#Region "Select Method "
        ''' <summary>
        ''' The adapter wraps the same command, so setting the connection after building the adapter
        ''' still applies; callers get Nothing on error and must check for it.
        ''' </summary>
        Public Overrides Function SelectAll() As System.Data.DataTable
            Dim objcommand As New SqlCommand()
            objcommand.CommandText = "spfm_PermintaanBarangHD_SelectAll"
            objcommand.CommandType = CommandType.StoredProcedure
            Dim objtable As New DataTable("fm_permintaanhd")
            Dim objadapter As New SqlDataAdapter(objcommand)
            objcommand.Connection = _mainConnection

            Try
                _mainConnection.Open()
                ' The connection is opened before Fill, so Fill leaves it open and the Finally
                ' block is what closes it.
                objadapter.Fill(objtable)
                Return objtable
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                objcommand.Dispose()
                objadapter.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Loads the row of the current nominta into the fields. Returns the table, empty when no
        ''' row matches, or Nothing when an error was published.
        ''' </summary>
        Public Overrides Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable
            Dim table As DataTable = ExecuteTable("spfm_PermintaanBarangHD_SelectOne", New SqlParameter("@nominta", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nominta))
            ' Only the first row is copied; with no row, every field keeps its value from before
            ' the call.
            If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                With table.Rows(0)
                    ' A DBNull column leaves its field unchanged, so on a reused instance a field
                    ' can still hold a value from an earlier record.
                    If Not IsDBNull(.Item("nominta")) Then _nominta = CStr(.Item("nominta"))
                    If Not IsDBNull(.Item("tglminta")) Then _tglminta = CDate(.Item("tglminta"))
                    If Not IsDBNull(.Item("kdgudang")) Then _kdgudang = CStr(.Item("kdgudang"))
                    If Not IsDBNull(.Item("kdlokasi")) Then _kdlokasi = CStr(.Item("kdlokasi"))
                    If Not IsDBNull(.Item("keterangan")) Then _keterangan = CStr(.Item("keterangan"))
                    If Not IsDBNull(.Item("kdpemakai")) Then _kdpemakai = CStr(.Item("kdpemakai"))
                    If Not IsDBNull(.Item("kdDeskripsi")) Then _kdDeskripsi = CStr(.Item("kdDeskripsi"))
                    If Not IsDBNull(.Item("user")) Then _user = CStr(.Item("user"))
                    ' Unlike the fields above, posting is overwritten on every successful load,
                    ' whatever the column holds.
                    _posting = ProcessNull.GetBoolean(.Item("posting"))
                End With
            End If
            Return table
        End Function

#End Region

#Region "New Transaction Number"
        ''' <summary>
        ''' Declared Default, so obj(someDate) calls this property; SetnoPBRG below is the same
        ''' call.
        ''' </summary>
        Default Public ReadOnly Property NewTransactionNumber(ByVal tglTrans As DateTime) As SqlString
            Get
                Dim objcommand As New SqlCommand()
                Dim notaAkhir, newNoTrans, kriteria As String
                Dim objstring As New StringBuilder()
                objcommand.CommandText = "spfm_PermintaanBarangHD_GetMaxNoMinta"
                objcommand.CommandType = CommandType.StoredProcedure
                Dim objtable As New DataTable("fm_permintaanhd")
                Dim objadapter As New SqlDataAdapter(objcommand)
                objcommand.Connection = _mainConnection
                Try
                    With objcommand.Parameters
                        ' The procedure receives the whole date; which period it searches in is
                        ' decided inside the procedure.
                        .Add(New SqlParameter("@datgltrans", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, tglTrans))
                    End With
                    _mainConnection.Open()
                    objadapter.Fill(objtable)
                    ' With no rows, control falls out of the Try and the property returns a
                    ' default SqlString instead of a number.
                    If objtable.Rows.Count > 0 Then
                        ' A DBNull noMintaMax fails this cast, and the exception ends in the
                        ' Catch.
                        notaAkhir = CType(objtable.Rows(0).Item("noMintaMax"), String)
                        If Len(Trim(notaAkhir)) > 0 Then
                            ' The sequence is the last six characters plus one, zero-padded to six
                            ' digits after "PR" and the two-digit year of tglTrans. For example, a
                            ' max of "PR" YY "000123" gives 124, so the result is "PR" YY
                            ' "000124". A non-numeric tail makes CInt throw, and 999999 grows to
                            ' seven digits.
                            newNoTrans = "PR" & Format(tglTrans, "yy") & Format(CInt(Microsoft.VisualBasic.Right(notaAkhir.Trim, 6)) + 1, "0#####")
                        Else
                            ' An empty or blank max starts the period at "PR" YY "000001".
                            newNoTrans = "PR" & Format(tglTrans, "yy") & Format(1, "0#####")
                        End If
                        Dim oRet As New SqlString(newNoTrans)
                        Return oRet
                    End If
                Catch ex As Exception
                    ExceptionManager.Publish(ex)
                Finally
                    _mainConnection.Close()
                    objcommand.Dispose()
                    objadapter.Dispose()
                End Try
            End Get
        End Property
#End Region

#Region "Class Property Declarations"
        Public Property nominta() As SqlString
            Get
                Return (Me._nominta)
            End Get
            Set(ByVal Value As SqlString)
                ' nominta, tglminta, kdgudang, kdlokasi, kdPemakai and User reject Null with
                ' ArgumentOutOfRangeException, while Keterangan, kdDeskripsi and posting accept
                ' it.
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("nominta", "nominta can't be NULL")
                Else
                    Me._nominta = Value
                End If
            End Set
        End Property

        Public Property tglminta() As SqlDateTime
            Get
                Return (Me._tglminta)
            End Get
            Set(ByVal Value As SqlDateTime)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("tglminta", "tglminta can't be NULL")
                Else
                    Me._tglminta = Value
                End If
            End Set
        End Property

        Public Property kdgudang() As SqlString
            Get
                Return (Me._kdgudang)
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("kdgudang", "kdgudang can't be NULL")
                Else
                    Me._kdgudang = Value
                End If
            End Set
        End Property

        Public Property kdlokasi() As SqlString
            Get
                Return (Me._kdlokasi)
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("kdlokasi", "kdlokasi can't be NULL")
                Else
                    Me._kdlokasi = Value
                End If
            End Set
        End Property

        Public Property Keterangan() As SqlString
            Get
                Return (Me._keterangan)
            End Get
            Set(ByVal Value As SqlString)
                ' No Null check, so a Null Keterangan is passed on as-is to Insert and Update.
                Me._keterangan = Value
            End Set
        End Property

        Public Property kdPemakai() As SqlString
            Get
                Return _kdpemakai
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("kdpemakai", "kdpemakai can't be NULL")
                Else
                    _kdpemakai = Value
                End If
            End Set
        End Property


        Public Property kdDeskripsi() As SqlString
            Get
                Return (Me._kdDeskripsi)
            End Get
            Set(ByVal Value As SqlString)
                ' Like Keterangan, kdDeskripsi accepts Null; Insert and Update send it through the
                ' @kdDeskripsi parameter.
                Me._kdDeskripsi = Value
            End Set
        End Property

        Public Property User() As SqlString
            Get
                Return (Me._user)
            End Get
            Set(ByVal Value As SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("user", "user can't be NULL")
                Else
                    Me._user = Value
                End If
            End Set
        End Property

        Public Property posting() As SqlBoolean
            Get
                Return (Me._posting)
            End Get
            Set(ByVal Value As SqlBoolean)
                ' SelectOne overwrites this value, and UpdateStatusPosting sends it as the
                ' @posting bit.
                Me._posting = Value
            End Set
        End Property

#End Region

        ''' <summary>
        ''' The next request number for tglTrans, the same as Me(tglTrans).
        ''' </summary>
        Public Function SetnoPBRG(ByVal tglTrans As DateTime) As SqlString
            Return NewTransactionNumber(tglTrans)
        End Function

    End Class

End Namespace
