Imports System.Data.SqlClient

Namespace Common
    ''' <summary>
    ''' Shared helpers over the settings and rights that the database holds.
    ''' </summary>
    Public NotInheritable Class Methods
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Runs a stored procedure on a connection of its own and returns its rows, or Nothing after
        ''' the error is published.
        ''' </summary>
        Friend Shared Function ExecuteTable(ByVal procName As String, ByVal ParamArray parameters() As SqlParameter) As DataTable
            Using connection As New SqlConnection(HisConfiguration.ConnectionString)
                Return ExecuteTable(connection, procName, parameters)
            End Using
        End Function

        ''' <summary>
        ''' Runs a stored procedure on <paramref name="connection"/> (opened for the call and closed
        ''' after it) and returns its rows in a table of that name, or Nothing after the error is
        ''' published.
        ''' </summary>
        Friend Shared Function ExecuteTable(ByVal connection As SqlConnection, ByVal procName As String, ByVal ParamArray parameters() As SqlParameter) As DataTable
            Dim table As New DataTable(procName)
            Using command As New SqlCommand(procName, connection), adapter As New SqlDataAdapter(command)
                command.CommandType = CommandType.StoredProcedure
                command.Parameters.AddRange(parameters)
                Try
                    connection.Open()
                    adapter.Fill(table)
                    Return table
                Catch ex As Exception
                    ExceptionManager.Publish(ex)
                    Return Nothing
                Finally
                    connection.Close()
                End Try
            End Using
        End Function

        ''' <summary>
        ''' The value of setting <paramref name="key"/> of application <paramref name="appId"/>
        ''' (FM_, RS_ ...), or an empty string when the setting is not there.
        ''' </summary>
        Public Shared Function GetSettingParameter(ByVal key As String, ByVal appId As String) As String
            Dim table As DataTable = ExecuteTable("sprs_SettingParameter_GetSettingParameter", _
                New SqlParameter("@Kode", key), New SqlParameter("@App", appId))
            If table Is Nothing OrElse table.Rows.Count = 0 Then Return String.Empty
            Return ProcessNull.GetString(table.Rows(0)("Nilai"))
        End Function

        ''' <summary>
        ''' True when the user group may work in the location of the warehouse.
        ''' </summary>
        Public Shared Function OtorisasiUserGroupGudangLokasi(ByVal userGroupID As String, ByVal kdGudang As String, ByVal kdLokasi As String, ByVal appId As String) As Boolean
            Dim table As DataTable = ExecuteTable("sprs_UserGroupGudangLokasi_SelectOne", _
                New SqlParameter("@UserGroupID", userGroupID), New SqlParameter("@KdGudang", kdGudang), _
                New SqlParameter("@KdLokasi", kdLokasi), New SqlParameter("@App", appId))
            Return table IsNot Nothing AndAlso table.Rows.Count > 0
        End Function

        ''' <summary>
        ''' The input mask of a medical record number, from setting format_mrn of RS_.
        ''' </summary>
        Public Shared Function FormatMRN() As String
            Return GetSettingParameter("format_mrn", "RS_").Trim
        End Function
    End Class
End Namespace
