' Maintains link rows that pair an item code with a supplier code through the spfm_matriksitem_*
' stored procedures. Callers set kdItem and KdSupplier, then Insert or Delete a pair, or list the
' pairs for one side with SelectByKdItem or SelectBySupplier. Each method opens the inherited
' _mainConnection, runs one command and closes the connection in Finally. Errors are published
' rather than thrown, so Insert and Delete report them as False and the select methods as Nothing.
Namespace BussinessRules
Public Class MatriksItem
    Inherits BRInteractionBase
#Region " Class Member Declarations "
    ''' <summary>
    ''' These fields hold the two halves of the pair. Insert and Delete use both of them, while each
    ''' select method reads only one.
    ''' </summary>
    Private _kdItem, _kdsupplier As SqlTypes.SqlString
    Private _Ex As SqlClient.SqlException
#End Region

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal strConnectionString As String)
        MyBase.New()
        Me.ConnectionString = strConnectionString
    End Sub

    ''' <summary>
    ''' Sends both codes as non-nullable Char(10) values. Returns True once the command runs, or
    ''' False after publishing an error.
    ''' </summary>
    Public Overrides Function Insert() As Boolean
        Dim sqlCommand As New SqlClient.SqlCommand
        sqlCommand.CommandText = "spfm_matriksitem_insert"
        sqlCommand.CommandType = CommandType.StoredProcedure
        sqlCommand.Connection = _mainConnection
        Try
            sqlCommand.Parameters.Add(New SqlClient.SqlParameter("@kditem", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdItem))
            sqlCommand.Parameters.Add(New SqlClient.SqlParameter("@kdsupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdsupplier))
            _mainConnection.Open()
            sqlCommand.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            DRAVANIX.Common.ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            sqlCommand.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Matches on both codes together. The parameters are added by name and value only, so their
    ''' SQL types come from the SqlString values rather than being declared as Char(10) the way
    ''' Insert declares them.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        Dim sqlCommand As New SqlClient.SqlCommand
        sqlCommand.CommandText = "spfm_matriksitem_deletebykditemkdsupplier"
        sqlCommand.CommandType = CommandType.StoredProcedure
        sqlCommand.Connection = _mainConnection
        Try
            sqlCommand.Parameters.Add("@kditem", _kdItem)
            sqlCommand.Parameters.Add("@kdsupplier", _kdsupplier)

            _mainConnection.Open()
            sqlCommand.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            DRAVANIX.Common.ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            sqlCommand.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Lists the pairs for the current kdItem in a table named Matriks, and KdSupplier is not read.
    ''' The parameter is added inside Try, so a failure while adding it is published like a database
    ''' error.
    ''' </summary>
    Public Function SelectByKdItem() As System.Data.DataTable
        Dim sqlCommand As New SqlClient.SqlCommand
        sqlCommand.CommandText = "spfm_matriksitem_selectbykdItem"
        sqlCommand.CommandType = CommandType.StoredProcedure
        Dim _dt As New DataTable("Matriks")
        Dim sqlDA As New SqlClient.SqlDataAdapter(sqlCommand)
        sqlCommand.Connection = _mainConnection

        Try
            sqlCommand.Parameters.Add(New SqlClient.SqlParameter("@kdItem", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdItem))

            _mainConnection.Open()
            sqlDA.Fill(_dt)
            Return _dt
        Catch ex As Exception
            DRAVANIX.Common.ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            sqlCommand.Dispose()
            sqlDA.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Lists the pairs for the current KdSupplier in a table named fm_matriksitem, and kdItem is
    ''' not read.
    ''' </summary>
    Public Function SelectBySupplier() As System.Data.DataTable
        Dim sqlCommand As New SqlClient.SqlCommand
        sqlCommand.CommandText = "spfm_matriksitem_selectbykdsupplier"
        sqlCommand.CommandType = CommandType.StoredProcedure
        Dim _dt As New DataTable("fm_matriksitem")
        Dim sqlDA As New SqlClient.SqlDataAdapter(sqlCommand)
        sqlCommand.Connection = _mainConnection

        Try
            sqlCommand.Parameters.Add(New SqlClient.SqlParameter("@kdsupplier", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdsupplier))

            _mainConnection.Open()
            sqlDA.Fill(_dt)
            Return _dt
        Catch ex As Exception
            DRAVANIX.Common.ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            sqlCommand.Dispose()
            sqlDA.Dispose()
        End Try
    End Function

#Region "Public Property"
    ''' <summary>
    ''' Null is rejected with ArgumentOutOfRangeException, so Null can't be stored as either half of
    ''' a pair through these properties.
    ''' </summary>
    Public Property kdItem() As SqlTypes.SqlString
        Get
            Return _kdItem
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("Kditem", "Kode Item can't be NULL")
            Else
                _kdItem = Value
            End If
        End Set
    End Property
    Public Property KdSupplier() As SqlTypes.SqlString
        Get
            Return _kdsupplier
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("kdsupplier", "Kode Supplier can't be NULL")
            Else
                _kdsupplier = Value
            End If
        End Set
    End Property
#End Region

End Class
End Namespace
