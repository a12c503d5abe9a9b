' User control whose Init only calls the empty designer InitializeComponent, and whose Load
' handler does nothing.
Imports DRAVANIX.BussinessRules

Partial Public Class InformasiPasienRD_incl
    Inherits System.Web.UI.UserControl

#Region " Web Form Designer Generated Code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object
#End Region

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Required by Web Form Designer
        InitializeComponent()
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
