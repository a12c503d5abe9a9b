Namespace Web.utilities.Rekalkulasi
Partial Public Class InfoResep

    '''<summary>
    '''txtNoResep control.
    '''</summary>
    Protected WithEvents txtNoResep As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''gridResep control.
    '''</summary>
    Protected WithEvents gridResep As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''lblTotal control.
    '''</summary>
    Protected WithEvents lblTotal As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblNama control.
    '''</summary>
    Protected WithEvents lblNama As Global.System.Web.UI.WebControls.Label
End Class
End Namespace
