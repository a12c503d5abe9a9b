' Runs a stored procedure once for each row of a table inside a single transaction, so the rows
' are applied together or not at all, on a connection it opens itself from ConnectionString.
Imports System
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports DRAVANIX.Common
Imports DRAVANIX.Medinfras.Common
Imports System.Text
Namespace BussinessRules.RawatInap
Public Class dtTransaksi
    Inherits BRInteractionBase

#Region "Constructor"

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal strConnectionString As String)
        MyClass.ConnectionString = strConnectionString
    End Sub

#End Region

    ''' <summary>
    ''' Calls spfm_Verifikasi_ResepRI with each row's noresep and commits after the last row; any
    ''' exception rolls back every earlier call and is published, not rethrown. The caller's table
    ''' is disposed in Finally and must not be used afterwards.
    ''' </summary>
    Public Function [UpdateTransaksiRI](ByVal resepRow As DataTable) As String
        Dim cn As New SqlConnection(ConnectionString)
        Dim str As New StringBuilder

        With str
            .Append("spfm_Verifikasi_ResepRI")
        End With

        ' Opened outside Try, so a failure to connect reaches the caller unpublished.
        cn.Open()
        Dim trans As SqlTransaction
        Try
            trans = cn.BeginTransaction()


            ' An empty table runs no command but still commits the empty transaction.
            If resepRow.Rows.Count > 0 Then
                For i As Integer = 0 To resepRow.Rows.Count - 1

                    ' Every command must carry the pending transaction, because SqlClient refuses
                    ' to run a command on that connection without it.
                    Dim sqlcmd As New SqlCommand
                    With sqlcmd
                        .CommandText = str.ToString
                        .CommandType = CommandType.StoredProcedure
                        .Connection = cn
                        .Transaction = trans
                    End With

                    ' A DBNull noresep cannot convert to String; the exception rolls back the
                    ' whole batch.
                    Dim nobukti As String = resepRow.Rows(i)("noresep")

                    With sqlcmd.Parameters
                        .Add(New SqlParameter("@noresep", SqlDbType.VarChar, 15, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, nobukti))
                    End With
                    sqlcmd.ExecuteNonQuery()
                Next
            End If

            trans.Commit()

        Catch ex As Exception
            trans.Rollback()
            ExceptionManager.Publish(ex)
        Finally
            If (Not resepRow Is Nothing) Then
                resepRow.Dispose()
            End If
            resepRow = Nothing
            If (Not cn Is Nothing) Then
                If (cn.State = ConnectionState.Open) Then
                    cn.Close()
                End If
                cn.Dispose()
            End If
            cn = Nothing
        End Try
    End Function

End Class
End Namespace
