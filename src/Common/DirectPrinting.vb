' Stands in for the printer device that label and receipt printing sends raw text to (the raw-data
' path of the Windows print spooler, which Mono does not have): each document sent to a printer is
' appended, byte for byte, to the file named after that printer in HisConfiguration.SpoolFolder.
Imports System.IO
Imports System.Text

Namespace Common
    ''' <summary>
    ''' A raw print job: OpenPrinter names the printer, StartDocPrinter starts a document, Send adds
    ''' printer text (control codes included) and EndDocPrinter hands the document over.
    ''' </summary>
    Public Class DirectPrinting
        Private _printerName As String
        Private _document As StringBuilder

        Public Sub OpenPrinter(ByVal printerName As String)
            _printerName = printerName
        End Sub

        Public Sub StartDocPrinter()
            _document = New StringBuilder
        End Sub

        Public Sub Send(ByVal text As String)
            _document.Append(text)
        End Sub

        ''' <summary>
        ''' Appends the document to the printer's file in the spool folder, one byte per character
        ''' (Latin-1), so control codes such as ESC reach it unchanged. Characters that a file name
        ''' cannot hold (e.g. the backslashes of \\server\printer) become "_".
        ''' </summary>
        Public Sub EndDocPrinter()
            Dim fileName As String = _printerName.Trim
            For Each c As Char In Path.GetInvalidFileNameChars()
                fileName = fileName.Replace(c, "_"c)
            Next
            Directory.CreateDirectory(HisConfiguration.SpoolFolder)
            File.AppendAllText(Path.Combine(HisConfiguration.SpoolFolder, fileName), _document.ToString, Encoding.GetEncoding(28591))
            _document = Nothing
        End Sub
    End Class
End Namespace
