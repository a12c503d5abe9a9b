Imports System.Text
Imports System.Web

Namespace Common.BussinessRules
    ''' <summary>
    ''' A printout of the report host (the program under HisConfiguration.ReportsFolder): its report
    ''' code and the values of its where clause, opened in a preview window.
    ''' </summary>
    Public Class MyReport
        Inherits Global.DRAVANIX.BussinessRules.BRInteractionBase

        Private _reportCode As String
        Private ReadOnly _parameters As New List(Of String)

        Public Property ReportCode() As String
            Get
                Return _reportCode
            End Get
            Set(ByVal value As String)
                _reportCode = value
            End Set
        End Property

        ''' <summary>
        ''' Adds the next value of the report's where clause: text goes in single quotes (a quote in
        ''' it doubled), a number as it is.
        ''' </summary>
        Public Sub AddParameters(ByVal value As String, Optional ByVal isNumeric As Boolean = False)
            If isNumeric Then
                _parameters.Add(value)
            Else
                _parameters.Add("'" & value.Replace("'", "''") & "'")
            End If
        End Sub

        ''' <summary>
        ''' The script that opens, in a new window, the preview page of module
        ''' <paramref name="moduleName"/> ("pharmacy", "medicalrecord") on the report host at
        ''' <paramref name="host"/>, with the report code as rpt and the values, comma-separated, as
        ''' par. The pages write it into the response.
        ''' </summary>
        Public Function UrlPrintPreview(ByVal host As String, ByVal moduleName As String) As String
            Dim url As New StringBuilder
            url.Append("http://" & host & HisConfiguration.ReportsFolder.Trim & moduleName & "/PrintPreview.aspx")
            url.Append("?rpt=" & HttpUtility.UrlEncode(_reportCode))
            url.Append("&par=" & HttpUtility.UrlEncode(String.Join(",", _parameters)))
            Return "<script language=javascript>window.open('" & HttpUtility.JavaScriptStringEncode(url.ToString) & "',null,'status=no,resizable=yes,toolbar=no,menubar=no,location=no;')</script>"
        End Function
    End Class
End Namespace
