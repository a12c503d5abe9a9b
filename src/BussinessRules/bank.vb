' Holds one bank record as SqlString fields and writes it to SQL Server through stored procedures
' on the _mainConnection connection. Callers set the properties, then call Insert, Update or
' Delete. Each builds a command, opens the connection, executes, and closes the connection in
' Finally. SelectAll instead fills a DataTable named "bank". Errors go to ExceptionManager.Publish
' and are swallowed, so a failed call returns False (Nothing for SelectAll) rather than throwing.
Imports DRAVANIX.Common
Imports DRAVANIX.SystemFrameWork
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes

Namespace BussinessRules

Public Class bank    
    Inherits BRInteractionBase

    ''' <summary>
    ''' Every field is a SqlString, so a field the caller never sets keeps the default
    ''' SqlString.Null and reaches the stored procedure as a database NULL.
    ''' </summary>
    Private _kdBank As SqlTypes.SqlString
    Private _nmBank As SqlTypes.SqlString
    Private _Alamat As SqlTypes.SqlString
    Private _Kota As SqlTypes.SqlString
    Private _notelepon As SqlTypes.SqlString
    Private _kdaccount As SqlTypes.SqlString
    Private _norekening As SqlTypes.SqlString
    Private _cabang As SqlTypes.SqlString

    ''' <summary>
    ''' This constructor leaves ConnectionString unset, so the caller must assign it before any data
    ''' call.
    ''' </summary>
    Sub New()
    End Sub

    ''' <summary>
    ''' Assigns the inherited ConnectionString that the data methods rely on when they open
    ''' _mainConnection.
    ''' </summary>
    Sub New(ByVal strConnectionString As String)
        Me.ConnectionString = strConnectionString
    End Sub

    Public Overrides Function Insert() As Boolean
        Dim cmd As New SqlCommand
        cmd.CommandText = "spfm_Bank_Insert"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = _mainConnection
        Try
            ' These first two parameters use the Add(name, value) form, so their SQL type and size
            ' are inferred from the value. Update declares them explicitly as Char(10) and
            ' Char(35).
            cmd.Parameters.Add("@skdBank", CObj(_kdBank))
            cmd.Parameters.Add("@snmBank", CObj(_nmBank))
            ' This overload fixes type and size. The SourceColumn "" and DataRowVersion only
            ' matter to a DataAdapter, so here the value comes from the last argument alone.
            cmd.Parameters.Add(New SqlClient.SqlParameter("@salamat", SqlDbType.Char, 35, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _Alamat))
            cmd.Parameters.Add(New SqlClient.SqlParameter("@skota", SqlDbType.Char, 25, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _Kota))
            cmd.Parameters.Add(New SqlClient.SqlParameter("@snotelepon", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _notelepon))
            cmd.Parameters.Add(New SqlClient.SqlParameter("@skdAccount", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdaccount))
            cmd.Parameters.Add(New SqlClient.SqlParameter("@snorekening", SqlDbType.Char, 20, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _norekening))
            cmd.Parameters.Add(New SqlClient.SqlParameter("@cabang", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _cabang))
            ' The connection is opened only after every parameter is built. Finally closes it
            ' whether Open, ExecuteNonQuery or parameter setup failed.
            _mainConnection.Open()
            cmd.ExecuteNonQuery()
            ' True means only that ExecuteNonQuery raised no exception. The affected-row count is
            ' discarded.
            Return True
        Catch ex As Exception
            ' The exception is published and not rethrown. Control leaves the Try without a
            ' Return, so the function yields the Boolean default, False.
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmd.Dispose()
        End Try
    End Function

    Public Overrides Function Update() As Boolean
        Dim cmd As New SqlCommand
        cmd.CommandText = "spfm_Bank_Update"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = _mainConnection
        Try
            ' _kdBank is sent as the key that the update procedure matches on. The other
            ' parameters carry the new column values with the same types and sizes as Insert.
            cmd.Parameters.Add(New SqlClient.SqlParameter("@skdBank", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdBank))
            cmd.Parameters.Add(New SqlClient.SqlParameter("@snmBank", SqlDbType.Char, 35, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _nmBank))
            cmd.Parameters.Add(New SqlClient.SqlParameter("@salamat", SqlDbType.Char, 35, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _Alamat))
            cmd.Parameters.Add(New SqlClient.SqlParameter("@skota", SqlDbType.Char, 25, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _Kota))
            cmd.Parameters.Add(New SqlClient.SqlParameter("@snotelepon", SqlDbType.Char, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _notelepon))
            cmd.Parameters.Add(New SqlClient.SqlParameter("@skdAccount", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdaccount))
            cmd.Parameters.Add(New SqlClient.SqlParameter("@snorekening", SqlDbType.Char, 20, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _norekening))
            cmd.Parameters.Add(New SqlClient.SqlParameter("@cabang", SqlDbType.NVarChar, 50, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _cabang))
            _mainConnection.Open()
            cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ' As in Insert, a failure is published and the method returns False.
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmd.Dispose()
        End Try
    End Function

    Public Overrides Function Delete() As Boolean
        Dim cmd As New SqlCommand
        cmd.CommandText = "spfm_Bank_Delete"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = _mainConnection
        Try
            ' Delete needs only the bank code, so the other properties may be left unset before
            ' calling it.
            cmd.Parameters.Add(New SqlClient.SqlParameter("@skdBank", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdBank))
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

    Public Overrides Function SelectAll() As System.Data.DataTable
        Dim cmd As New SqlCommand
        cmd.CommandText = "spfm_Bank_SelectAll"
        cmd.CommandType = CommandType.StoredProcedure
        ' The table name "bank" becomes the DataTable's TableName, which callers may use to find
        ' it in a DataSet.
        Dim dt As New DataTable("bank")
        ' The adapter holds a reference to cmd, so assigning the connection on the next line still
        ' reaches the adapter's SelectCommand.
        Dim adapt As New SqlDataAdapter(cmd)
        cmd.Connection = _mainConnection
        Try
            ' Fill would open and close a closed connection by itself. Opening it here means
            ' Finally is the single place where it is closed.
            _mainConnection.Open()
            adapt.Fill(dt)
            Return dt
        Catch ex As Exception
            ' After a published error the function returns Nothing, so callers must check for it
            ' before using the table.
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmd.Dispose()
            adapt.Dispose()
        End Try
    End Function


    Public Property KdBank() As SqlTypes.SqlString
        Get
            Return _kdBank
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            _kdBank = Value
        End Set
    End Property
	
    Public Property nmBank() As SqlTypes.SqlString
        Get
            Return _nmBank
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            ' A Null name is rejected with ArgumentOutOfRangeException, but an empty string
            ' passes. The check runs only when the setter is called, so a never-assigned name
            ' still reaches the database as NULL.
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("nmBank", "Nama Bank can't be NULL")
            Else
                _nmBank = Value
            End If
        End Set
    End Property

    Public Property alamat() As SqlTypes.SqlString
        Get
            Return _Alamat
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            _Alamat = Value
        End Set
    End Property

    Public Property kota() As SqlTypes.SqlString
        Get
            Return _Kota
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            _Kota = Value
        End Set
    End Property

    Public Property notelepon() As SqlTypes.SqlString
        Get
            Return _notelepon
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            _notelepon = Value
        End Set
    End Property

    Public Property kdAccount() As SqlTypes.SqlString
        Get
            Return _kdaccount
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            _kdaccount = Value
        End Set
    End Property

    Public Property norekening() As SqlTypes.SqlString
        Get
            Return _norekening
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            _norekening = Value
        End Set
    End Property

    Public Property cabang() As SqlTypes.SqlString
        Get
            Return _cabang
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            ' Same rule as nmBank: an explicit Null is refused, while an unassigned _cabang stays
            ' SqlString.Null and is sent as NULL in Insert or Update.
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("cabang", "cabang can't be NULL")
            Else
                _cabang = Value
            End If
        End Set
    End Property

End Class

End Namespace
