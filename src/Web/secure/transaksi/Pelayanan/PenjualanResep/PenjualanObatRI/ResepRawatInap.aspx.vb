' Lists inpatients or pending pharmacy orders and sends the user to resepri.aspx, passing the
' chosen row's identifiers in the query string. The setting "nobuktipnj" (prefix "RI_") and the
' chkAllPasien box decide which list appears. One option is a plain patient list in gridPasienRI,
' optionally filtered by ward. The other is a date-driven list in gridPasienRI2 (job-order
' receipts) or gridPasienRI3 (worklist orders), picked by the setting "IsOrderBecomeWorklist".
' UpdateViewGrid does all loading, and the filter and refresh handlers call back into it. The
' date-driven branches keep their view in Session("DictatedDV") so the shared sort handler can
' re-sort it without reloading.
Imports System.Data.SqlTypes
Imports System.Text
Imports DRAVANIX.Common

Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.PenjualanObatRI
Partial Class ResepRiSelReg
    Inherits PageBase
    Private MODULE_ID As String = "84001"

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        ' CODEGEN: This method call is required by the Web Form Designer
        ' Do not modify it using the code editor.
        '
        InitializeComponent()
    End Sub

#End Region


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strScript As New StringBuilder

        strScript.Append("<script language=JavaScript> function openResepRI(querystring){" & Environment.NewLine)
        ' The function ignores its argument and always opens the entry page with every parameter
        ' empty.
        strScript.Append("var url = '" & PageBase.UrlBase & "/secure/transaksi/Pelayanan/PenjualanResep/PenjualanObatRI/resepri.aspx?nr=&nb=&no=&kl=&nt=&app=RI'" & Environment.NewLine)
        strScript.Append("var urlasli = document.location;" & Environment.NewLine)
        ' Together with the next two appends this produces the closing script tag.
        strScript.Append("window.location.href = url;}<")
        strScript.Append("/")
        strScript.Append("script>")
        ' The key guard keeps the block from being registered twice on the same page.
        If Not Me.Page.IsClientScriptBlockRegistered("OpenResep") Then
            Me.Page.RegisterClientScriptBlock("OpenResep", strScript.ToString())
        End If

        Dim [myClass] As New DRAVANIX.Common.SetVar
        ' CBool on setting text accepts "True"/"False" or numeric text; any other value throws
        ' here.
        Dim Settingnota As Boolean = CBool([myClass].GetValue("nobuktipnj", "RI_"))
        ' Setup runs only on the first request; afterwards the controls keep their state across
        ' postbacks. With the setting on, pnl_2 and its date (defaulting to today) are shown;
        ' otherwise pnl_1 is shown.
        If Me.Page.IsPostBack = False Then
            If Settingnota = True Then
                pnl_1.Visible = False
                pnl_2.Visible = True
                calTanggal.selectedDate = DateTime.Now
            Else
                pnl_1.Visible = True
                pnl_2.Visible = False
            End If

            ' All wards is the default, so the dropdown is filled but disabled and UpdateViewGrid
            ' ignores it.
            chkSemua.Checked = True
            ddlRuang.Enabled = False
            Me.loadRuangRawat()
            Me.UpdateViewGrid()
        End If
    End Sub

    Private Sub loadRuangRawat()
        ' Clearing first lets repeated calls reload the list without duplicate entries.
        ddlRuang.Items.Clear()
        Dim [myClass] As New BussinessRules.resepri
        Dim dt As DataTable = [myClass].dtTableRuangRI()
        Dim i As Integer
        Dim count As Integer = dt.Rows.Count
        If count > 0 Then
            For i = 0 To count - 1
                ' Each entry shows the upper-cased ward name and carries the ward code as its
                ' value, which is what GetPatientRIData receives.
                ddlRuang.Items.Add(New ListItem(UCase(ProcessNull.GetString(dt.Rows(i)("nmRuang"))), ProcessNull.GetString(dt.Rows(i)("kdRuang"))))
            Next
        End If
    End Sub

    Private Sub chkSemua_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkSemua.CheckedChanged
        ' Checking "all" empties and disables the dropdown. Unchecking reloads it, so its first
        ' ward becomes the selected filter.
        If chkSemua.Checked Then
            ddlRuang.Enabled = False
            ddlRuang.Items.Clear()
        Else
            ddlRuang.Enabled = True
            Me.loadRuangRawat()
        End If
        ' Every toggle also resets the date to today before reloading.
        calTanggal.selectedDate = DateTime.Now
        UpdateViewGrid()
    End Sub

    Private Sub ddlRuang_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ddlRuang.SelectedIndexChanged
        UpdateViewGrid()
    End Sub


    Private Sub BtnNoReg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnNoReg.Click
        ' Blank or whitespace-only input does nothing; otherwise only the registration number is
        ' passed on.
        If (Len(Trim(txtNoReg.Text)) = 0) Then
            Exit Sub
        End If

        Response.Redirect(PageBase.UrlBase & "/secure/transaksi/Pelayanan/PenjualanResep/PenjualanObatRI/resepri.aspx?nr=" & txtNoReg.Text.Trim & "&nb=&no=&kl=&nt=&app=RI")
    End Sub

    Private Sub btnNoBukti_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNoBukti.Click
        If (Len(Trim(txtNoBukti.Text)) = 0) Then
            Exit Sub
        End If

        ' The receipt number is looked up to find its registration. If no row matches, txtNoReg
        ' keeps whatever the user typed there.
        Dim myObj As New BussinessRules.RawatInap.Registrasi
        With myObj
            .Nobukti = txtNoBukti.Text.Trim
            If .SelectNoBukti.Rows.Count > 0 Then
                txtNoReg.Text = .Noreg.Value.Trim
            End If
        End With

        Response.Redirect(PageBase.UrlBase & "/secure/transaksi/Pelayanan/PenjualanResep/PenjualanObatRI/resepri.aspx?nr=" & txtNoReg.Text.Trim & "&nb= " & txtNoBukti.Text.Trim & "&no=&kl=&nt=&app=RI")
    End Sub

    ''' <summary>
    ''' The grid is chosen as follows: with the setting off or chkAllPasien checked, the patient
    ''' list loads; otherwise the date-driven list loads, from the worklist or from job-order
    ''' receipts depending on "IsOrderBecomeWorklist". Only one of the three grids is filled per
    ''' call.
    ''' </summary>
    Private Sub UpdateViewGrid()
        Dim dtTable As DataTable
        Dim Settingnota As Boolean

        Dim mySetVar As New DRAVANIX.Common.SetVar
        Settingnota = CBool(mySetVar.GetValue("nobuktipnj", "RI_"))

        ' The pharmacy code is read up front but is used only by the receipt branch.
        Dim kdPnjFarm As String = mySetVar.GetValue("kdpnjfarmasi", "RS_").Trim


        If (Settingnota = True) And (chkAllPasien.Checked = False) Then
            If CBool(mySetVar.GetValue("IsOrderBecomeWorklist", "RS_").Trim) Then
                CommonFunction.ShowPanel(pnlPasienRI3, True)
                CommonFunction.ShowPanel(pnlPasienRI2, False)

                Dim myWl As New BussinessRules.WorkList
                ' A calendar with no date reports DateTime.MinValue, which selects the query that
                ' is not filtered by date.
                If calTanggal.selectedDate = DateTime.MinValue Then
                    With myWl
                        dtTable = .SelectByTglRencanaRealisasiForResepRINotByDate
                    End With
                Else
                    With myWl
                        .TglRencanaRealisasi = calTanggal.selectedDate
                        dtTable = .SelectByTglRencanaRealisasiForResepRI
                    End With
                End If

                gridPasienRI3.DataSource = dtTable.DefaultView
                gridPasienRI3.DataBind()

                lblTotalNoBukti.Text = "Total No. Order : "
                ' The count label is reworded per branch so it names orders or receipts.
                txtTotalNoBukti.Text = " " & dtTable.Rows.Count

                ' The stored view is what BindDataGrid re-sorts when a column header is clicked.
                Session("DictatedDV") = dtTable.DefaultView

                myWl.Dispose()
                myWl = Nothing
            Else

                CommonFunction.ShowPanel(pnlPasienRI3, False)
                CommonFunction.ShowPanel(pnlPasienRI2, True)

                Dim myObj As New BussinessRules.RawatInap.Registrasi

                With myObj
                    .TglMasuk = calTanggal.selectedDate
                    ' The ward field is filled with the pharmacy code from "kdpnjfarmasi", not
                    ' with a ward chosen on the page.
                    .Kdruang = kdPnjFarm
                    dtTable = .SelectNoBuktiJobOrder
                End With

                lblTotalNoBukti.Text = "Total No. Bukti : "
                txtTotalNoBukti.Text = " " & dtTable.Rows.Count

                gridPasienRI2.DataSource = dtTable.DefaultView
                gridPasienRI2.DataBind()

                Session("DictatedDV") = dtTable.DefaultView

                myObj.Dispose()
                myObj = Nothing
            End If


        Else
            Dim [myClass] As New BussinessRules.resepri
            ' With all wards checked, Nothing is passed instead of a ward code.
            If chkSemua.Checked = False Then
                dtTable = [myClass].GetPatientRIData(ddlRuang.SelectedItem.Value)
            Else
                dtTable = [myClass].GetPatientRIData(Nothing)
            End If

            ' This branch does not update Session("DictatedDV"), so that entry still holds
            ' whatever an earlier date-driven load stored.
            gridPasienRI.DataSource = dtTable.DefaultView
            gridPasienRI.DataBind()

            [myClass].Dispose()
            [myClass] = Nothing
        End If

    End Sub

#Region "Grid behavior"
    ''' <summary>
    ''' Turns each patient row into a clickable link with hover highlighting.
    ''' </summary>
    Private Sub gridPasienRI_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridPasienRI.ItemCreated
        Dim oRowView As DataRowView
        Dim Noreg As String
        Dim Nama As String
        Dim NoRm As String
        Dim strClientKodePropinsi As String
        Select Case e.Item.ItemType
            Case ListItemType.AlternatingItem, ListItemType.Item
                oRowView = CType(e.Item.DataItem, DataRowView)
                ' DataItem is Nothing when rows are rebuilt from view state on a postback, so
                ' handlers are attached only while data is being bound.
                If oRowView Is Nothing Then
                    Exit Select
                End If

                Noreg = CType(oRowView.Row("noreg"), String).Trim()
                Nama = CType(oRowView.Row(0), String).Trim()
                NoRm = CType(oRowView.Row("noreg"), String).Trim()
                strClientKodePropinsi = "'"

                NoRm = Replace(NoRm, "'", " ")
                NoRm = Replace(NoRm, Chr(34), " ")

                e.Item.Attributes.Add("onmouseover", "javascript:this.style.backgroundColor='#ffd27a';this.style.color='#000000';this.focus;this.style.cursor='pointer';")
                ' The mouse-out colour restores the row's own band: white for items, grey for
                ' alternating items.
                If e.Item.ItemType = ListItemType.Item Then
                    e.Item.Attributes.Add("onmouseout", "javascript:this.style.backgroundColor='#ffffff';this.style.color='#000000';")
                Else
                    e.Item.Attributes.Add("onmouseout", "javascript:this.style.backgroundColor='#eeeeee';this.style.color='#000000';")
                End If

                e.Item.Attributes.Add("onclick", "javascript:window.location.replace('" & PageBase.UrlBase & "/secure/transaksi/Pelayanan/PenjualanResep/PenjualanObatRI/resepri.aspx?nr=" & Noreg & "&nb=" & String.Empty & "&no=" & String.Empty & "&kl=" & String.Empty & "&nt=" & String.Empty & "&app=RI_')")
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Works like the patient grid, but also passes the receipt number so the entry page opens that
    ''' receipt.
    ''' </summary>
    Private Sub gridPasienRI2_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridPasienRI2.ItemCreated
        Dim oRowView As DataRowView
        Dim Noreg As String
        Dim NoBukti As String
        Dim Nama As String
        Dim strClientKodePropinsi As String
        Select Case e.Item.ItemType
            Case ListItemType.AlternatingItem, ListItemType.Item
                oRowView = CType(e.Item.DataItem, DataRowView)
                If oRowView Is Nothing Then
                    Exit Select
                End If

                Nama = CType(oRowView.Row(0), String).Trim()
                Noreg = CType(oRowView.Row("noreg"), String).Trim()
                NoBukti = CType(oRowView.Row("nobukti"), String).Trim()
                strClientKodePropinsi = "'"
                ' Quotes become spaces so a value cannot end the single-quoted URL literal inside
                ' the onclick script.
                Nama = Replace(Nama, "'", " ")
                Nama = Replace(Nama, Chr(34), " ")
                Noreg = Replace(Noreg, "'", " ")
                Noreg = Replace(Noreg, Chr(34), " ")
                NoBukti = Replace(NoBukti, "'", " ")
                NoBukti = Replace(NoBukti, Chr(34), " ")

                e.Item.Attributes.Add("onmouseover", "javascript:this.style.backgroundColor='#ffd27a';this.style.color='#000000';this.focus;this.style.cursor='pointer';")
                If e.Item.ItemType = ListItemType.Item Then
                    e.Item.Attributes.Add("onmouseout", "javascript:this.style.backgroundColor='#ffffff';this.style.color='#000000';")
                Else
                    e.Item.Attributes.Add("onmouseout", "javascript:this.style.backgroundColor='#eeeeee';this.style.color='#000000';")
                End If
                e.Item.Attributes.Add("onclick", "javascript:window.location.replace('" & PageBase.UrlBase & "/secure/transaksi/Pelayanan/PenjualanResep/PenjualanObatRI/resepri.aspx?nr=" & Noreg & "&nb=" & NoBukti & "')")
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Builds the row link for worklist orders, passing registration, receipt, job order, service
    ''' code, transaction number and application, and tints rows by prescription type.
    ''' </summary>
    Private Sub gridPasienRI3_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridPasienRI3.ItemCreated
        Dim oRowView As DataRowView
        Dim Noreg As String
        Dim NoBukti As String
        Dim NoTrans As String
        Dim NoJO As String
        Dim Nama As String
        Dim app As String
        Dim kdLayan As String
        Dim tipe As String
        Dim strClientKodePropinsi As String
        Select Case e.Item.ItemType
            Case ListItemType.AlternatingItem, ListItemType.Item
                oRowView = CType(e.Item.DataItem, DataRowView)
                If oRowView Is Nothing Then
                    Exit Select
                End If

                ' These columns are cast directly, so a null in any of them throws. Only
                ' TipeJenisResep goes through ProcessNull.GetString.
                Nama = CType(oRowView.Row(0), String).Trim()
                app = CType(oRowView.Row("App"), String).Trim()
                Noreg = CType(oRowView.Row("noreg"), String).Trim()
                NoTrans = CType(oRowView.Row("NoTransaksi"), String).Trim()
                NoBukti = CType(oRowView.Row("nobukti"), String).Trim()
                NoJO = CType(oRowView.Row("NoJO"), String).Trim()
                kdLayan = CType(oRowView.Row("KdLayan"), String).Trim()
                tipe = ProcessNull.GetString(oRowView.Row("TipeJenisResep")).Trim
                strClientKodePropinsi = "'"
                Nama = Replace(Nama, "'", " ")
                Nama = Replace(Nama, Chr(34), " ")

                Noreg = Replace(Noreg, "'", " ")
                Noreg = Replace(Noreg, Chr(34), " ")
                NoBukti = Replace(NoBukti, "'", " ")
                NoBukti = Replace(NoBukti, Chr(34), " ")
                NoJO = Replace(NoJO, "'", " ")
                NoJO = Replace(NoJO, Chr(34), " ")
                NoTrans = Replace(NoTrans, "'", " ")
                NoTrans = Replace(NoTrans, Chr(34), " ")

                kdLayan = Replace(kdLayan, "'", " ")
                kdLayan = Replace(kdLayan, Chr(34), " ")
                app = Replace(app, "'", " ")
                app = Replace(app, Chr(34), " ")

                e.Item.Attributes.Add("onmouseover", "javascript:this.style.backgroundColor='#ffd27a';this.style.color='#000000';this.focus;this.style.cursor='pointer';")
                If e.Item.ItemType = ListItemType.Item Then
                    e.Item.Attributes.Add("onmouseout", "javascript:this.style.backgroundColor='#ffffff';this.style.color='#000000';")
                Else
                    e.Item.Attributes.Add("onmouseout", "javascript:this.style.backgroundColor='#eeeeee';this.style.color='#000000';")
                End If
                e.Item.Attributes.Add("onclick", "javascript:window.location.replace('" & PageBase.UrlBase & "/secure/transaksi/Pelayanan/PenjualanResep/PenjualanObatRI/resepri.aspx?nr=" & Noreg & "&nb=" & NoBukti & "&no=" & NoJO & "&kl=" & kdLayan & "&nt=" & NoTrans & "&app=" & app & "')")
                ' CITO rows get a red tint and TUNAI rows a blue one. The replacement onmouseout
                ' restores that tint instead of the white or grey band.
                If tipe = "CITO" Then
                    e.Item.BackColor = System.Drawing.ColorTranslator.FromHtml("#ebc3c9")
                    e.Item.Attributes.Add("onmouseout", "javascript:this.style.backgroundColor='" & "#ebc3c9" & "'")
                End If

                If tipe = "TUNAI" Then
                    e.Item.BackColor = System.Drawing.ColorTranslator.FromHtml("#c3dceb")
                    e.Item.Attributes.Add("onmouseout", "javascript:this.style.backgroundColor='" & "#c3dceb" & "'")
                End If
            Case Else
        End Select
    End Sub

#End Region

    Private Sub lbtnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbtnRefresh.Click
        Me.UpdateViewGrid()
    End Sub

    Private Sub lbtnRefresh2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbtnRefresh2.Click
        Me.UpdateViewGrid()
    End Sub

    ''' <summary>
    ''' Serves both date-driven grids. The column and direction live in session, so the two grids
    ''' share one sort state. For example, clicking "nama" gives "nama asc", clicking it again gives
    ''' "nama desc", and then clicking "noreg" gives "noreg asc".
    ''' </summary>
    Private Sub gridPasienRI2_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridPasienRI2.SortCommand, gridPasienRI3.SortCommand
        Dim sortExp As String
        Dim sortDir As String

        sortExp = CStr(Session("SortExp"))
        sortDir = CStr(Session("SortDir"))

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

        Me.BindDataGrid(sortExp & " " & sortDir)
    End Sub

    ''' <summary>
    ''' Binds both date-driven grids to the same view; only the grid in the visible panel is seen.
    ''' </summary>
    Private Sub BindDataGrid(ByVal sortExpression As String)
        Dim dv As DataView = CType(Session("DictatedDV"), DataView)
        If dv Is Nothing Then
            ' The stored view is gone when the session ends, so it is rebuilt for the current filter.
            UpdateViewGrid()
            dv = CType(Session("DictatedDV"), DataView)
        End If

        ' An empty expression leaves the view's current sort in place.
        If sortExpression.Length > 0 Then
            dv.Sort = sortExpression
            ' Writing the view back keeps its sort for the next click.
            Session("DictatedDV") = dv
        End If

        gridPasienRI2.DataSource = dv
        gridPasienRI2.DataBind()

        gridPasienRI3.DataSource = dv
        gridPasienRI3.DataBind()

    End Sub

    ''' <summary>
    ''' "Save" marks the row's job order as serviced by the current user, but only when that row's
    ''' validation box is ticked.
    ''' </summary>
    Private Sub gridPasienRI3_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles gridPasienRI3.ItemCommand
        If e.CommandName = "Save" Then

            If CType(e.Item.FindControl("_chkValidasi"), CheckBox).Checked = True Then
                Dim myWl As New BussinessRules.WorkList
                With myWl
                    .NoJO = CType(e.Item.FindControl("_lblNoJO"), Label).Text.Trim
                    .IsServiced = True
                    .UsrUpdate = Me.LoggedOnUserID.Trim

                    .UpdateHDIsServiced()
                End With
                myWl.Dispose()
                myWl = Nothing
            End If
            ' The grid reloads whether or not anything was saved.
            Me.UpdateViewGrid()

        End If

    End Sub

    Private Sub btnGo2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGo2.Click
        ' Only a completely empty box is ignored; the number is trimmed only when the URL is
        ' built.
        If (Me.txtNoreg2.Text = String.Empty) Then
            Exit Sub
        Else
            Response.Redirect(PageBase.UrlBase & "/secure/transaksi/Pelayanan/PenjualanResep/PenjualanObatRI/resepri.aspx?nr=" & txtNoreg2.Text.Trim & "&nb=&no=&kl=&nt=&app=RI")

        End If
    End Sub

    Private Sub chkAllPasien_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAllPasien.CheckedChanged
        ' Checking the box shows pnl_1 and hides pnl_2. UpdateViewGrid reads the same box, so the
        ' patient list replaces the date-driven grid.
        If chkAllPasien.Checked = True Then
            CommonFunction.ShowPanel(pnl_1, True)
            CommonFunction.ShowPanel(pnl_2, False)
        Else
            CommonFunction.ShowPanel(pnl_1, False)
            CommonFunction.ShowPanel(pnl_2, True)
        End If
        Me.UpdateViewGrid()
    End Sub
End Class
End Namespace
