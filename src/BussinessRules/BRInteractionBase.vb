Imports System.Data.SqlClient
Imports DRAVANIX.Common

Namespace BussinessRules
    ''' <summary>
    ''' The base of every business-rule class: one connection to the database (on
    ''' HisConfiguration.ConnectionString unless a class sets ConnectionString), an optional
    ''' transaction on it, and the CRUD members that a class overrides for its own table.
    ''' </summary>
    Public MustInherit Class BRInteractionBase
        Implements ICommonDBAccess, IDisposable

        Protected _mainConnection As SqlConnection
        Protected _transaction As SqlTransaction
        Private _connectionString As String

        Public Sub New()
            ConnectionString = HisConfiguration.ConnectionString
        End Sub

        ''' <summary>
        ''' Setting it gives the class a new, closed connection on that string.
        ''' </summary>
        Public Property ConnectionString() As String
            Get
                Return _connectionString
            End Get
            Set(ByVal value As String)
                _connectionString = value
                If _mainConnection IsNot Nothing Then _mainConnection.Dispose()
                _mainConnection = New SqlConnection(value)
            End Set
        End Property

        ''' <summary>
        ''' Opens the connection if it is closed and starts a transaction on it.
        ''' </summary>
        Public Sub Begintrans()
            If _mainConnection.State <> ConnectionState.Open Then _mainConnection.Open()
            _transaction = _mainConnection.BeginTransaction()
        End Sub

        Public Sub CommitTrans()
            _transaction.Commit()
        End Sub

        Public Sub RollBackTrans()
            If _transaction IsNot Nothing AndAlso _transaction.Connection IsNot Nothing Then _transaction.Rollback()
        End Sub

        ''' <summary>
        ''' Runs a stored procedure on this object's connection with the given parameters and
        ''' returns its rows in a table of that name, or Nothing after the error is published.
        ''' </summary>
        Protected Function ExecuteTable(ByVal procName As String, ByVal ParamArray parameters() As SqlParameter) As DataTable
            Return Methods.ExecuteTable(_mainConnection, procName, parameters)
        End Function

        ''' <summary>
        ''' Runs a stored procedure once for each row of <paramref name="rows"/>, all in one
        ''' transaction on this object's connection. Each call gets the row's columns as parameters
        ''' @column and the given parameters, which take the place of a column of the same name.
        ''' Returns True after the commit, or False after the error is published and every call is
        ''' rolled back.
        ''' </summary>
        Protected Function ExecuteEachRow(ByVal procName As String, ByVal rows As DataTable, ByVal ParamArray parameters() As SqlParameter) As Boolean
            Try
                Begintrans()
                For Each row As DataRow In rows.Rows
                    Dim command As New SqlCommand(procName, _mainConnection, _transaction)
                    command.CommandType = CommandType.StoredProcedure
                    For Each column As DataColumn In rows.Columns
                        Dim name As String = "@" & column.ColumnName
                        If Array.Find(parameters, Function(p) String.Equals(p.ParameterName, name, StringComparison.OrdinalIgnoreCase)) Is Nothing Then command.Parameters.AddWithValue(name, row(column))
                    Next
                    For Each p As SqlParameter In parameters
                        command.Parameters.AddWithValue(p.ParameterName, If(p.Value, DBNull.Value))
                    Next
                    command.ExecuteNonQuery()
                Next
                CommitTrans()
                Return True
            Catch ex As Exception
                RollBackTrans()
                ExceptionManager.Publish(ex)
                Return False
            Finally
                _mainConnection.Close()
            End Try
        End Function

        Public Overridable Function Insert() As Boolean Implements ICommonDBAccess.Insert
            Return False
        End Function

        Public Overridable Function Update() As Boolean Implements ICommonDBAccess.Update
            Return False
        End Function

        Public Overridable Function Delete() As Boolean Implements ICommonDBAccess.Delete
            Return False
        End Function

        Public Overridable Function SelectOne(Optional ByVal recStatus As DRAVANIXRecStatus = DRAVANIXRecStatus.CurrentRecord) As DataTable Implements ICommonDBAccess.SelectOne
            Return Nothing
        End Function

        Public Overridable Function SelectAll() As DataTable Implements ICommonDBAccess.SelectAll
            Return Nothing
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            If _transaction IsNot Nothing Then _transaction.Dispose()
            If _mainConnection IsNot Nothing Then _mainConnection.Dispose()
            GC.SuppressFinalize(Me)
        End Sub
    End Class
End Namespace
