' Keeps the record of closing a transaction code for a processing date: its posting state,
' counter, updating user and update time. Insert and Update each open _mainConnection, run one
' stored procedure with the current fields and close it again. They return True on success, or
' publish the error and return False. SelectByKdTransaksiTglProses loads the fields back from the
' first matching row.
Imports System.Data.SqlClient
Imports DRAVANIX.Common

Namespace BussinessRules
Public Class HistoryCloseTransaksi
    Inherits DRAVANIX.BussinessRules.BRInteractionBase

    Private _tglproses As SqlTypes.SqlDateTime
    Private _tglupdate As SqlTypes.SqlDateTime
    ''' <summary>
    ''' Filled only by the select method or the setter. Insert and Update never send it.
    ''' </summary>
    Private _Counter As SqlTypes.SqlDecimal
    Private _usrupdate, _kdtransaksi As SqlTypes.SqlString
    Private _posting As SqlTypes.SqlBoolean

    ''' <summary>
    ''' KdTransaksi, TglProses and Posting must be set before calling. When an exception occurs, it
    ''' is published and the function ends without a Return, so the result is False.
    ''' </summary>
    Public Overrides Function Insert() As Boolean
        Dim cmdToExecute As New SqlClient.SqlCommand

        cmdToExecute.CommandText = "spfm_HistoryCloseTransaksi_Insert"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute.Connection = _mainConnection

        Try
            With cmdToExecute.Parameters
                .Add(New SqlParameter("@kdtransaksi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdtransaksi))
                .Add(New SqlParameter("@tglproses", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tglproses))
                .Add(New SqlParameter("@posting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _posting))
                ' Usrupdate is the only parameter marked nullable.
                .Add(New SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _usrupdate))
            End With

            _mainConnection.Open()
            cmdToExecute.ExecuteNonQuery()

            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Sends the same four fields as Insert, with the same True/False result.
    ''' </summary>
    Public Overrides Function Update() As Boolean
        Dim cmdToExecute As New SqlClient.SqlCommand

        cmdToExecute.CommandText = "spfm_HistoryCloseTransaksi_Update"
        cmdToExecute.CommandType = CommandType.StoredProcedure
        cmdToExecute.Connection = _mainConnection

        Try
            With cmdToExecute.Parameters
                .Add(New SqlParameter("@kdtransaksi", SqlDbType.Char, 10, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _kdtransaksi))
                .Add(New SqlParameter("@tglproses", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, _tglproses))
                .Add(New SqlParameter("@posting", SqlDbType.Bit, 1, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, _posting))
                .Add(New SqlParameter("@usrupdate", SqlDbType.Char, 10, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, _usrupdate))
            End With

            _mainConnection.Open()
            cmdToExecute.ExecuteNonQuery()

            Return True
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            _mainConnection.Close()
            cmdToExecute.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' The closing of transaction KdTransaksi for TglProses; the first row fills Posting, Counter,
    ''' Usrupdate and TglUpdate.
    ''' </summary>
    Public Function SelectByKdTransaksiTglProses() As DataTable
        Dim table As DataTable = ExecuteTable("spfm_HistoryCloseTransaksi_SelectByKdTransaksiTglProses", New SqlParameter("@kdtransaksi", _kdtransaksi), New SqlParameter("@tglproses", _tglproses))
        ' With no rows, or a Nothing table, the fields keep their earlier values.
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            With table.Rows(0)
                _posting = ProcessNull.GetBoolean(.Item("posting"))
                _Counter = ProcessNull.GetDecimal(.Item("counter"))
                _usrupdate = ProcessNull.GetString(.Item("usrupdate"))
                ' A DBNull tglupdate leaves _tglupdate unchanged instead of clearing it.
                If Not IsDBNull(.Item("tglupdate")) Then _tglupdate = CDate(.Item("tglupdate"))
            End With
        End If
        Return table
    End Function

    Public Property KdTransaksi() As SqlTypes.SqlString
        Get
            Return _kdtransaksi
        End Get
        Set(ByVal value As SqlTypes.SqlString)
            _kdtransaksi = value
        End Set
    End Property
    Public Property Posting() As SqlTypes.SqlBoolean
        Get
            Return _posting
        End Get
        Set(ByVal value As SqlTypes.SqlBoolean)
            _posting = value
        End Set
    End Property
    Public Property Counter() As SqlTypes.SqlDecimal
        Get
            Return _Counter
        End Get
        Set(ByVal value As SqlTypes.SqlDecimal)
            _Counter = value
        End Set
    End Property
    Public Property Usrupdate() As SqlTypes.SqlString
        Get
            Return _usrupdate
        End Get
        Set(ByVal value As SqlTypes.SqlString)
            _usrupdate = value
        End Set
    End Property
    Public Property TglProses() As SqlTypes.SqlDateTime
        Get
            Return _tglproses
        End Get
        Set(ByVal value As SqlTypes.SqlDateTime)
            _tglproses = value
        End Set
    End Property
    Public Property TglUpdate() As SqlTypes.SqlDateTime
        Get
            Return _tglupdate
        End Get
        Set(ByVal value As SqlTypes.SqlDateTime)
            _tglupdate = value
        End Set
    End Property

End Class
End Namespace
