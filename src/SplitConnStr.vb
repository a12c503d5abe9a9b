Imports Microsoft.VisualBasic

''' <summary>
''' Reads the server, database, user and password from a "key=value;" string. Any key that is absent
''' leaves its field Nothing.
''' </summary>
Public Class SplitConnStr
    Public Database As String
    Public UserID As String
    Public Password As String
    Public DBServer As String

    Public Sub SplitStr(ByVal connstr As String)
        Dim myconnstr() As String = connstr.Split(";")
        For Each mystr As String In myconnstr
            If mystr.Trim <> "" Then
                ' All text after the first "=" is kept. Keys are trimmed, so
                ' " Server" matches. A matching key without "=" throws here. When a key
                ' repeats, the last one wins.
                Dim pairval() As String = mystr.Split(New Char() {"="c}, 2)
                Dim param As String = UCase(pairval(0).Trim)
                If param = "SERVER" Then
                    DBServer = pairval(1)
                End If
                If param = "DATABASE" Then
                    Database = pairval(1)
                End If
                If param = "USER ID" Then
                    UserID = pairval(1)
                End If
                If param = "PASSWORD" Then
                    Password = pairval(1)
                End If
            End If
        Next
    End Sub
End Class
