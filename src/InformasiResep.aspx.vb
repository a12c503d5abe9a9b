' Shows organization details and two grids of prescriptions dated today, for users allowed on
' module 88001. On first load, Page_Load checks access, fills the header from the datars record,
' stamps the current time and binds both grids. The grids share one query pattern that differs
' only by status code: 0001 feeds gridOnProgressedResep and 0003 feeds gridCompletedResep. Paging
' a grid sets its new page index, then re-queries that grid's list.
Imports System.Data.SqlClient
Imports Telerik.Web
Imports Telerik.Web.UI

Partial Class InformasiResep
    Inherits DRAVANIX.Web.PageBase

    Private MODULE_ID As String = "88001"

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A false result stops the page with an exception before anything is bound, and this check
        ' runs on postbacks too.
        If Not Me(MODULE_ID) Then
            Throw New Exception("ACCESS DENIED<br/>You might not have permission to view this directory or page.<br/>If you believe you should be able to view this directory or page, please contact your System Administrator.")
        End If
        If Not IsPostBack Then
            Dim curDepartmentID As String = String.Empty
            If Not PB_CacheLoggedOnUser Is Nothing Then
                curDepartmentID = LoggedOnUserGroupID
            Else
                curDepartmentID = String.Empty
            End If
            initCompanyInfo()
            ' HH is the 24-hour hour, so 14:05 shows as 14:05.
            lblDateTime.Text = Format(DateTime.Now, "dd-MMM-yyyy HH:mm")
            OnProgressGridDataBinding()
            CompletedGridDataBinding()
        End If
    End Sub

    ''' <summary>
    ''' Binds gridOnProgressedResep with today's prescriptions of status
    ''' code 0001.
    ''' </summary>
    Private Sub OnProgressGridDataBinding()
        Dim pageAdapter As New DRAVANIX.BussinessRules.resepHd

        ' The date is the server's current time, and the empty filter adds no further narrowing.
        pageAdapter.Tglresep = DateTime.Now
        pageAdapter.StatusCode = "0001"
        pageAdapter.Resepfilter = ""
        Dim dt As DataTable = pageAdapter.SelectListResepByKodeStatus
        gridOnProgressedResep.DataSource = dt
        gridOnProgressedResep.DataBind()
    End Sub
    ''' <summary>
    ''' Binds gridCompletedResep the same way as OnProgressGridDataBinding, but with status code
    ''' 0003.
    ''' </summary>
    Private Sub CompletedGridDataBinding()
        Dim pageAdapter As New DRAVANIX.BussinessRules.resepHd

        pageAdapter.Tglresep = DateTime.Now
        pageAdapter.StatusCode = "0003"
        pageAdapter.Resepfilter = ""
        Dim dt As DataTable = pageAdapter.SelectListResepByKodeStatus
        gridCompletedResep.DataSource = dt
        gridCompletedResep.DataBind()
    End Sub

    Private Sub gridCompletedResep_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles gridCompletedResep.PageIndexChanged
        gridCompletedResep.CurrentPageIndex = e.NewPageIndex
        gridCompletedResep.DataBind()
        ' The new page index set above stays in effect while this reload binds fresh rows, so the
        ' grid shows the chosen page.
        CompletedGridDataBinding()
    End Sub

    Private Sub gridOnProgressedResep_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles gridOnProgressedResep.PageIndexChanged
        gridOnProgressedResep.CurrentPageIndex = e.NewPageIndex
        gridOnProgressedResep.DataBind()
        OnProgressGridDataBinding()
    End Sub

    Private Sub initCompanyInfo()

        Dim adapter As New DRAVANIX.Common.BussinessRules.datars
        With adapter
            ' Only when a row comes back do the adapter's fields hold values; otherwise bracketed
            ' placeholders are shown.
            If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                lblCompanyName.Text = .nmrs
                lblCompanyAddress.Text = .almrs1
                ' With phones A and B and fax C, the label reads "Tlp./Fax. A, B/ C".
                lblTlp.Text = "Tlp./Fax. " + .noteleponrs1 + ", " + .noteleponrs2 + "/ " + .nofaxrs
                ' The email and website are joined with no separator between them.
                lblWeb.Text = .email + .website
            Else
                lblCompanyName.Text = "[Company]"
                lblCompanyAddress.Text = "[Address]"
                lblTlp.Text = "[Tlp.]"
                lblWeb.Text = "[website]"
            End If
        End With
        adapter.Dispose()
        adapter = Nothing
    End Sub
End Class
