' Maps one row handled by the spgl_coa stored procedures onto typed SqlTypes fields and writes it
' back. A caller sets the properties, then calls Insert, Update or Delete. Each of these binds the
' fields as input parameters on the inherited _mainConnection, opens it, runs its procedure and
' closes it again. SelectAll reads every row into a new table and leaves the fields alone. The
' three write methods share the same fields, so whatever was last assigned is what gets sent.
' Failures are published through ExceptionManager instead of being thrown, so callers see them
' only as a False or Nothing result.
Option Explicit On
#Region "   Imports   "
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports Microsoft.VisualBasic
Imports DRAVANIX.Common
#End Region

Namespace BussinessRules.GL
''' <summary>
''' Holds the record state between property assignments and database calls, and uses the connection
''' members it inherits from BRInteractionBase.
''' </summary>
Public Class coa
    Inherits BRInteractionBase

#Region "   Private Variables   "
    ''' <summary>
    ''' Until a property sets them, these SqlTypes fields hold their null value, which the
    ''' parameters send as database NULL. The setters for KdCoa, Napek, Gd, Al, Ga, Dk and Arg
    ''' refuse null, and the other six accept it.
    ''' </summary>
    Private _fdn As SqlBoolean
    Private _ga As SqlString
    Private _usrupdate As SqlString
    Private _kdGsl As SqlString
    Private _kdCoa As SqlString
    Private _usrinsert As SqlString
    Private _tglupdate As SqlDateTime
    Private _tglinsert As SqlDateTime
    Private _gd As SqlInt32
    Private _napek As SqlString
    Private _al As SqlInt16
    Private _arg As SqlInt16
    Private _dk As SqlString
#End Region

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Passes the connection string to the inherited ConnectionString property before any CRUD
    ''' method is called.
    ''' </summary>
    Public Sub New(ByVal strConnectionString As String)
        Me.ConnectionString = strConnectionString
    End Sub

#Region "   CRUD Command   "
    ''' <summary>
    ''' Sends all thirteen fields to spgl_coa_Insert and returns True once ExecuteNonQuery
    ''' completes. On any exception the error is published, control reaches the end of the function
    ''' without a Return, and VB gives the default False.
    ''' </summary>
    Public Overrides Function Insert() As Boolean
        Dim _objCmd As New SqlCommand

        '   Set type of command
        _objCmd.CommandText = "dbo.[spgl_coa_Insert]"
        _objCmd.CommandType = CommandType.StoredProcedure

        '   Assign connection from business base
        _objCmd.Connection = Me._mainConnection

        ' Parameters are added inside the Try so that a failure while building them is published
        ' like any other. Each one is an input whose Size caps the text sent, because SqlClient
        ' truncates longer input strings to Size. For example, a 30-character kdCoa goes out as
        ' its first 25 characters.
        Try
            '   Add parameters
            _objCmd.Parameters.Add(New SqlParameter("@kdCoa", SqlDbType.Char, 25, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdCoa))
            _objCmd.Parameters.Add(New SqlParameter("@napek", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _napek))
            _objCmd.Parameters.Add(New SqlParameter("@gd", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, _gd))
            _objCmd.Parameters.Add(New SqlParameter("@al", SqlDbType.SmallInt, 2, ParameterDirection.Input, False, 5, 0, "", DataRowVersion.Proposed, _al))
            _objCmd.Parameters.Add(New SqlParameter("@ga", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _ga))
            ' With Size 2, a 3-character Dk value reaches the procedure as its first 2 characters
            ' only.
            _objCmd.Parameters.Add(New SqlParameter("@dk", SqlDbType.VarChar, 2, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _dk))
            _objCmd.Parameters.Add(New SqlParameter("@arg", SqlDbType.SmallInt, 2, ParameterDirection.Input, False, 5, 0, "", DataRowVersion.Proposed, _arg))
            _objCmd.Parameters.Add(New SqlParameter("@kdGsl", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdGsl))
            _objCmd.Parameters.Add(New SqlParameter("@fdn", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _fdn))
            ' Only the two dates and two user names are declared nullable, which matches the four
            ' setters that store null unchecked. Precision 23 and scale 3 are the SQL datetime
            ' metadata.
            _objCmd.Parameters.Add(New SqlParameter("@tglupdate", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, _tglupdate))
            _objCmd.Parameters.Add(New SqlParameter("@tglinsert", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, _tglinsert))
            _objCmd.Parameters.Add(New SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _usrupdate))
            _objCmd.Parameters.Add(New SqlParameter("@usrinsert", SqlDbType.Char, 10, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _usrinsert))

            '   open connection
            Me._mainConnection.Open()

            '   execute query
            _objCmd.ExecuteNonQuery()
            ' A Return inside Try still runs the Finally block, so the connection is closed before
            ' the caller sees True.
            Return True

        Catch ex As Exception
            '   error handler
            ExceptionManager.Publish(ex)
        Finally
            '   close connection
            Me._mainConnection.Close()
            ' Close in Finally runs on both success and failure. SqlConnection.Close on a
            ' connection that never opened does nothing, so a failed Open is published once and
            ' not followed by a second error here.
            _objCmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Sends the same thirteen parameters as Insert, including the insert date and user, so
    ''' whatever those fields hold, NULL included, is passed on. The row count from ExecuteNonQuery
    ''' is discarded, so True means the call ran, not that a row matched.
    ''' </summary>
    Public Overrides Function Update() As Boolean
        Dim _objCmd As New SqlCommand

        '   Set type of command
        _objCmd.CommandText = "dbo.[spgl_coa_Update]"
        _objCmd.CommandType = CommandType.StoredProcedure

        '   Assign connection from business base
        _objCmd.Connection = Me._mainConnection

        Try
            '   Add parameters
            _objCmd.Parameters.Add(New SqlParameter("@kdCoa", SqlDbType.Char, 25, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdCoa))
            _objCmd.Parameters.Add(New SqlParameter("@napek", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _napek))
            _objCmd.Parameters.Add(New SqlParameter("@gd", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, _gd))
            _objCmd.Parameters.Add(New SqlParameter("@al", SqlDbType.SmallInt, 2, ParameterDirection.Input, False, 5, 0, "", DataRowVersion.Proposed, _al))
            _objCmd.Parameters.Add(New SqlParameter("@ga", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _ga))
            _objCmd.Parameters.Add(New SqlParameter("@dk", SqlDbType.VarChar, 2, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _dk))
            _objCmd.Parameters.Add(New SqlParameter("@arg", SqlDbType.SmallInt, 2, ParameterDirection.Input, False, 5, 0, "", DataRowVersion.Proposed, _arg))
            _objCmd.Parameters.Add(New SqlParameter("@kdGsl", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdGsl))
            _objCmd.Parameters.Add(New SqlParameter("@fdn", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, _fdn))
            _objCmd.Parameters.Add(New SqlParameter("@tglupdate", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, _tglupdate))
            _objCmd.Parameters.Add(New SqlParameter("@tglinsert", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, _tglinsert))
            _objCmd.Parameters.Add(New SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _usrupdate))
            _objCmd.Parameters.Add(New SqlParameter("@usrinsert", SqlDbType.Char, 10, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _usrinsert))

            '   open connection
            Me._mainConnection.Open()

            '   execute query
            _objCmd.ExecuteNonQuery()
            Return True

        Catch ex As Exception
            '   error handler
            ExceptionManager.Publish(ex)
        Finally
            '   close connection
            Me._mainConnection.Close()
            _objCmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Binds only _kdCoa, so only the key needs setting before the call. As with Update, a key that
    ''' matches nothing still returns True.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        Dim _objCmd As New SqlCommand

        '   Set type of command
        _objCmd.CommandText = "dbo.[spgl_coa_Delete]"
        _objCmd.CommandType = CommandType.StoredProcedure

        '   Assign connection from business base
        _objCmd.Connection = Me._mainConnection

        Try
            '   Add parameter(s)
            _objCmd.Parameters.Add(New SqlParameter("@kdCoa", SqlDbType.Char, 25, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdCoa))

            '   open connection
            Me._mainConnection.Open()

            '   execute query
            _objCmd.ExecuteNonQuery()
            Return True

        Catch ex As Exception
            '   error handler
            ExceptionManager.Publish(ex)
        Finally
            '   close connection
            Me._mainConnection.Close()
            _objCmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Fills a new table named gl_coa with every row the procedure returns and never copies them
    ''' into the fields. On failure the error is published and the function ends without a Return,
    ''' giving Nothing.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable
        Dim _objCmd As New SqlCommand

        '   Set type of command
        _objCmd.CommandText = "dbo.[spgl_coa_SelectAll]"
        _objCmd.CommandType = CommandType.StoredProcedure

        '   Create a dataset to contain the results after that, create a data adapter and 
        '   associate it with the query you just built. 
        Dim _dtResult As New DataTable("gl_coa")
        Dim _objDA As New SqlDataAdapter(_objCmd)

        '   Fill the dataset using the data adapter.
        _objCmd.Connection = Me._mainConnection
        Try
            ' Because the connection is opened explicitly, Fill leaves it open afterwards, so the
            ' Finally block is what closes it.
            Me._mainConnection.Open()
            _objDA.Fill(_dtResult)
            Return _dtResult '    return the dataset

        Catch ex As Exception
            '   error handler
            ExceptionManager.Publish(ex)
        Finally
            '   close connection
            Me._mainConnection.Close()
            ' The command and adapter are disposed, but the filled table has already been handed
            ' to the caller and stays usable.
            _objCmd.Dispose()
            _objDA.Dispose()
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Null is refused with ArgumentOutOfRangeException, but this guards only explicit assignments.
    ''' A new instance still holds a null key, and Insert will send it as NULL if KdCoa was never
    ''' set.
    ''' </summary>
    Public Property KdCoa() As SqlString
        Get
            Return _kdCoa
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("KdCoa", _
                    "KdCoa can't be NULL")
            End If
            _kdCoa = Value
        End Set
    End Property

    Public Property Napek() As SqlString
        Get
            Return _napek
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Napek", _
                    "Napek can't be NULL")
            End If
            _napek = Value
        End Set
    End Property

    Public Property Gd() As SqlInt32
        Get
            Return _gd
        End Get
        Set(ByVal Value As SqlInt32)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Gd", _
                    "Gd can't be NULL")
            End If
            _gd = Value
        End Set
    End Property

    Public Property Al() As SqlInt16
        Get
            Return _al
        End Get
        Set(ByVal Value As SqlInt16)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Al", _
                    "Al can't be NULL")
            End If
            _al = Value
        End Set
    End Property

    Public Property Ga() As SqlString
        Get
            Return _ga
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Ga", _
                    "Ga can't be NULL")
            End If
            _ga = Value
        End Set
    End Property

    Public Property Dk() As SqlString
        Get
            Return _dk
        End Get
        Set(ByVal Value As SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Dk", _
                    "Dk can't be NULL")
            End If
            _dk = Value
        End Set
    End Property

    Public Property Arg() As SqlInt16
        Get
            Return _arg
        End Get
        Set(ByVal Value As SqlInt16)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Arg", _
                    "Arg can't be NULL")
            End If
            _arg = Value
        End Set
    End Property

    Public Property KdGsl() As SqlString
        Get
            Return _kdGsl
        End Get
        Set(ByVal Value As SqlString)
            _kdGsl = Value
        End Set
    End Property

    Public Property Fdn() As SqlBoolean
        Get
            Return _fdn
        End Get
        Set(ByVal Value As SqlBoolean)
            _fdn = Value
        End Set
    End Property

    ''' <summary>
    ''' This and the next three setters store values unchecked. Insert and Update send them through
    ''' the parameters declared nullable.
    ''' </summary>
    Public Property Tglupdate() As SqlDateTime
        Get
            Return _tglupdate
        End Get
        Set(ByVal Value As SqlDateTime)
            _tglupdate = Value
        End Set
    End Property

    Public Property Tglinsert() As SqlDateTime
        Get
            Return _tglinsert
        End Get
        Set(ByVal Value As SqlDateTime)
            _tglinsert = Value
        End Set
    End Property

    Public Property Usrupdate() As SqlString
        Get
            Return _usrupdate
        End Get
        Set(ByVal Value As SqlString)
            _usrupdate = Value
        End Set
    End Property

    Public Property Usrinsert() As SqlString
        Get
            Return _usrinsert
        End Get
        Set(ByVal Value As SqlString)
            _usrinsert = Value
        End Set
    End Property
End Class
End Namespace
