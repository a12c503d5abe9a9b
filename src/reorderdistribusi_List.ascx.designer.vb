Option Strict On
Option Explicit On


Partial Public Class reorderdistribusi_List

    '''<summary>
    '''grdRODistribusi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents grdRODistribusi As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''SectionPanel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents SectionPanel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''SectionFooterCaption control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents SectionFooterCaption As Global.System.Web.UI.WebControls.Label
End Class
