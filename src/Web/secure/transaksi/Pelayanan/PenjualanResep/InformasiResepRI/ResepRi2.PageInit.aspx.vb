Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.InformasiResepRI
Partial Class ResepRi2
    Inherits PageBase

#Region "Tehnical Method"
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    ''' <summary>
    ''' Handles Init, which runs before view state loads; InitializeComponent has an empty body.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: Method requerido por el Diseñador de Web Forms
        'No se puede modificar con el editor de código.
        InitializeComponent()
    End Sub

#End Region


End Class
End Namespace
