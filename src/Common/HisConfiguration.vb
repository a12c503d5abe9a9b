Imports System.Configuration
Imports System.Web

Namespace Common
    ''' <summary>
    ''' The program's settings, read from the configuration file (Web.config): the connection string
    ''' named DRAVANIX and the appSettings of the same names as the properties.
    ''' </summary>
    Public NotInheritable Class HisConfiguration
        Private Sub New()
        End Sub

        Private Shared Function Setting(ByVal key As String) As String
            Return ConfigurationManager.AppSettings(key) & ""
        End Function

        Public Shared ReadOnly Property ConnectionString() As String
            Get
                Return ConfigurationManager.ConnectionStrings("DRAVANIX").ConnectionString
            End Get
        End Property

        Public Shared ReadOnly Property AppId() As String
            Get
                Return Setting("AppId")
            End Get
        End Property

        Public Shared ReadOnly Property ReportsFolder() As String
            Get
                Return Setting("ReportsFolder")
            End Get
        End Property

        Public Shared ReadOnly Property SetVar_PPn() As Double
            Get
                Return Val(Setting("SetVar_PPn"))
            End Get
        End Property

        Public Shared ReadOnly Property SetVar_KdJmBayarPerusahaan() As String
            Get
                Return Setting("SetVar_KdJmBayarPerusahaan")
            End Get
        End Property

        Public Shared ReadOnly Property SetVar_kdpmedisFarmasi() As String
            Get
                Return Setting("SetVar_kdpmedisFarmasi")
            End Get
        End Property

        Public Shared ReadOnly Property SetVar_Fontname() As String
            Get
                Return Setting("SetVar_Fontname")
            End Get
        End Property

        Public Shared ReadOnly Property SetVar_FontSize() As String
            Get
                Return Setting("SetVar_FontSize")
            End Get
        End Property

        ''' <summary>
        ''' The folder where DirectPrinting writes the label text of each print job; a relative
        ''' path is taken from the application root.
        ''' </summary>
        Public Shared ReadOnly Property SpoolFolder() As String
            Get
                Dim folder As String = Setting("SpoolFolder")
                If Not IO.Path.IsPathRooted(folder) Then
                    folder = IO.Path.Combine(If(HttpRuntime.AppDomainAppPath, AppDomain.CurrentDomain.BaseDirectory), folder)
                End If
                Return folder
            End Get
        End Property
    End Class
End Namespace
