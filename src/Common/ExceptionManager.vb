Imports System.Diagnostics

Namespace Common
    ''' <summary>
    ''' Publishes an exception that the caller has caught and swallowed: it is written to the trace
    ''' listeners and to the standard error of the host, so the server log shows it.
    ''' </summary>
    Public NotInheritable Class ExceptionManager
        Private Sub New()
        End Sub

        Public Shared Sub Publish(ByVal ex As Exception)
            If ex Is Nothing Then Return
            Dim text As String = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & ex.ToString()
            Trace.WriteLine(text)
            Console.Error.WriteLine(text)
        End Sub
    End Class
End Namespace
