Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports DRAVANIX.Web.SessionLib

Namespace Web
Partial Public Class Main
    Inherits PageBase

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' The start page shows nothing, so neither the first load nor a postback has any setup to do.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Put user code to initialize the page here
        If Not Page.IsPostBack Then
        End If

    End Sub
End Class
End Namespace
