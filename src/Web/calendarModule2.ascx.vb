Imports System.Globalization
Imports System.Web.UI.WebControls

Namespace Web
    ''' <summary>
    ''' A date picker: a text box holding the date as dd-MM-yyyy (CommonFunction.FORMAT_DATE).
    ''' </summary>
    Partial Public Class calendarModule2
        Inherits System.Web.UI.UserControl

        Protected WithEvents txtDate As TextBox

        ''' <summary>
        ''' The date in the box; today when the box is empty or holds no valid date.
        ''' </summary>
        Public Property selectedDate() As Date
            Get
                Dim value As Date
                If Date.TryParseExact(txtDate.Text.Trim, CommonFunction.FORMAT_DATE, CultureInfo.InvariantCulture, DateTimeStyles.None, value) Then
                    Return value
                End If
                Return Date.Today
            End Get
            Set(ByVal value As Date)
                txtDate.Text = value.ToString(CommonFunction.FORMAT_DATE, CultureInfo.InvariantCulture)
            End Set
        End Property

        ''' <summary>
        ''' The date box is also found under the name the pages and CommonFunction give it,
        ''' txtPopUpCal (e.g. calTglLahir.FindControl("txtPopUpCal")).
        ''' </summary>
        Public Overrides Function FindControl(ByVal id As String) As System.Web.UI.Control
            If id = "txtPopUpCal" Then Return txtDate
            Return MyBase.FindControl(id)
        End Function
    End Class
End Namespace
