Option Strict On
Option Explicit On


Partial Public Class StatusResep

    '''<summary>
    '''frmStatRsp control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frmStatRsp As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''RadMenu control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents RadMenu As Global.Telerik.Web.UI.RadMenu

    '''<summary>
    '''panelgridRinci control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents panelgridRinci As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''calTglResep control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents calTglResep As Global.DRAVANIX.Web.calendarModule2

    '''<summary>
    '''ddlAsalPasien control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlAsalPasien As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''lbtnRefreshResep control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnRefreshResep As Global.System.Web.UI.WebControls.LinkButton

	'''<summary>
	'''gridApprovedResep control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents gridApprovedResep As Global.System.Web.UI.WebControls.DataGrid

	'''<summary>
	'''gridOnProgressedResep control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents gridOnProgressedResep As Global.System.Web.UI.WebControls.DataGrid

	'''<summary>
	'''gridCompletedResep control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents gridCompletedResep As Global.System.Web.UI.WebControls.DataGrid
End Class
