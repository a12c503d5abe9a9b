' Lists emergency-department registrations or orders for a chosen date, so staff can pick one and
' open the prescription-sale page reseprd.aspx for it. Page_Load registers the openResepRD script
' and, on first load, sets the date to today and calls UpdateViewGridReg. UpdateViewGridReg picks
' one of several queries from the "all patients" checkbox and two SetVar settings, then binds the
' result to one of two grids. The loaded view is kept in Session "DictatedDV" so sorting can
' re-bind it without querying again, with the sort column and direction kept in Session "SortExp"
' and "SortDir". Row clicks call openResepRD, and a typed registration number redirects directly.
#Region " Custom Function "
Option Explicit On

Imports System.Data.SqlTypes
Imports DRAVANIX.BussinessRules.RawatDarurat
Imports DRAVANIX.BussinessRules.RegPasien
Imports DRAVANIX.Common
Imports DRAVANIX.Common.ModelParameter
Imports DRAVANIX.Controls


#End Region

Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.PenjualanObatRD
Partial Public Class ResepRdSelReg : Inherits PageBase

#Region " Kelas Utama, Initial Variable "
    Private MODULE_ID As String = "84003"
#End Region

#Region " Web Form Designer Generated Code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
#End Region

#Region " Routines where has posting data "
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        InitializeComponent()
    End Sub
#End Region


#Region " Page Event "

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The script is registered on every request, postbacks included, because registered client
        ' script blocks are not kept across postbacks; the key "OpenResep" stops a second copy
        ' being emitted in the same request. openResepRD puts its five arguments into the nb, nt,
        ' no, kl and nr query keys and moves the browser there.
        Dim sbScript As New Text.StringBuilder
        sbScript.Append("<script language=JavaScript> function openResepRD(nobukti, noresep, nojo, kdlayan, noreg){" & Environment.NewLine)
        sbScript.Append("var url = '" & PageBase.UrlBase & "/secure/transaksi/Pelayanan/PenjualanResep/PenjualanObatRD/reseprd.aspx?nb='+nobukti+'&nt='+noresep+'&no='+nojo+'&kl='+kdlayan+'&nr='+noreg;" & Environment.NewLine)
        sbScript.Append("window.location.href = url;}</script>")
        If Not Page.IsClientScriptBlockRegistered("OpenResep") Then
            Page.RegisterClientScriptBlock("OpenResep", sbScript.ToString)
        End If

        ' The date is set and the grid filled on first load only; later reloads come from refresh,
        ' the checkbox, the Save command or sorting.
        If Not Page.IsPostBack Then
            PrepareScreen()
            UpdateViewGridReg()
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Chooses both the data source and the target grid. With "all patients" checked, registrations
    ''' for the date bind to gridInformasiPasien. Otherwise the RD_ "nobuktipnj" setting chooses
    ''' receipt-based lists or plain registrations, bound to grdRegHeader. The receipt-based lists
    ''' are worklist orders when RS_ "IsOrderBecomeWorklist" is set, and registrations with orders
    ''' when it is not. In every branch the row count goes to txtTotPasien and the view is stored in
    ''' Session "DictatedDV" for BindDataGrid.
    ''' </summary>
    Private Sub UpdateViewGridReg()
        Dim dt As DataTable
        If chkAllPasien.Checked = True Then
            Dim reg As New BussinessRules.RawatDarurat.Registrasi
            With reg
                .tgldatang = New SqlDateTime(calTanggal.selectedDate)
                dt = .SelectByTglDatangForSelReg()
                txtTotPasien.Text = dt.Rows.Count.ToString
            End With
            reg.Dispose()
            reg = Nothing
            gridInformasiPasien.DataSource = dt.DefaultView
            gridInformasiPasien.DataBind()

            Session.Item("DictatedDV") = dt.DefaultView
        Else
            Dim varGlobal As New SetVar
            ' The setting's text is compared with True, so VB converts it to Boolean for the test;
            ' text that cannot be converted raises a cast error.
            If varGlobal.GetValue("nobuktipnj", "RD_").Trim = True Then

                If varGlobal.GetValue("IsOrderBecomeWorklist", "RS_").Trim = True Then
                    lblTotPasien.Text = "Total No. Bukti"
                    Dim reg As New BussinessRules.WorkList
                    ' An empty calendar date compares equal to Nothing (Date.MinValue), which
                    ' selects the worklist query without a date filter instead of the one filtered
                    ' by TglRencanaRealisasi.
                    If calTanggal.selectedDate = Nothing Then
                        With reg
                            dt = .SelectByTglRencanaRealisasiForResepRDNotByDate
                        End With
                    Else
                        With reg
                            .TglRencanaRealisasi = calTanggal.selectedDate
                            dt = .SelectByTglRencanaRealisasiForResepRD
                        End With
                    End If
                    reg.Dispose()
                    reg = Nothing
                Else

                    lblTotPasien.Text = "Total No. Bukti"
                    Dim reg As New BussinessRules.RawatDarurat.Registrasi
                    With reg
                        .tgldatang = New SqlDateTime(calTanggal.selectedDate)
                        dt = .SelectByTglDatangJo
                    End With
                    reg.Dispose()
                    reg = Nothing

                End If
            Else

                ' Only this branch labels the count as patients; the receipt-based branches label
                ' it as receipt numbers.
                lblTotPasien.Text = "Total Pasien"
                Dim reg As New BussinessRules.RawatDarurat.Registrasi
                With reg
                    .tgldatang = New SqlDateTime(calTanggal.selectedDate)
                    dt = .SelectByTglDatang
                End With
                reg.Dispose()
                reg = Nothing

            End If
            varGlobal = Nothing

            ' Rows.Count is converted to text implicitly here.
            txtTotPasien.Text = dt.Rows.Count
            grdRegHeader.DataSource = dt
            grdRegHeader.DataBind()

            Session.Item("DictatedDV") = dt.DefaultView
        End If

    End Sub

#Region "Grid Registration"
    ''' <summary>
    ''' Builds each row's click, hover and triage colour. DataItem is only set while DataBind runs,
    ''' so rows recreated from view state on a postback have no rowView and are skipped.
    ''' </summary>
    Private Sub grdRegHeader_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles grdRegHeader.ItemCreated
        Select Case e.Item.ItemType
            Case ListItemType.AlternatingItem, ListItemType.Item
                Dim rowView As DataRowView = e.Item.DataItem
                If rowView Is Nothing Then Exit Sub

                Dim noreg, kddokter, lastStatus, ID, noresep, NoJO, kdlayan As String
                Dim lbl As Label
                ' Columns are read as written: noreg takes column 0, kddokter takes the "noreg"
                ' column and lastStatus takes the "kddokter" column.
                noreg = CType(rowView.Row(0), String).Trim
                kddokter = CType(rowView.Row("noreg"), String).Trim
                lastStatus = CType(rowView.Row("kddokter"), String).Trim
                ID = CType(rowView.Row("nobukti"), String).Trim
                noresep = CType(rowView.Row("notransaksi"), String).Trim
                NoJO = CType(rowView.Row("nojo"), String).Trim
                kdlayan = CType(rowView.Row("kdlayan"), String).Trim
                Dim QuoteCons As String = "'"
                ' Single and double quotes become spaces so the value cannot close the
                ' single-quoted JavaScript argument or the double-quoted onclick attribute it is
                ' written into.
                noreg = Replace(noreg, QuoteCons, " ")
                noreg = Replace(noreg, Chr(34), " ")
                kddokter = Replace(kddokter, QuoteCons, " ")
                kddokter = Replace(kddokter, Chr(34), " ")

                lbl = CType(e.Item.FindControl("grdRegHeader_lblNoreg"), Label)


                Dim tmpKetGolBahaya As String
                Dim varKetGolBahaya As String

                tmpKetGolBahaya = CType(rowView.Row("Triage"), String).Trim
                Dim pnlTriage As Panel
                pnlTriage = CType(e.Item.FindControl("pnlTriage"), Panel)


                ' On mouse-out the row goes back to white for Item rows and to light grey for
                ' AlternatingItem rows.
                e.Item.Attributes.Add("onmouseover", "javascript:this.style.backgroundColor='#ffd27a';this.style.color='#000000';this.focus;this.style.cursor='pointer';")
                If e.Item.ItemType = ListItemType.Item Then
                    e.Item.Attributes.Add("onmouseout", "javascript:this.style.backgroundColor='#ffffff';this.style.color='#000000';")
                Else
                    e.Item.Attributes.Add("onmouseout", "javascript:this.style.backgroundColor='#eeeeee';this.style.color='#000000';")
                End If
                ' The argument order must match openResepRD(nobukti, noresep, nojo, kdlayan, noreg),
                ' which maps them to the nb, nt, no, kl and nr query keys (kddokter holds "noreg").
                e.Item.Attributes.Add("onclick", "javascript:openResepRD('" & ID & "', '" & noresep & "', '" & NoJO & "', '" & kdlayan & "', '" & kddokter & "')")


                varKetGolBahaya = tmpKetGolBahaya.Trim

                ' The triage code picks the colour of pnlTriage. For example, a "02 " value trims
                ' to "02" and gives yellow, while any code not listed, "03" included, gives grey.
                Select Case varKetGolBahaya
                    Case "01"
                        'warna merah Level 1 (Kritis)
                        pnlTriage.BackColor = System.Drawing.ColorTranslator.FromHtml("#CC0000")
                    Case "02"
                        'warna kuning Level 2 (Emergency)
                        pnlTriage.BackColor = System.Drawing.ColorTranslator.FromHtml("#FFFF00")
                    Case "04"
                        'warna hijau Level 4 (Non Emergency)
                        pnlTriage.BackColor = System.Drawing.ColorTranslator.FromHtml("#33CC00")
                    Case "05"
                        'warna hitam death
                        pnlTriage.BackColor = System.Drawing.ColorTranslator.FromHtml("#000000")
                    Case Else
                        'warna grey Else
                        pnlTriage.BackColor = System.Drawing.ColorTranslator.FromHtml("#999999")
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Looks up the typed registration as a current record. Blank input, or no matching row, just
    ''' returns and leaves the page as it is; the no-match path still disposes reg first.
    ''' </summary>
    Private Sub BtnNoReg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnNoReg.Click
        If Len(Trim(txtNoReg.Text)) = 0 Then Exit Sub
        Dim kddokter As String
        Dim reg As New BussinessRules.RawatDarurat.Registrasi
        With reg
            .NoReg = New SqlString(Trim(txtNoReg.Text))
            If .SelectForInfoReg(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                kddokter = .kddokter.Value.Trim
            Else
                reg.Dispose()
                Exit Sub
            End If
        End With
        reg.Dispose()
        reg = Nothing
        ' The page is opened with the typed registration number (nr); it reads the doctor from that
        ' registration.
        Response.Redirect(PageBase.UrlBase & "/secure/transaksi/Pelayanan/PenjualanResep/PenjualanObatRD/reseprd.aspx/?no=&nb=&nt=&kl=&nr=" & txtNoReg.Text.Trim)
    End Sub

    ''' <summary>
    ''' Requeries using the current date and checkbox state.
    ''' </summary>
    Private Sub lbtnRefresh_Clicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbtnRefresh.Click
        UpdateViewGridReg()
    End Sub

#End Region

#Region " Routines for screen process "

    ''' <summary>
    ''' Called only on first load; the count box shows "0" until UpdateViewGridReg fills it.
    ''' </summary>
    Private Sub PrepareScreen()
        calTanggal.selectedDate = Date.Now
        txtTotPasien.Text = "0"
    End Sub


    ''' <summary>
    ''' Clicking the same column again flips the direction, and a new column starts ascending. For
    ''' example, the first click on noreg finds the stored expression empty, so it differs and gives
    ''' "noreg asc". A second click gives "noreg desc" and a third "noreg asc".
    ''' </summary>
    Private Sub grdRegHeader_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles grdRegHeader.SortCommand
        Dim sortExpression As String = CStr(Session.Item("SortExp"))
        Dim sortDirection As String = CStr(Session.Item("SortDir"))

        If sortExpression <> e.SortExpression Then
            sortExpression = e.SortExpression
            sortDirection = "asc"
        Else
            If sortDirection = "asc" Then
                sortDirection = "desc"
            Else
                sortDirection = "asc"
            End If
        End If

        Session.Item("SortExp") = sortExpression
        Session.Item("SortDir") = sortDirection

        BindDataGrid(sortExpression & " " & sortDirection)
    End Sub

    ''' <summary>
    ''' Re-sorts the DataView saved by UpdateViewGridReg instead of querying again, and always binds
    ''' it to grdRegHeader. An empty expression rebinds with the existing sort.
    ''' </summary>
    Private Sub BindDataGrid(ByVal sortExpression As String)
        Dim dv As DataView = CType(Session.Item("DictatedDV"), DataView)
        If sortExpression.Length > 0 Then
            dv.Sort = sortExpression
            Session.Item("DictatedDV") = dv
        End If
        grdRegHeader.DataSource = dv
        grdRegHeader.DataBind()
    End Sub


    ''' <summary>
    ''' For "Save", a ticked validation box marks the row's order (NoJO read from the _lblNoJO
    ''' label) as serviced by the logged-on user. The grid is reloaded whether or not the box was
    ''' ticked.
    ''' </summary>
    Private Sub grdRegHeader_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles grdRegHeader.ItemCommand
        If e.CommandName = "Save" Then
            Dim check As CheckBox
            check = CType(e.Item.FindControl("grdRegHeader_chkValidasi"), CheckBox)
            If check.Checked Then
                Dim WorkList As New BussinessRules.WorkList
                With WorkList
                    .NoJO = CType(e.Item.FindControl("_lblNoJO"), Label).Text.Trim
                    .IsServiced = True
                    .UsrUpdate = Me.LoggedOnUserID.Trim
                    .UpdateHDIsServiced()
                End With
                WorkList.Dispose()
                WorkList = Nothing
            End If
            UpdateViewGridReg()
        End If

    End Sub

    ''' <summary>
    ''' Shows the grid that UpdateViewGridReg will fill for the new mode, resets the date to today
    ''' and reloads.
    ''' </summary>
    Private Sub chkAllPasien_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAllPasien.CheckedChanged
        If chkAllPasien.Checked Then
            grdRegHeader.Visible = False
            gridInformasiPasien.Visible = True
        Else
            grdRegHeader.Visible = True
            gridInformasiPasien.Visible = False
        End If
        calTanggal.selectedDate = Date.Now
        UpdateViewGridReg()
    End Sub

    ''' <summary>
    ''' Uses the same hover handling as grdRegHeader. A click passes only nobukti, so reseprd.aspx
    ''' gets nb with nt, no, kl and nr empty.
    ''' </summary>
    Private Sub gridInformasiPasien_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridInformasiPasien.ItemCreated
        Select Case e.Item.ItemType
            Case ListItemType.AlternatingItem, ListItemType.Item
                Dim rowView As DataRowView = e.Item.DataItem
                If rowView Is Nothing Then Exit Sub

                Dim id As String
                id = CType(rowView.Row("nobukti"), String).Trim
                e.Item.Attributes.Add("onmouseover", "javascript:this.style.backgroundColor='#ffd27a';this.style.color='#000000';this.focus;this.style.cursor='pointer';")
                If e.Item.ItemType = ListItemType.Item Then
                    e.Item.Attributes.Add("onmouseout", "javascript:this.style.backgroundColor='#ffffff';this.style.color='#000000';")
                Else
                    e.Item.Attributes.Add("onmouseout", "javascript:this.style.backgroundColor='#eeeeee';this.style.color='#000000';")
                End If
                e.Item.Attributes.Add("onclick", "javascript:openResepRD('" & id & "', '', '', '', '')")
        End Select
    End Sub

#End Region

End Class
End Namespace
