' Lists prescriptions for the date in calTglResep in three grids and lets staff stamp each one's
' next step. Each grid is bound by the same query on resepHd, filtered by the date, the
' ddlAsalPasien value and a status code: "0001" for the approved grid, "0002" for the in-progress
' grid and "0003" for the completed grid. A row command in any grid reads the row's number and app
' id, calls the matching update on one of four header classes, and then rebinds all three grids so
' they show the new state.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports DRAVANIX.BussinessRules
Imports DRAVANIX.Common

Public Class StatusResep
	Inherits DRAVANIX.Web.PageBase
	Private MODULE_ID As String = "84009"

	''' <summary>
	''' Write access is required both to open the page and to post it back. Anyone else gets an
	''' exception and no grids are bound.
	''' </summary>
	Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
		' Only users with write access to this module may open the page or post it back; anyone
		' else gets an exception.
		If Not AllowEdit(MODULE_ID) Then
			Throw New Exception("ACCESS DENIED<br/>You might not have permission to view this directory or page.<br/>If you believe you should be able to view this directory or page, please contact your System Administrator.")
		End If
		If Not IsPostBack Then

            Dim userGroupID As String = String.Empty
            If Me.PB_CacheLoggedOnUser IsNot Nothing Then
                userGroupID = LoggedOnUserGroupID
            Else
                userGroupID = String.Empty
            End If

            ' Defaulting to today means the first load shows today's prescriptions. A different
            ' date takes effect only on the next rebind, such as a refresh or a dropdown change.
            calTglResep.selectedDate = DateTime.Now.Date

            ApprovedGridDataBinding()
			OnProgressGridDataBinding()
			CompletedGridDataBinding()
		End If
	End Sub

	''' <summary>
	''' The three binding methods differ only in the status code they pass and the grid they fill. A
	''' change to the query inputs must be made in all three.
	''' </summary>
	Private Sub ApprovedGridDataBinding()

		Dim listResep As DataTable
        Dim hdObj As New resepHd()
        hdObj.Tglresep = calTglResep.selectedDate
        hdObj.StatusCode = "0001"
        hdObj.Resepfilter = ddlAsalPasien.SelectedValue
        listResep = hdObj.SelectListResepByKodeStatus()

        gridApprovedResep.DataSource = listResep
        gridApprovedResep.DataBind()
    End Sub

    Private Sub OnProgressGridDataBinding()
        Dim listResep As DataTable
        Dim hdObj As New resepHd()
        hdObj.Tglresep = calTglResep.selectedDate
        hdObj.StatusCode = "0002"
        hdObj.Resepfilter = ddlAsalPasien.SelectedValue
        listResep = hdObj.SelectListResepByKodeStatus()

        gridOnProgressedResep.DataSource = listResep
        gridOnProgressedResep.DataBind()
    End Sub

    Private Sub CompletedGridDataBinding()
        Dim listResep As DataTable
        Dim hdObj As New resepHd()
        hdObj.Tglresep = calTglResep.selectedDate
        hdObj.StatusCode = "0003"
        hdObj.Resepfilter = ddlAsalPasien.SelectedValue
        listResep = hdObj.SelectListResepByKodeStatus()

        gridCompletedResep.DataSource = listResep
        gridCompletedResep.DataBind()
    End Sub

    ''' <summary>
    ''' This handler ignores its arguments, which is why the row-command handlers can call it with
    ''' Nothing to reload every grid.
    ''' </summary>
    Private Sub lbtnRefreshResep_Click(sender As Object, e As EventArgs) Handles lbtnRefreshResep.Click
        ApprovedGridDataBinding()
        OnProgressGridDataBinding()
        CompletedGridDataBinding()
    End Sub

    ''' <summary>
    ''' Rows in the approved grid are stamped with a process time. Each row's app id ("FM", "RJ",
    ''' "RI" or "RD") chooses which header class and update method run. An app id outside these four
    ''' matches no case, so nothing is updated, but the grids are still refreshed.
    ''' </summary>
    Private Sub gridApprovedResep_ItemCommand(source As Object, e As DataGridCommandEventArgs) Handles gridApprovedResep.ItemCommand
        If e.CommandName = "_Process" Then
            Dim noResep As String = CType(e.Item.FindControl("_lblNoRsp"), Label).Text
            Dim APPID As String = CType(e.Item.FindControl("_lblAppID"), Label).Text
            Select Case APPID
                Case "FM"
                    Dim objfmHd As New resepBebasHd()
                    objfmHd.Noresep = noResep
                    objfmHd.UpdateProcessDateTime()
                Case "RJ"
                    Dim objrjHd As New resepHd()
                    objrjHd.Noresep = noResep
                    objrjHd.UpdateProcessDateTimeRJ()
                Case "RI"
                    Dim objriHd As New ResepRiHd()
                    objriHd.Noresep = noResep
                    objriHd.UpdateProcessDateTimeRI()
                Case "RD"
                    Dim objrdHd As New RawatDarurat.resepHd()
                    objrdHd.Noresep = noResep
                    objrdHd.UpdateProcessDateTimeRD()
            End Select
        End If
        ' This runs for every command on the grid, not only "_Process", so any row command reloads
        ' all three grids.
        lbtnRefreshResep_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' CurrentPageIndex is set before the reload so that rebinding the data shows the page that was
    ''' requested.
    ''' </summary>
    Private Sub gridApprovedResep_PageIndexChanged(source As Object, e As DataGridPageChangedEventArgs) Handles gridApprovedResep.PageIndexChanged
        gridApprovedResep.CurrentPageIndex = e.NewPageIndex
        gridApprovedResep.DataBind()
        ApprovedGridDataBinding()
    End Sub

    ''' <summary>
    ''' Rows in the completed grid are stamped with a taken time. The dispatch on app id works the
    ''' same way as the process command.
    ''' </summary>
    Private Sub gridCompletedResep_ItemCommand(source As Object, e As DataGridCommandEventArgs) Handles gridCompletedResep.ItemCommand
        If e.CommandName = "_Taken" Then
            Dim noResep As String = CType(e.Item.FindControl("_lblNoRsp"), Label).Text
            Dim APPID As String = CType(e.Item.FindControl("_lblAppID"), Label).Text
            Select Case APPID
                Case "FM"
                    Dim objFMHd As New resepBebasHd()
                    objFMHd.Noresep = noResep
                    objFMHd.UpdateTakenDateTime()
                Case "RJ"
                    Dim objRjHd As New resepHd()
                    objRjHd.Noresep = noResep
                    objRjHd.UpdateTakenDateTimeRJ()
                Case "RI"
                    Dim objRiHd As New ResepRiHd()
                    objRiHd.Noresep = noResep
                    objRiHd.UpdateTakenDateTimeRI()
                Case "RD"
                    Dim objRdHd As New RawatDarurat.resepHd()
                    objRdHd.Noresep = noResep
                    objRdHd.UpdateTakenDateTimeRD()
            End Select
        End If
        lbtnRefreshResep_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Rows in the in-progress grid are stamped with a completed time. The dispatch on app id works
    ''' the same way as the other two grids.
    ''' </summary>
    Private Sub gridOnProgressedResep_ItemCommand(source As Object, e As DataGridCommandEventArgs) Handles gridOnProgressedResep.ItemCommand
        If e.CommandName = "_Done" Then
            Dim noResep As String = CType(e.Item.FindControl("_lblNoRsp"), Label).Text
            Dim APPID As String = CType(e.Item.FindControl("_lblAppID"), Label).Text
            Select Case APPID
                Case "FM"
                    Dim objfmHd As New resepBebasHd()
                    objfmHd.Noresep = noResep
                    objfmHd.UpdateCompletedDateTime()
                Case "RJ"
                    Dim objrjHd As New resepHd()
                    objrjHd.Noresep = noResep
                    objrjHd.UpdateCompletedDateTimeRJ()
                Case "RI"
                    Dim objriHd As New ResepRiHd()
                    objriHd.Noresep = noResep
                    objriHd.UpdateCompletedDateTimeRI()
                Case "RD"
                    Dim objrdHd As New RawatDarurat.resepHd()
                    objrdHd.Noresep = noResep
                    objrdHd.UpdateCompletedDateTimeRD()
            End Select
        End If
        lbtnRefreshResep_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Paging here rebinds only this grid. The other two grids keep their current contents.
    ''' </summary>
    Private Sub gridOnProgressedResep_PageIndexChanged(source As Object, e As DataGridPageChangedEventArgs) Handles gridOnProgressedResep.PageIndexChanged
        gridOnProgressedResep.CurrentPageIndex = e.NewPageIndex
        gridOnProgressedResep.DataBind()
        OnProgressGridDataBinding()
    End Sub

    ''' <summary>
    ''' All three queries filter on this dropdown, so any change to it reloads every grid.
    ''' </summary>
    Private Sub ddlAsalPasien_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ddlAsalPasien.SelectedIndexChanged
        ApprovedGridDataBinding()
        OnProgressGridDataBinding()
        CompletedGridDataBinding()
    End Sub
End Class
