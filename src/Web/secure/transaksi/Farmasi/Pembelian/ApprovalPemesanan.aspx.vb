' Lists order lines from penerimaanDT, either for every supplier or for one supplier code, and
' lets the user tick lines and edit price, quantity and two discounts before saving them through
' pesananHD. Listing comes from the toolbar New button or the preview button. The loaded DataView
' is cached in Session("DictatedDV"), so sorting re-sorts that cached view, and the current sort
' column and direction are kept in Session("SortExp") and Session("SortDir"). Save copies the
' ticked grid rows into a table, stores them, builds a per-order confirmation summary in a second
' panel and reloads the list. Each confirmation row can request one of two report previews.
Option Strict On
Option Explicit On

Imports DRAVANIX.Common
Imports DRAVANIX.Common.BussinessRules
Imports DRAVANIX.BussinessRules
Imports System.Web.UI.WebControls
Imports System.Text
Imports System.IO
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Drawing
Imports Telerik.Web.UI

Namespace Web.secure.transaksi.Farmasi.Pembelian

Partial Public Class ApprovalPemesanan : Inherits PageBase

    ''' <summary>
    ''' Used both as the permission key checked in Page_Load and as the toolbar menu id.
    ''' </summary>
    Private MODULE_ID As String = "82203"

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

#End Region

#Region "Default page property handle"

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        '
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        '
        InitializeComponent()
        '

    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The permission check runs on every request, postbacks included. Setup runs only on
        ' first load; postbacks rely on state carried from that load.
        If Not Me(MODULE_ID) Then
            Throw New Exception("ACCESS DENIED<br/>You might not have permission to view this directory or page.<br/>If you believe you should be able to view this directory or page, please contact your System Administrator.")
        End If

        If IsPostBack Then Return

        ' The group and menu are assigned before setToolbarVisibleButton hides buttons on the same
        ' toolbar.
        Me.CSSToolbar.UserGroupID = Me.LoggedOnUserGroupID
        Me.CSSToolbar.MenuID = Me.MODULE_ID.Trim
        setToolbarVisibleButton()

        ' The read-only supplier box matches chkALL starting checked. chkALL_CheckedChanged
        ' switches both settings together afterwards.
        txtKodeSupplier.ReadOnly = True
        chkALL.Checked = True

        Me.DataBind()

    End Sub

#End Region

#Region "Toolbar"

    ''' <summary>
    ''' New and Save, the only commands mdlToolbar_commandBarClick handles, are not among the
    ''' buttons hidden here.
    ''' </summary>
    Private Sub setToolbarVisibleButton()
        With Me.CSSToolbar
            .VisibleButton(CSSToolbarItem.tidVoid) = False
            .VisibleButton(CSSToolbarItem.tidDelete) = False
            .VisibleButton(CSSToolbarItem.tidNext) = False
            .VisibleButton(CSSToolbarItem.tidPrint) = False
            .VisibleButton(CSSToolbarItem.tidPrevious) = False
            .VisibleButton(CSSToolbarItem.tidApprove) = False
        End With
    End Sub

    ''' <summary>
    ''' New reloads the list. Save swaps to the confirmation panel only after UpdateSP returns. When
    ''' no row is ticked, UpdateSP throws before the panel calls, so the list stays visible.
    ''' </summary>
    Private Sub mdlToolbar_commandBarClick(ByVal sender As Object, ByVal e As CSSToolbarItem) Handles CSSToolbar.CSSToolbarItemClick
        Select Case e
            Case CSSToolbarItem.tidNew
                UpdateViewgridMaintSP()
            Case CSSToolbarItem.tidSave
                UpdateSP()
                CommonFunction.ShowPanel(Me.pnlApprovalList, False)
                CommonFunction.ShowPanel(Me.pnlApprovalConfirmation, True)
        End Select

    End Sub

#End Region

#Region "Menampilkan Approval"

    ''' <summary>
    ''' Only Item and AlternatingItem rows carry the _chkPesan checkbox. Header and footer rows are
    ''' skipped because FindControl would find nothing there.
    ''' </summary>
    Private Sub gridMaintSP_ItemCreated(ByVal sender As Object, ByVal e As DataGridItemEventArgs) Handles gridMaintSP.ItemCreated
        Dim _chkPesan As CheckBox

        If (e.Item.ItemType = ListItemType.Item) Or (e.Item.ItemType = ListItemType.AlternatingItem) Then

            _chkPesan = CType(e.Item.FindControl("_chkPesan"), CheckBox)
            _chkPesan.Attributes.Add("OnClick", "javascript:colorRow(this);")

        End If
    End Sub

#End Region

#Region "Approvals Sales Pemesanan"

    ''' <summary>
    ''' ByRef lets the caller's variable receive the new table. The columns are the ones UpdateSP
    ''' fills and UpdateGridApprovalConfirmation reads. Assigning text that cannot convert to a
    ''' Decimal column throws at that assignment.
    ''' </summary>
    Private Sub createTmpTable(ByRef tbl As DataTable)
        tbl = New DataTable
        With tbl
            .Columns.Add("nopesan", Type.GetType("System.String"))
            .Columns.Add("counter", Type.GetType("System.String"))
            .Columns.Add("kdbarang", Type.GetType("System.String"))
            .Columns.Add("hargaawal", Type.GetType("System.Decimal"))
            .Columns.Add("qtyawal", Type.GetType("System.Decimal"))
            .Columns.Add("diskonpc1awal", Type.GetType("System.Decimal"))
            .Columns.Add("diskonpc2awal", Type.GetType("System.Decimal"))
            .Columns.Add("tglpesan", Type.GetType("System.String"))
            .Columns.Add("nmsupplier", Type.GetType("System.String"))
        End With
    End Sub

    ''' <summary>
    ''' When chkALL is checked, the supplier box is ignored. Otherwise its text is sent as the
    ''' supplier code.
    ''' </summary>
    Private Sub UpdateViewgridMaintSP()
        Dim tblApprove As DataTable
        Dim oApprovalPemesanan As New penerimaanDT

        If chkALL.Checked = True Then
            tblApprove = oApprovalPemesanan.ApprovalPemesanan
        Else
            oApprovalPemesanan.KdSupplier = New SqlTypes.SqlString(txtKodeSupplier.Text)
            tblApprove = oApprovalPemesanan.ApprovalPemesananBySupplier

        End If


        ' The unsorted DefaultView is bound and cached, so a reload drops any earlier sort.
        ' Session("SortExp") and Session("SortDir") keep their old values, so the next click on
        ' the same column still toggles from the old direction.
        gridMaintSP.DataSource = tblApprove.DefaultView
        gridMaintSP.DataBind()

        ' cache data
        Session("DictatedDV") = tblApprove.DefaultView
    End Sub

    ''' <summary>
    ''' Builds the approval table from the posted grid controls rather than from the cached view, so
    ''' edited text box values are what gets saved.
    ''' </summary>
    Private Sub UpdateSP()
        Dim yCounter As Integer = 0
        Dim _strBuilder As New StringBuilder
        Dim tblApprove As DataTable

        createTmpTable(tblApprove)

        With gridMaintSP
            Dim row As DataGridItem
            For Each row In gridMaintSP.Items

                '-- find control declaration --
                Dim _chkPesan As CheckBox = CType(row.FindControl("_chkPesan"), CheckBox)
                Dim _lblCounter As Label = CType(row.FindControl("_lblCounter"), Label)
                Dim _lblNoPesan As Label = CType(row.FindControl("_lblNoPesan"), Label)
                Dim _lblKdBarang As Label = CType(row.FindControl("_lblKdBarang"), Label)
                ' Quantity, both discounts and price come from editable text boxes, while order
                ' number, counter, item code, date and supplier come from labels.
                Dim _lblQtyPesan As TextBox = CType(row.FindControl("_lblQtyTerima"), TextBox)
                Dim _lblDiskon1 As TextBox = CType(row.FindControl("_lblDiskonTerima1"), TextBox)
                Dim _lblDiskon2 As TextBox = CType(row.FindControl("_lblDiskonTerima2"), TextBox)
                Dim _lblHargaBeli As TextBox = CType(row.FindControl("_lblHargaTerima"), TextBox)
                Dim _lblTanggal As Label = CType(row.FindControl("_lblTanggal"), Label)
                Dim _lblSupplier As Label = CType(row.FindControl("_lblKdSupplier"), Label)

                ' Only ticked rows are copied. yCounter counts them so the empty case can be
                ' refused.
                If _chkPesan.Checked = True Then
                    yCounter += 1
                    Dim row1 As DataRow = tblApprove.NewRow()
                    row1("nopesan") = Trim(_lblNoPesan.Text)
                    row1("counter") = Trim(_lblCounter.Text)
                    row1("kdbarang") = Trim(_lblKdBarang.Text)
                    row1("hargaawal") = Trim(_lblHargaBeli.Text)
                    row1("qtyawal") = Trim(_lblQtyPesan.Text)
                    row1("diskonpc1awal") = Trim(_lblDiskon1.Text)
                    row1("diskonpc2awal") = Trim(_lblDiskon2.Text)
                    row1("tglpesan") = Trim(_lblTanggal.Text)
                    row1("nmsupplier") = Trim(_lblSupplier.Text)

                    tblApprove.Rows.Add(row1)
                End If

            Next

            ' With nothing ticked, the exception stops the save, and no confirmation or reload
            ' happens.
            If yCounter = 0 Then
                Throw New Exception("Maaf, Anda belum memilih Penerimaan yang akan dikonfirmasikan !")
            Else
                '-- simpan data --
                Dim IDC As New pesananHD
                ' All ticked rows go to the store in a single call.
                IDC.UpdateApprovalPemesanan(tblApprove)
                IDC.Dispose()
                IDC = Nothing
            End If
        End With

        ' display confirmation approve
        UpdateGridApprovalConfirmation(tblApprove)

        ' Runs after the confirmation is built, so the list is reloaded from the data source with
        ' the current supplier filter.
        UpdateViewgridMaintSP()
    End Sub

    ''' <summary>
    ''' A new column starts ascending, and a repeat click flips the direction. Example: clicking
    ''' "kdbarang" gives "kdbarang asc", clicking it again gives "kdbarang desc", and clicking
    ''' another column returns to "asc". On the first sort the session values are Nothing, which VB
    ''' compares as an empty string.
    ''' </summary>
    Private Sub gridMaintSP_SortCommand(ByVal source As Object, ByVal e As DataGridSortCommandEventArgs) Handles gridMaintSP.SortCommand

        Dim sortExpression As String = CType(Session("SortExp"), String)
        Dim sortDirection As String = CType(Session("SortDir"), String)

        If (sortExpression <> e.SortExpression) Then
            sortExpression = e.SortExpression
            sortDirection = "asc"
        Else
            If (sortDirection = "asc") Then
                sortDirection = "desc"
            Else
                sortDirection = "asc"
            End If
        End If

        Session("SortExp") = sortExpression
        Session("SortDir") = sortDirection

        BindDataGrid(sortExpression + " " + sortDirection)
    End Sub

    ''' <summary>
    ''' Relies on Session("DictatedDV") having been set by UpdateViewgridMaintSP. An empty
    ''' expression rebinds the cached view with its existing sort.
    ''' </summary>
    Private Sub BindDataGrid(ByVal sortExpression As String)

        ' sort the data
        Dim dv As DataView = CType(Session("DictatedDV"), DataView)

        If sortExpression.Length > 0 Then
            dv.Sort = sortExpression

            ' update cache data
            Session("DictatedDV") = dv
        End If

        ' bind to datagrid
        gridMaintSP.DataSource = dv
        gridMaintSP.DataBind()

    End Sub

    Private Sub btnPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPreview.Click
        UpdateViewgridMaintSP()
    End Sub

#End Region

#Region "Methods Event"

    ''' <summary>
    ''' Checked disables the supplier lookup by removing the link's click script. Unchecked enables
    ''' typing and attaches the lookup dialog and key hook, both addressed by the box's ClientID.
    ''' </summary>
    Private Sub chkALL_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkALL.CheckedChanged
        If chkALL.Checked = True Then
            lbtnKodeSupplier.Attributes.Remove("OnClick")
            txtKodeSupplier.ReadOnly = True
        Else
            txtKodeSupplier.ReadOnly = False
            lbtnKodeSupplier.Attributes.Add("OnClick", "ShowDialogSupplierSome('" & txtKodeSupplier.ClientID & "');")
            txtKodeSupplier.Attributes.Add("OnKeyDown", "HookKeyCode(urlbsuppliersome,document.getElementById('" & txtKodeSupplier.ClientID & "').value,'" & txtKodeSupplier.ClientID & "','Kode');")
        End If
    End Sub

    Private Sub txtKodeSupplier_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKodeSupplier.TextChanged
        OpenSupplier(txtKodeSupplier.Text.Trim)
    End Sub

    ''' <summary>
    ''' Reads the current record for the trimmed code. The name box is filled only when at least one
    ''' row is found, and it is left unchanged otherwise.
    ''' </summary>
    Private Function OpenSupplier(ByVal kdsupplier As String) As String
        Dim oSupplier As New supplier
        With oSupplier
            .KdSupplier = New SqlString(kdsupplier.Trim)

            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                txtnmSupplier.Text = CType(.NamaSupplier, SqlTypes.SqlString).Value.Trim
            End If
        End With
    End Function

#End Region

#Region "Approval Confirmation"

    ''' <summary>
    ''' Returns from the confirmation panel to the list without reloading data.
    ''' </summary>
    Private Sub btnDoneConfirmation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDoneConfirmation.Click
        CommonFunction.ShowPanel(Me.pnlApprovalList, True)
        CommonFunction.ShowPanel(Me.pnlApprovalConfirmation, False)
    End Sub
    
    ''' <summary>
    ''' Groups the approved rows by order number, one confirmation row per run of equal nopesan
    ''' values. Rows of the same order that are not adjacent in the input form separate groups.
    ''' </summary>
    Private Sub UpdateGridApprovalConfirmation(ByVal tblDataApproved As DataTable)

        '-- finalize form data --
        Dim tblDataconfirm As New DataTable
        With tblDataconfirm.Columns
            .Add("counters", System.Type.GetType("System.String"))
            .Add("nopesan", System.Type.GetType("System.String"))
            .Add("tglpesan", System.Type.GetType("System.String"))
            .Add("nmsupplier", System.Type.GetType("System.String"))
            .Add("nilai", System.Type.GetType("System.Decimal"))
        End With

        Dim nils, Diskon1, Diskon2 As Decimal
        Dim nopesans As String
        Dim supplier As String = String.Empty
        Dim tempNopesan As String = String.Empty
        Dim rowApp, rowConfirm As DataRow

        rowConfirm = Nothing

        For Each rowApp In tblDataApproved.Rows

            nopesans = rowApp("nopesan").ToString

            ' A change of order number closes the previous group and starts a new row with an
            ' empty counter list and zero value.
            If nopesans <> tempNopesan Then
                tempNopesan = nopesans

                ' On the first row there is no previous group yet, so nothing is added.
                If Not rowConfirm Is Nothing Then
                    tblDataconfirm.Rows.Add(rowConfirm)
                End If

                rowConfirm = tblDataconfirm.NewRow
                rowConfirm("counters") = String.Empty
                rowConfirm("nopesan") = rowApp("nopesan").ToString
                rowConfirm("tglpesan") = rowApp("tglpesan").ToString
                rowConfirm("nmsupplier") = rowApp("nmsupplier").ToString
                rowConfirm("nilai") = 0
            End If

            ' Counters are joined with commas, for example counters 1 then 3 give "1,3".
            If rowConfirm("counters").ToString <> String.Empty Then
                rowConfirm("counters") = String.Format("{0},{1}", rowConfirm("counters").ToString, rowApp("counter").ToString)
            Else
                rowConfirm("counters") = String.Format("{0}", rowApp("counter").ToString)
            End If

            ' The second discount applies to the amount left after the first. Example: price 10000
            ' and qty 5 give 50000. A 10% first discount removes 5000, and a 5% second discount on
            ' 45000 removes 2250, adding 42750 to nilai.
            nils = Convert.ToDecimal(rowApp("hargaawal")) * Convert.ToDecimal(rowApp("qtyawal"))
            Diskon1 = (Convert.ToDecimal(rowApp("diskonpc1awal")) / 100) * nils
            Diskon2 = (Convert.ToDecimal(rowApp("diskonpc2awal")) / 100) * (nils - Diskon1)
            rowConfirm("nilai") = Convert.ToDecimal(rowConfirm("nilai")) + (nils - Diskon1 - Diskon2)
        Next

        ' Adds the last open group. UpdateSP only calls this with at least one row, so rowConfirm
        ' is set here.
        tblDataconfirm.Rows.Add(rowConfirm)

        With grdApprovalConfirmation
            .DataSource = tblDataconfirm
            .DataBind()
        End With

    End Sub

    ''' <summary>
    ''' Both commands pass the same three parameters in the same order: the order number, the
    ''' logged-on user id and the comma-joined counters. They differ only in the report code.
    ''' </summary>
    Private Sub grdApprovalConfirmation_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles grdApprovalConfirmation.ItemCommand
        Dim _lblNoPesan As Label = CType(e.Item.FindControl("_lblNoPesan"), Label)
        Dim _lblCounters As Label = CType(e.Item.FindControl("_lblCounters"), Label)

        Select Case e.CommandName
            Case "_cetakDenganHarga"
                Dim rptApprove As New MyReport
                With rptApprove
                    .ReportCode = "89003"
                    .AddParameters(_lblNoPesan.Text.Trim, False)
                    .AddParameters(LoggedOnUserID, False)
                    .AddParameters(_lblCounters.Text.Trim, False)

                    ' The preview URL is written straight into the response body.
                    Response.Write(.UrlPrintPreview(Context.Request.Url.Host, "medicalrecord"))
                End With
                ' The report object is disposed after its URL has been written.
                rptApprove.Dispose()
                rptApprove = Nothing
            Case "_cetakTanpaHarga"
                Dim rptApprove As New MyReport
                With rptApprove
                    .ReportCode = "89004"
                    .AddParameters(_lblNoPesan.Text.Trim, False)
                    .AddParameters(LoggedOnUserID, False)
                    .AddParameters(_lblCounters.Text.Trim, False)

                    Response.Write(.UrlPrintPreview(Context.Request.Url.Host, "medicalrecord"))
                End With
                rptApprove.Dispose()
                rptApprove = Nothing
        End Select

    End Sub

#End Region
End Class


End Namespace
