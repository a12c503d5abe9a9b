' Stands in for Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString from the .NET Framework's
' Microsoft.VisualBasic.Compatibility assembly, which Mono does not have.

Namespace Microsoft.VisualBasic.Compatibility.VB6

    ''' <summary>A string that always holds exactly MaxChars characters, like VB6's String * n.</summary>
    Public Class FixedLengthString

        Private ReadOnly m_maxChars As Integer
        Private m_value As String

        Public Sub New(ByVal MaxChars As Integer)
            m_maxChars = MaxChars
            m_value = New String(" "c, MaxChars)
        End Sub

        ''' <summary>Setting pads the text with spaces or cuts it to MaxChars characters.</summary>
        Public Property Value As String
            Get
                Return m_value
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then value = String.Empty
                If value.Length > m_maxChars Then
                    m_value = value.Substring(0, m_maxChars)
                Else
                    m_value = value.PadRight(m_maxChars)
                End If
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return m_value
        End Function

    End Class

End Namespace
