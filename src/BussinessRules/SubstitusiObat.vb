' Maintains the link between an item code and its generic substitute code. Insert and Delete send
' both codes to their procedures, SelectOne and SelectOnebyKdBarang look up links, and
' CekItemSubstitusi checks an item against a registration number and an app value passed as
' arguments. Callers set KdBarang, and KdBrgGenerik where it is needed, before calling, because
' the methods read the fields. Each call opens the inherited _mainConnection and closes it in
' Finally; exceptions are published, so the result is then False or Nothing.
Imports DRAVANIX.Common
Namespace BussinessRules
    ''' <summary>
    ''' Both properties accept Null with no check, unlike the stock-count detail class.
    ''' </summary>
    Public Class SubstitusiObat
        Inherits BRInteractionBase
        Sub New()
        End Sub

        Sub New(ByVal strConnectionString As String)
            ConnectionString = strConnectionString
        End Sub

        Dim _kdBarang As SqlTypes.SqlString
        Dim _kdBrgGenerik As SqlTypes.SqlString


        Public Overrides Function Insert() As Boolean
            Dim _sqlCmd As New SqlClient.SqlCommand

            _sqlCmd.CommandText = "spfm_Generik_Insert"
            _sqlCmd.CommandType = CommandType.StoredProcedure
            _sqlCmd.Connection = _mainConnection
            Try
                ' The name/value Add overload infers each parameter's SQL type from the SqlString
                ' value.
                _sqlCmd.Parameters.Add("@skdBarang", _kdBarang)
                _sqlCmd.Parameters.Add("@skdBrgGenerik", _kdBrgGenerik)

                _mainConnection.Open()
                _sqlCmd.ExecuteNonQuery()
                ' True only means ExecuteNonQuery finished without an exception. The number of
                ' rows affected is not checked.
                Return True
            Catch _Ex As Exception
                ExceptionManager.Publish(_Ex)
            Finally
                _mainConnection.Close()
                _sqlCmd.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Removes the link identified by both codes. After a published exception, the default
        ''' False is returned.
        ''' </summary>
        Public Overrides Function Delete() As Boolean
            Dim _sqlCmd As New SqlClient.SqlCommand
            _sqlCmd.CommandText = "spfm_Generik_Delete"
            _sqlCmd.CommandType = CommandType.StoredProcedure
            _sqlCmd.Connection = _mainConnection
            Try
                _sqlCmd.Parameters.Add("@skdBarang", _kdBarang)
                _sqlCmd.Parameters.Add("@skdBrgGenerik", _kdBrgGenerik)

                _mainConnection.Open()
                _sqlCmd.ExecuteNonQuery()
                Return True
            Catch _Ex As Exception
                ExceptionManager.Publish(_Ex)
            Finally
                _mainConnection.Close()
                _sqlCmd.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Looks up links by item code only. The name fm_faktor labels only the returned DataTable.
        ''' </summary>
        Public Function SelectOne() As DataTable
            Dim _sqlCmd As New SqlClient.SqlCommand
            _sqlCmd.CommandText = "spfm_SelectOneGenerik"
            _sqlCmd.CommandType = CommandType.StoredProcedure
            Dim myTable As New DataTable("fm_faktor")
            Dim myDataAdapter As New SqlClient.SqlDataAdapter(_sqlCmd)
            _sqlCmd.Connection = _mainConnection
            Try
                _sqlCmd.Parameters.Add("@skdBarang", _kdBarang)

                _mainConnection.Open()
                myDataAdapter.Fill(myTable)
                Return myTable
            Catch _Ex As Exception
                ExceptionManager.Publish(_Ex)
            Finally
                _mainConnection.Close()
                _sqlCmd.Dispose()
                myDataAdapter.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Filters on both the item code and the generic code.
        ''' </summary>
        Public Function SelectOnebyKdBarang() As DataTable
            Dim _sqlCmd As New SqlClient.SqlCommand
            _sqlCmd.CommandText = "spfm_SelectGenerikByKdBarang"
            _sqlCmd.CommandType = CommandType.StoredProcedure
            Dim myTable As New DataTable("fm_faktor")
            Dim myDataAdapter As New SqlClient.SqlDataAdapter(_sqlCmd)
            _sqlCmd.Connection = _mainConnection
            Try
                _sqlCmd.Parameters.Add("@skdBarang", _kdBarang)
                _sqlCmd.Parameters.Add("@skdBrgGenerik", _kdBrgGenerik)

                _mainConnection.Open()
                myDataAdapter.Fill(myTable)
                Return myTable
            Catch _Ex As Exception
                ExceptionManager.Publish(_Ex)
            Finally
                _mainConnection.Close()
                _sqlCmd.Dispose()
                myDataAdapter.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' noreg and app are plain Strings, so their SQL types are inferred from the values. The
        ''' item code comes from the field.
        ''' </summary>
        Public Function CekItemSubstitusi(ByVal noreg As String, ByVal app As String) As DataTable
            Dim _sqlCmd As New SqlClient.SqlCommand
            _sqlCmd.CommandText = "spfm_cekSubstitusiItem"
            _sqlCmd.CommandType = CommandType.StoredProcedure
            Dim myTable As New DataTable("fm_faktor")
            Dim myDataAdapter As New SqlClient.SqlDataAdapter(_sqlCmd)
            _sqlCmd.Connection = _mainConnection
            Try
                _sqlCmd.Parameters.Add("@noreg", noreg)
                _sqlCmd.Parameters.Add("@app", app)
                _sqlCmd.Parameters.Add("@kdBarang", _kdBarang)

                _mainConnection.Open()
                myDataAdapter.Fill(myTable)
                Return myTable
            Catch _Ex As Exception
                ExceptionManager.Publish(_Ex)
            Finally
                _mainConnection.Close()
                _sqlCmd.Dispose()
                myDataAdapter.Dispose()
            End Try
        End Function

        Public Property KdBarang() As SqlTypes.SqlString
            Get
                Return _kdBarang
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                _kdBarang = Value
            End Set
        End Property

        Public Property KdBrgGenerik() As SqlTypes.SqlString
            Get
                Return _kdBrgGenerik
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                _kdBrgGenerik = Value
            End Set
        End Property
    End Class
End Namespace
