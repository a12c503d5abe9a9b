Namespace Web
Partial Public Class PermintaanPembelian_List

    '''<summary>
    '''SectionHeaderCaption_KodeLokasi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents SectionHeaderCaption_KodeLokasi As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''SectionHeaderCaption_NamaLokasi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents SectionHeaderCaption_NamaLokasi As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''gridPermintaanPembelian control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents gridPermintaanPembelian As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''SectionFooterCaption control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents SectionFooterCaption As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''SectionPanel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents SectionPanel As Global.System.Web.UI.WebControls.Panel
End Class
End Namespace
