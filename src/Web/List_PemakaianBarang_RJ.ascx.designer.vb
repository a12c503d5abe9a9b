Namespace Web
Partial Public Class List_PemakaianBarang_RJ
    Protected WithEvents SectionHeaderCaption_KodePelayanan As Global.System.Web.UI.WebControls.Label
    Protected WithEvents SectionHeaderCaption_NamaPelayanan As Global.System.Web.UI.WebControls.Label
    Protected WithEvents SectionHeaderCaption_IDPakaiOBat As Global.System.Web.UI.WebControls.Label
    Protected WithEvents gridItems As Global.System.Web.UI.WebControls.DataGrid
    Protected WithEvents SectionFooterCaption As Global.System.Web.UI.WebControls.Label
    Protected WithEvents btnAddNewRow As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents btnPostingItem As Global.System.Web.UI.WebControls.Button
End Class
End Namespace
