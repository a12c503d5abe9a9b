' Runs stored-procedure searches against SQL Server and returns each result as a DataTable,
' keeping the total row count the procedure reports. GenerateSearchData builds a parameter array
' whose first slot is an output @recCount and whose other slots pair names with values by
' position. It then hands that array to GetSearchData, which executes the procedure, fills a table
' and copies @recCount into _TotalRowsCount for TotalRowsCount to expose. GetParamList separately
' reads catalog columns for a named object. Each query opens and disposes its own connection, and
' exceptions are published through ExceptionManager rather than rethrown.
Imports System.Web
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.OleDb

Imports System.Web.UI.WebControls

Imports System.Security
Imports DRAVANIX.Common
Imports DRAVANIX.Common.Framework
Imports DRAVANIX.Medinfras.Common

Namespace Web
    Public Class SearchEngine

#Region "Add this codes to return a recordCount of search data."
        ' //////////////--------///////////
        Private _TotalRowsCount As Integer

        Public ReadOnly Property TotalRowsCount() As Integer
            Get
                Return Me._TotalRowsCount
            End Get
        End Property
        ' //////////////--------///////////
#End Region 'Add this codes to return a recordCount of search data.

        ''' <summary>
        ''' Shared, so it needs no instance. It returns name, type and length rows from syscolumns
        ''' for the object named by spName, keeping only rows whose type is '39'.
        ''' </summary>
        Public Shared Function GetParamList(ByVal spName As String) As DataTable
            Dim result As DataTable
            Dim sqlconn As New SqlConnection(HisConfiguration.ConnectionString)
            Dim cmd As New SqlCommand
            Dim dt As New DataTable
            Dim sql As String
            sql = "select name, type, length from syscolumns where id = " _
                & "object_id(@spName) and type  = '39'"

            Dim adapter As SqlDataAdapter
            Try
                sqlconn.Open()
                cmd.Connection = sqlconn
                cmd.CommandText = sql
                cmd.CommandType = CommandType.Text
                ' The object name is bound as a parameter rather than concatenated into the SQL
                ' text.
                cmd.Parameters.AddWithValue("@spName", spName)

                adapter = New SqlDataAdapter(cmd)

                adapter.Fill(dt)

                result = dt

            Catch ex As Exception
                ' The exception is published here instead of rethrown, so the function still
                ' reaches its Return.
                ExceptionManager.Publish(ex)
            Finally
                If sqlconn IsNot Nothing Then
                    sqlconn.Dispose()
                    sqlconn = Nothing
                End If

                If cmd IsNot Nothing Then
                    cmd.Dispose()
                    cmd = Nothing
                End If

                If adapter IsNot Nothing Then
                    adapter.Dispose()
                    adapter = Nothing
                End If
            End Try

            Return result
        End Function

#Region "Changed the structure of a generating search data. 19.08.2008"
        Public Function GenerateSearchData(ByVal spName As String, ByVal prmValues As Object(), ByVal prmNames As String()) As DataTable
            Dim idx As Integer = 1
            ' In VB the bound is the upper index, so this array has prmNames.Length + 1 slots,
            ' with slot 0 reserved for @recCount.
            Dim commandParameters As SqlParameter() = New SqlParameter(prmNames.Length) {}
            ' This must stay at index 0, because GetSearchData reads the row count from
            ' commandParameters(0) after the fill.
            commandParameters(0) = New SqlParameter("@recCount", SqlDbType.Int, 4, ParameterDirection.Output, True, CType(10, Byte), 0, _
                                                    "", DataRowVersion.Proposed, _TotalRowsCount)

            For Each prm As String In prmNames
                ' The "@" is added here, so callers pass bare parameter names.
                commandParameters(idx) = New SqlParameter("@" & prm, prmValues(idx - 1))
                idx = idx + 1
            Next

            Return Me.GetSearchData(spName, commandParameters)
        End Function
#End Region 'Changed the structure of a generating search data. 19.08.2008

#Region " Get List Data "
        Private Function GetSearchData(ByVal commandText As String, Optional ByVal commandParameters As SqlParameter() = Nothing) As DataTable
            Dim result As DataTable
            Dim sqlconn As New SqlConnection(HisConfiguration.ConnectionString)
            Dim cmd2 As SqlCommand = Nothing
            Dim dt As DataTable = Nothing
            Dim adapter As SqlDataAdapter

            Try
                sqlconn.Open()
                cmd2 = New SqlCommand
                dt = New DataTable

                adapter = New SqlDataAdapter()

                With cmd2
                    .Connection = sqlconn
                    .CommandText = commandText
                    .CommandType = CommandType.StoredProcedure
                    ' The 300-second timeout gives long-running search procedures room to finish.
                    .CommandTimeout = 300

                End With
                If Not (commandParameters Is Nothing) Then
                    For Each parameter As SqlParameter In commandParameters
                        If (parameter.Direction = ParameterDirection.InputOutput) And (parameter.Value Is Nothing) Then
                            parameter.Value = Nothing
                        End If

                        cmd2.Parameters.Add(parameter)
                    Next
                End If

                adapter = New SqlDataAdapter(cmd2)
                adapter.Fill(dt)

                ' The output value is read after Fill has consumed the result set and is cast to
                ' Integer.
                Me._TotalRowsCount = CType(commandParameters(0).Value, Integer)
                ' Clearing detaches the SqlParameter objects from this command, since a parameter
                ' can belong to only one command's collection at a time.
                cmd2.Parameters.Clear()

                result = dt
            Catch ex As Exception
                ExceptionManager.Publish(ex)
            Finally
                If sqlconn IsNot Nothing Then
                    sqlconn.Dispose()
                    sqlconn = Nothing
                End If

                If cmd2 IsNot Nothing Then
                    cmd2.Dispose()
                    cmd2 = Nothing
                End If

                If adapter IsNot Nothing Then
                    adapter.Dispose()
                    adapter = Nothing
                End If

                If dt IsNot Nothing Then
                    dt.Dispose()
                    dt = Nothing
                End If
            End Try

            Return result
        End Function
#End Region

    End Class
End Namespace
