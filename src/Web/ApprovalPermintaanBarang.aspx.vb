' Lists the material requests of the unit picked in ddlBagian so they can be approved or
' cancelled. The user ticks a cancel or an approve box on each row. Processing collects the ticked
' rows into a temporary table, sends it to
' PermintaanBarangDT.UpdateStatusPermintaan_ApprovalDeactive under the logged-on user, then
' reloads the grid. UpdateViewGrid caches the grid's DataView in Session("DictatedDV"), and
' sorting rebinds from that cache, so UpdateViewGrid must have run before any sort. Clicking a
' request number opens InfoKeteranganPermintaan in a popup window.
Imports System.Data.SqlTypes
Imports System.Web.UI.WebControls
Imports DRAVANIX.BussinessRules
Imports DRAVANIX.Common

Namespace Web
Partial Public Class ApprovalPermintaanBarang
    Inherits PageBase

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Serves both as the key for the access check in Page_Load and as the toolbar's menu id.
    ''' </summary>
    Private MODULE_ID As String = "83013"

#End Region

#Region "Page_Init and Page_Load"
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        ' CODEGEN: This method call is required by the Web Form Designer
        ' Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Put user code to initialize the page here
        ' cek apakah dia berhak di menu tersebut (aktif, view, add, update, delete) 
        If Not CBool(Me(MODULE_ID)) Then
            ' A false right for MODULE_ID ends the request here, postbacks included, before the
            ' unit list or grid are filled.
            Throw New Exception("ACCESS DENIED<br/>You might not have permission to view this directory or page.<br/>If you believe you should be able to view this directory or page, please contact your System Administrator.")
        End If

        ' The toolbar, the unit list and the grid are filled only on the first request; postbacks
        ' reuse the state the controls already hold.
        If IsPostBack Then Exit Sub
        '=============================

        CSSToolbar.UserGroupID = LoggedOnUserGroupID.Trim
        CSSToolbar.MenuID = MODULE_ID.Trim
        Call setToolbarVisibleButton()

        ' UpdateViewGrid reads ddlBagian.SelectedItem, so the unit list has to be filled before
        ' the grid is first loaded.
        CommonFunction.SetDropDownLisToStdDataOrderByNmKdUser(ddlBagian, "UNITRS", True)

        lblTgl.Text = DateTime.Now.ToString("dd-MM-yyyy")

        Call CommonFunction.ShowPanel(pnlGrid, True)
        Call CommonFunction.ShowPanel(pnlMessage, False)

        ' The click returns the result of the client script konfirmasi, so a false result cancels
        ' the postback and btnProses_Click never runs.
        btnProses.Attributes.Add("onclick", "return konfirmasi()")

        '=============================
        Call UpdateViewGrid()
        Me.DataBind()
    End Sub

    ''' <summary>
    ''' Re-queries for the newly selected unit and replaces the cached view with an unsorted one,
    ''' while SortExp and SortDir stay in Session.
    ''' </summary>
    Private Sub ddlBagian_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlBagian.SelectedIndexChanged
        Call UpdateViewGrid()
    End Sub

    Private Sub btnProses_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnProses.Click
        Call ProsesDataGrid()
    End Sub

    ''' <summary>
    ''' Returns from the message panel to the grid view and reloads the data.
    ''' </summary>
    Private Sub btnDone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDone.Click
        Call CommonFunction.ShowPanel(pnlGrid, True)
        Call CommonFunction.ShowPanel(pnlMessage, False)

        CSSToolbar.Visible = True
        gridPermintaan.Visible = True

        Call UpdateViewGrid()
        Me.DataBind()
    End Sub
#End Region

#Region "Grid View"

    Public Sub UpdateViewGrid()
        Dim dtPermintaan As DataTable
        Dim SetV As New SetVar
        Dim oPermintaanDT As New PermintaanBarangDT

        ' ===================================================================================================================
        ' Ditujukan Untuk Approval Permintaan 
        ' Filterannya Adalah:
        '                   Kode Pemakai
        '---------------------------------------------------------------------------------------------------------------------

        With oPermintaanDT
            ' SelectedItem is Nothing when the list is empty, so this line needs at least one unit
            ' in ddlBagian.
            .KdPemakai = New SqlString(ddlBagian.SelectedItem.Value.Trim)
            dtPermintaan = .SelectForKontrolPerBagian_ForApproval
            .Dispose()
        End With
        oPermintaanDT = Nothing

        gridPermintaan.DataSource = dtPermintaan.DefaultView
        gridPermintaan.DataBind()

        ' Cached so gridPermintaan_SortCommand can re-sort without querying again.
        Session("DictatedDV") = dtPermintaan.DefaultView

    End Sub

    ''' <summary>
    ''' Handles the request-number link: a non-empty number is written out as a script that opens
    ''' the info page with that number as the nominta query string, and an empty number does
    ''' nothing.
    ''' </summary>
    Private Sub gridPermintaan_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles gridPermintaan.ItemCommand
        Dim lblNoMinta As System.Web.UI.WebControls.LinkButton
        Dim isiQueryString As String()

        Select Case e.CommandName
            Case "__InfoKeterangan"
                lblNoMinta = CType(e.Item.FindControl("_lblNoMinta"), System.Web.UI.WebControls.LinkButton)
                If lblNoMinta.Text.Trim.Length > 0 Then
                    Response.Write("<script language=javascript>window.open('" + _
                                               PageBase.UrlBase + _
                                               "/InfoKeteranganPermintaan.aspx?" + _
                                               "nominta=" + lblNoMinta.Text.Trim + _
                                               "',null,'status=no,resizable=yes,toolbar=no,menubar=no,location=no;')</script>")
                End If
        End Select
    End Sub

    Private Sub ProsesDataGrid()
        Dim item As DataGridItem
        Dim sb As New System.Text.StringBuilder
        Dim i As Integer = 0
        Dim dt As DataTable
        Dim set_v As New SetVar

        dt = createTmpTable()

        ' Only rows with at least one ticked box go into the table; nothing is stored for the
        ' others.
        For Each item In gridPermintaan.Items
            Dim chkBatal As CheckBox = DirectCast(item.FindControl("_chkBatal"), CheckBox)
            Dim chkApproval As CheckBox = DirectCast(item.FindControl("_chkApproval"), CheckBox)
            Dim lblNoMinta As LinkButton = DirectCast(item.FindControl("_lblNoMinta"), LinkButton)
            Dim lblCounter As Label = DirectCast(item.FindControl("_lblCounter"), Label)

            'Masukkin Data Ke Data Table untuk Passing UpdateStatusPermintaan_ApprovalDeactive
            If chkBatal.Checked Or chkApproval.Checked Then
                i += 1

                Dim dr As DataRow
                dr = dt.NewRow
                dr("nominta") = lblNoMinta.Text
                dr("counter") = lblCounter.Text
                ' Cancel wins over approve: a row with both boxes ticked is stored with batal True
                ' and approval False.
                If chkBatal.Checked Then
                    dr("batal") = chkBatal.Checked
                    dr("approval") = False
                Else
                    dr("batal") = False
                    dr("approval") = chkApproval.Checked
                End If
                dt.Rows.Add(dr)
            End If
        Next

        ' With no rows ticked the request stops here and no update is sent.
        If dt.Rows.Count = 0 Then Throw New Exception("Anda Belum memilih Item !")

        Dim oPermintaanDT As New PermintaanBarangDT
        With oPermintaanDT
            .User = New SqlString(LoggedOnUserID)
        End With
        ' All ticked rows go in one call, with User set beforehand to the logged-on user.
        oPermintaanDT.UpdateStatusPermintaan_ApprovalDeactive(dt)
        oPermintaanDT.Dispose()
        oPermintaanDT = Nothing

        ' Reloads the grid so the rows show their new status.
        Call UpdateViewGrid()
    End Sub

    ''' <summary>
    ''' Builds an empty table with the four columns ProsesDataGrid fills per ticked row: nominta and
    ''' counter as strings, batal and approval as booleans.
    ''' </summary>
    Private Function createTmpTable() As DataTable
        Dim dt As New DataTable
        With dt
            .Columns.Add("nominta", System.Type.GetType("System.String"))
            .Columns.Add("counter", System.Type.GetType("System.String"))
            .Columns.Add("batal", System.Type.GetType("System.Boolean"))
            .Columns.Add("approval", System.Type.GetType("System.Boolean"))
        End With
        Return dt
    End Function

    ''' <summary>
    ''' Hides toolbar buttons this page does not handle; any other button keeps the visibility the
    ''' toolbar gives it.
    ''' </summary>
    Private Sub setToolbarVisibleButton()
        With CSSToolbar
            .VisibleButton(CSSToolbarItem.tidVoid) = False
            .VisibleButton(CSSToolbarItem.tidPrint) = False

            .VisibleButton(CSSToolbarItem.tidDelete) = False
            .VisibleButton(CSSToolbarItem.tidNext) = False
            .VisibleButton(CSSToolbarItem.tidPrevious) = False

            .VisibleButton(CSSToolbarItem.tidApprove) = False
        End With
    End Sub

    ''' <summary>
    ''' Only tidNew is acted on: it shows the grid panel again and reloads the data.
    ''' </summary>
    Private Sub mdlToolbar_commandBarClick(ByVal sender As Object, _
                           ByVal e As CSSToolbarItem) Handles CSSToolbar.CSSToolbarItemClick
        Select Case e
            Case CSSToolbarItem.tidNew
                Call CommonFunction.ShowPanel(pnlGrid, True)
                Call CommonFunction.ShowPanel(pnlMessage, False)

                Call UpdateViewGrid()
                Me.DataBind()
        End Select

    End Sub

    ''' <summary>
    ''' Clicking a new column sorts it ascending, and clicking the same column again flips the
    ''' direction. For example, the first click on a column gives "asc", the second "desc" and the
    ''' third "asc". On a first sort the Session values are Nothing, CStr gives an empty string, and
    ''' the sort is ascending.
    ''' </summary>
    Private Sub gridPermintaan_SortCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridPermintaan.SortCommand
        Dim sortExp As String = CStr(Session("SortExp"))
        Dim sortDir As String = CStr(Session("SortDir"))

        If sortExp <> e.SortExpression Then
            sortExp = e.SortExpression
            sortDir = "asc"
        Else
            If sortDir = "asc" Then
                sortDir = "desc"
            Else
                sortDir = "asc"
            End If
        End If
        Session("SortExp") = sortExp
        Session("SortDir") = sortDir

        Call BindDataGrid(sortExp & " " & sortDir)
    End Sub

    Private Sub BindDataGrid(ByVal sortExpression As String)
        ' Uses the view cached by UpdateViewGrid, so the sorted order covers the rows of the last
        ' unit query.
        Dim dv As DataView = CType(Session("DictatedDV"), DataView)

        If sortExpression.Length > 0 Then
            ' The Sort value is stored on the cached view itself, so later sorts start from this
            ' view.
            dv.Sort = sortExpression
            Session("DictatedDV") = dv
        End If

        gridPermintaan.DataSource = dv
        gridPermintaan.DataBind()


    End Sub
#End Region

End Class
End Namespace
