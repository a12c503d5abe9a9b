' Stands in for the eWorld.UI assembly (eWorld UI controls), which no registry serves. The real
' MaskedTextBox applies its mask in the browser; here the mask is kept and the control is a plain
' text box.
Imports System.Web.UI.WebControls

Namespace eWorld.UI

    Public Class MaskedTextBox
        Inherits TextBox

        ''' <summary>The input mask, e.g. "99:99".</summary>
        Public Property Mask As String
            Get
                Return CStr(ViewState("Mask"))
            End Get
            Set(ByVal value As String)
                ViewState("Mask") = value
            End Set
        End Property

    End Class

End Namespace
