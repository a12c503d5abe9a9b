' Part of the byrBebas2 page; calls an empty initialization routine during Init.
Namespace Web
Partial Class byrBebas2
    Inherits PageBase

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        InitializeComponent()
    End Sub
End Class
End Namespace
