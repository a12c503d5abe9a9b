Option Strict On
Option Explicit On


Namespace Web
Partial Public Class ReOrderPO_Statis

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
    '''gridReorderPO control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents gridReorderPO As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''SectionFooterCaption control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents SectionFooterCaption As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''btnAddNewRow control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnAddNewRow As Global.System.Web.UI.WebControls.LinkButton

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
