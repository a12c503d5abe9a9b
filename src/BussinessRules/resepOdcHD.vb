' Holds the column values of one header record in private SqlTypes fields and sends them to the
' stored procedures spfm_resepOdcHD_Insert, _Update, _Delete and _SelectAll over _mainConnection.
' Callers fill the record through the properties before calling Insert or Update, whose setters
' reject SQL null for most columns. Delete needs only Noresep, and SelectAll needs no fields at
' all. Each data method builds a fresh command, opens the shared connection, runs the procedure
' and closes the connection in Finally. Any exception is published through ExceptionManager and
' swallowed, so a failure shows only as a False or Nothing result.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.Common
Imports DRAVANIX.SystemFramework
Namespace BussinessRules
''' <summary>
''' Overrides the four data methods of BRInteractionBase and keeps one record's values between
''' calls, so a single instance can be filled once and then inserted, updated or deleted.
''' </summary>
Public Class resepOdcHd
    Inherits BRInteractionBase
    Private _posting As SqlTypes.SqlBoolean
    Private _batal As SqlTypes.SqlBoolean
    Private _ppn As SqlTypes.SqlBoolean
    Private _updater As SqlTypes.SqlString
    Private _noresep As SqlTypes.SqlString
    Private _kdpoli As SqlTypes.SqlString
    Private _kdgudang As SqlTypes.SqlString
    Private _tiperesep As SqlTypes.SqlString
    Private _noreg As SqlTypes.SqlString
    Private _shift As SqlTypes.SqlString
    Private _jamresep As SqlTypes.SqlString
    Private _dokter As SqlTypes.SqlString
    Private _kdpenjualan As SqlTypes.SqlString
    ''' <summary>
    ''' Both date fields go out as DateTime parameters with precision 23 and scale 3.
    ''' </summary>
    Private _tglresep As SqlTypes.SqlDateTime
    Private _lupdate1 As SqlTypes.SqlDateTime
    Private _fppn As SqlTypes.SqlDouble

    ''' <summary>
    ''' Sets no connection string. ConnectionString must be assigned before any data method runs.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Passes the string to ConnectionString. Nothing is opened until a data method runs.
    ''' </summary>
    Public Sub New(ByVal strConnectionString As String)
        Me.ConnectionString = strConnectionString
    End Sub

    ''' <summary>
    ''' Returns True only when ExecuteNonQuery returns without throwing, and the affected row count
    ''' is not checked. On any exception the return variable keeps its default of False.
    ''' </summary>
    Public Overrides Function Insert() As Boolean
        Dim cmdToExecute As SqlCommand
        cmdToExecute = New SqlCommand
        With cmdToExecute
            .CommandText = "spfm_resepOdcHD_Insert"
            .CommandType = CommandType.StoredProcedure
            .Connection = _mainConnection

            Try
                ' A SqlTypes field that was never assigned keeps its default of SQL null, so a
                ' skipped property reaches the procedure as DBNull. The setters' null checks only
                ' stop an explicit null assignment.
                .Parameters.Add(New SqlParameter("@snoresep", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noresep))
                .Parameters.Add(New SqlParameter("@datglresep", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tglresep))
                .Parameters.Add(New SqlParameter("@sjamresep", SqlDbType.Char, 4, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _jamresep))
                .Parameters.Add(New SqlParameter("@sshift", SqlDbType.Char, 1, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _shift))
                .Parameters.Add(New SqlParameter("@snoreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noreg))
                .Parameters.Add(New SqlParameter("@sdokter", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _dokter))
                .Parameters.Add(New SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _lupdate1))
                .Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))
                .Parameters.Add(New SqlParameter("@skdpoli", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdpoli))
                .Parameters.Add(New SqlParameter("@stiperesep", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _tiperesep))
                .Parameters.Add(New SqlParameter("@bppn", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _ppn))
                .Parameters.Add(New SqlParameter("@ffppn", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _fppn))
                ' These two are the only parameters marked nullable, and their setters also accept
                ' null. The IsNullable flag is descriptive metadata and does not itself block or
                ' allow nulls.
                .Parameters.Add(New SqlParameter("@skdpenjualan", SqlDbType.Char, 1, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _kdpenjualan))
                .Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
                ' The connection is opened inside Try, so a failed open is also published and
                ' reported as False.
                _mainConnection.Open()
                .ExecuteNonQuery()
                Insert = True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                ' Finally closes the connection whether or not the call failed and disposes only
                ' the command. The connection object stays available for the next data method.
                _mainConnection.Close()
                .Dispose()
            End Try
        End With

    End Function
    Public Overrides Function Update() As Boolean
        Dim cmdToExecute As SqlCommand
        cmdToExecute = New SqlCommand
        With cmdToExecute
            .CommandText = "spfm_resepOdcHD_Update"
            .CommandType = CommandType.StoredProcedure
            .Connection = _mainConnection


            Try
                .Parameters.Add(New SqlParameter("@snoresep", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noresep))
                .Parameters.Add(New SqlParameter("@datglresep", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tglresep))
                .Parameters.Add(New SqlParameter("@sjamresep", SqlDbType.Char, 4, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _jamresep))
                .Parameters.Add(New SqlParameter("@sshift", SqlDbType.Char, 1, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _shift))
                .Parameters.Add(New SqlParameter("@snoreg", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noreg))
                .Parameters.Add(New SqlParameter("@sdokter", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _dokter))
                ' This is the only place _batal is sent, so a change to Batal is persisted only
                ' through Update.
                .Parameters.Add(New SqlParameter("@bbatal", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _batal))
                .Parameters.Add(New SqlParameter("@dalupdate1", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _lupdate1))
                .Parameters.Add(New SqlParameter("@supdater", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _updater))
                .Parameters.Add(New SqlParameter("@skdpoli", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdpoli))
                .Parameters.Add(New SqlParameter("@stiperesep", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _tiperesep))
                .Parameters.Add(New SqlParameter("@bppn", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _ppn))
                .Parameters.Add(New SqlParameter("@ffppn", SqlDbType.Float, 8, ParameterDirection.Input, False, 38, 0, "", DataRowVersion.Proposed, _fppn))
                .Parameters.Add(New SqlParameter("@skdpenjualan", SqlDbType.Char, 1, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _kdpenjualan))
                .Parameters.Add(New SqlParameter("@skdgudang", SqlDbType.Char, 5, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _kdgudang))
                _mainConnection.Open()
                .ExecuteNonQuery()
                Update = True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                .Dispose()
            End Try
        End With
    End Function
    Public Overrides Function Delete() As Boolean
        Dim cmdToExecute As SqlCommand
        cmdToExecute = New SqlCommand
        With cmdToExecute
            .CommandText = "spfm_resepOdcHD_Delete"
            .CommandType = CommandType.StoredProcedure
            .Connection = _mainConnection


            Try
                .Parameters.Add(New SqlParameter("@snoresep", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _noresep))
                _mainConnection.Open()
                .ExecuteNonQuery()
                Delete = True
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                .Dispose()
            End Try
        End With
    End Function

    ''' <summary>
    ''' Fills a new table named fm_hdresepodc with whatever the procedure returns. On failure the
    ''' exception is published and the function returns Nothing, so callers must check for Nothing
    ''' before using the table.
    ''' </summary>
    Public Overrides Function SelectAll() As System.Data.DataTable
        Dim cmdToExecute As SqlCommand = New SqlCommand

        With cmdToExecute
            .CommandText = "spfm_resepOdcHD_SelectAll"
            .CommandType = CommandType.StoredProcedure

            Dim dtbResult As DataTable = New DataTable("fm_hdresepodc")
            ' The adapter holds a reference to the same command object, so assigning .Connection
            ' after creating the adapter still applies to Fill.
            Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)

            .Connection = _mainConnection
            Try
                _mainConnection.Open()
                ' The connection is opened explicitly first, so Fill uses the open connection, and
                ' Finally closes it afterwards.
                adapter.Fill(dtbResult)
                SelectAll = dtbResult
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                _mainConnection.Close()
                ' The command and adapter are disposed here. The filled DataTable is not disposed,
                ' and the caller owns it.
                .Dispose()
                adapter.Dispose()
            End Try
        End With
    End Function
    ''' <summary>
    ''' Definisi property Noresep
    ''' </summary>
    Public Property Noresep() As SqlTypes.SqlString
        Get
            Return _noresep
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            ' Required columns use this pattern: a SQL null throws ArgumentOutOfRangeException
            ' naming the property, and the field keeps its previous value.
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Noresep", "Noresep can't be NULL")
            Else
                _noresep = Value
            End If
        End Set
    End Property

    Public Property Tglresep() As SqlDateTime
        Get
            Return _tglresep
        End Get
        Set(ByVal Value As SqlDateTime)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Tglresep", "Tglresep can't be NULL")
            Else
                _tglresep = Value
            End If
        End Set
    End Property
    Public Property Jamresep() As SqlTypes.SqlString
        Get
            Return _jamresep
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Jamresep", "Jamresep can't be NULL")
            Else
                _jamresep = Value
            End If
        End Set
    End Property
    Public Property Shift() As SqlTypes.SqlString
        Get
            Return _shift
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Shift", "Shift can't be NULL")
            Else
                _shift = Value
            End If
        End Set
    End Property
    Public Property Noreg() As SqlTypes.SqlString
        Get
            Return _noreg
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Noreg", "Noreg can't be NULL")
            Else
                _noreg = Value
            End If
        End Set
    End Property
    Public Property Dokter() As SqlTypes.SqlString
        Get
            Return _dokter
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Dokter", "Dokter can't be NULL")
            Else
                _dokter = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Unlike most columns, this setter stores SQL null without checking.
    ''' </summary>
    Public Property Posting() As SqlTypes.SqlBoolean
        Get
            Return _posting
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            _posting = Value
        End Set
    End Property
    ''' <summary>
    ''' Accepts null without checking, and the value reaches the database only through Update.
    ''' </summary>
    Public Property Batal() As SqlTypes.SqlBoolean
        Get
            Return _batal
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            _batal = Value
        End Set
    End Property
    Public Property Lupdate1() As SqlTypes.SqlDateTime
        Get
            Return _lupdate1
        End Get
        Set(ByVal Value As SqlTypes.SqlDateTime)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Lupdate1", "Lupdate1 can't be NULL")
            Else
                _lupdate1 = Value
            End If
        End Set
    End Property
    Public Property Updater() As SqlTypes.SqlString
        Get
            Return _updater
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Updater", "Updater can't be NULL")
            Else
                _updater = Value
            End If
        End Set
    End Property
    Public Property Kdpoli() As SqlTypes.SqlString
        Get
            Return _kdpoli
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Kdpoli", "Kdpoli can't be NULL")
            Else
                _kdpoli = Value
            End If
        End Set
    End Property
    Public Property Tiperesep() As SqlTypes.SqlString
        Get
            Return _tiperesep
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Tiperesep", "Tiperesep can't be NULL")
            Else
                _tiperesep = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Accepts SQL null without checking, unlike FPPn beside it, which rejects null.
    ''' </summary>
    Public Property PPn() As SqlTypes.SqlBoolean
        Get
            Return _ppn
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            _ppn = Value
        End Set
    End Property
    ''' <summary>
    ''' Rejects SQL null, but a never-assigned FPPn still defaults to null and is sent that way.
    ''' </summary>
    Public Property FPPn() As SqlDouble
        Get
            Return _fppn
        End Get
        Set(ByVal Value As SqlDouble)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("FPPn", "FPPn cant be NULL")
            Else
                _fppn = Value
            End If
        End Set
    End Property

    Public Property KdPenjualan() As SqlTypes.SqlString
        Get
            Return _kdpenjualan
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            _kdpenjualan = Value
        End Set
    End Property
    Public Property Kdgudang() As SqlTypes.SqlString
        Get
            Return _kdgudang
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            _kdgudang = Value
        End Set
    End Property
End Class
End Namespace
