Namespace Common
    ''' <summary>
    ''' Sends one piece of raw printer text to a printer as a document of its own, through
    ''' DirectPrinting.
    ''' </summary>
    Public Class RawPrinterHelper
        Public Shared Sub SendStringToPrinter(ByVal printerName As String, ByVal text As String)
            Dim printer As New DirectPrinting
            printer.OpenPrinter(printerName)
            printer.StartDocPrinter()
            printer.Send(text)
            printer.EndDocPrinter()
        End Sub
    End Class
End Namespace
