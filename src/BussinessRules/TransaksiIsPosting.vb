' Reads the posting flag of one record from a table whose name the caller supplies. The record is
' matched either by Nobukti or by Noresep. Each method opens the inherited _mainConnection, fills
' a table from a text query and converts the first cell of the first row to Boolean. Errors are
' published and reported as False.
Imports System
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports DRAVANIX.Common
Imports DRAVANIX.SystemFrameWork

Namespace BussinessRules


Public Class TransaksiIsPosting : Inherits BRInteractionBase



    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal strConnectionString As String)
        MyBase.ConnectionString = strConnectionString
    End Sub

    ''' <summary>
    ''' The table name is spliced into the SQL text, while the key is bound as a parameter.
    ''' NamaTable must therefore name a table that has posting and Nobukti columns. A Nothing key is
    ''' sent as an empty string.
    ''' </summary>
    Public Function IsPostingNobukti(ByVal NamaTable As String, ByVal Nobukti As String) As Boolean
        Dim sqlCmd As New SqlCommand
        Dim dt As New DataTable("namaTable")
    
        sqlCmd.CommandType = CommandType.Text
        sqlCmd.CommandText = "select posting from " & NamaTable & " where Nobukti = @Nobukti"
        sqlCmd.Parameters.AddWithValue("@Nobukti", If(Nobukti, String.Empty))
        sqlCmd.Connection = Me._mainConnection
        Try
            Me._mainConnection.Open()
            sqlCmd.ExecuteNonQuery()
            Dim sqlDA As New SqlDataAdapter(sqlCmd)
            sqlDA.Fill(dt)
            If dt.Rows.Count > 0 Then
                ' Returns the posting cell of the first row. With no rows the function falls
                ' through to False. A DBNull cell makes CBool throw, and that exception is
                ' published and also yields False.
                Return CBool(dt.Rows(0).Item(0))
            Else
                sqlDA.Dispose()
                dt.Dispose()
            End If
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            sqlCmd.Dispose()
            Me._mainConnection.Close()

        End Try
    End Function

    ''' <summary>
    ''' Behaves like IsPostingNobukti but matches on the Noresep column.
    ''' </summary>
    Public Function IsPostingResep(ByVal NamaTable As String, ByVal NoResep As String) As Boolean
        Dim sqlCmd As New SqlCommand
        Dim dt As New DataTable("namaTable")

        sqlCmd.CommandType = CommandType.Text
        sqlCmd.CommandText = "select posting from " & NamaTable & " where Noresep = @Noresep"
        sqlCmd.Parameters.AddWithValue("@Noresep", If(NoResep, String.Empty))
        sqlCmd.Connection = Me._mainConnection
        Try
            Me._mainConnection.Open()
            sqlCmd.ExecuteNonQuery()
            Dim sqlDA As New SqlDataAdapter(sqlCmd)
            sqlDA.Fill(dt)
            If dt.Rows.Count > 0 Then
                Return CBool(dt.Rows(0).Item(0))
            Else
                sqlDA.Dispose()
                dt.Dispose()
            End If
        Catch ex As Exception
            ExceptionManager.Publish(ex)
        Finally
            sqlCmd.Dispose()
            Me._mainConnection.Close()

        End Try
    End Function

#Region "Public Variable"

    Private _NamaTable As String
    Private _Posting As Boolean
    Private _ColumPosting As String

    Public Property NamaTable() As String
        Get
            Return Me._NamaTable
        End Get

        Set(ByVal Value As String)
            ' An empty string is rejected with ArgumentOutOfRangeException.
            If Value.Length = 0 Then
                Throw New ArgumentOutOfRangeException("NamaTable", "NamaTable  code can't be NULL")
            Else
                Me._NamaTable = Value
            End If
        End Set
    End Property

    Public Property Posting() As Boolean
        Get
            Return Me._Posting
        End Get

        Set(ByVal Value As Boolean)
            Me._Posting = Value
        End Set
    End Property

    Public Property ColumnPosting() As String
        Get
            Return Me._ColumPosting
        End Get

        Set(ByVal Value As String)
            ' An empty column name is rejected the same way.
            If Value.Length = 0 Then
                Throw New ArgumentOutOfRangeException("ColumnPosting", "ColumnPosting  code can't be NULL")
            Else
                Me._ColumPosting = Value
            End If
        End Set
    End Property

#End Region

End Class
End Namespace
