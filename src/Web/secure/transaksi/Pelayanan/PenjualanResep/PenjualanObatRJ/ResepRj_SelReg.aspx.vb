' Lists registrations or work-list entries for a chosen date, optionally narrowed to a polyclinic,
' so that the user can open the outpatient prescription page for one of them. Page_Load registers
' a client-side openResepRJ function and, on the first request, resets the fields and fills the
' grid. UpdateViewGridReg chooses the query, binds the grid and keeps the table's DefaultView in
' Session("DictatedDV"). Sorting rebinds that stored view instead of querying again. A row click,
' a typed job-order number and the grid's Save command each lead off in their own way.
Imports System.Data
Imports System.Data.SqlTypes
Imports DRAVANIX.BussinessRules
Imports DRAVANIX.Common
Imports DRAVANIX.Common.GlobalConst
Imports DRAVANIX.Common.cls_Utility


Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.PenjualanObatRJ
Public Class ResepRj_SelReg
    Inherits PageBase

    Private MODULE_ID As String = "84002"

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim sbRes As New Text.StringBuilder
        ' Builds a JavaScript function that sends the browser to reseprj.aspx, passing its five
        ' arguments as the nb, nt, no, kl and nr query values; the closing script tag is put
        ' together from three appends.
        sbRes.Append("<script language=JavaScript> function openResepRJ(snobukti, snoresep, snojo, skdlayan, snoreg){" & System.Environment.NewLine)
        sbRes.Append("var url = '" & UrlBase & "/secure/transaksi/Pelayanan/PenjualanResep/PenjualanObatRJ/reseprj.aspx?nb='+snobukti+'&nt='+snoresep+'&no='+snojo+'&kl='+skdlayan+'&nr='+snoreg;" & System.Environment.NewLine)
        sbRes.Append("window.location.href = url;}<")
        sbRes.Append("/")
        sbRes.Append("script>")

        ' The key "OpenResep" keeps the block from being registered twice on the same page.
        If Not Page.IsClientScriptBlockRegistered("OpenResep") Then
            Page.RegisterClientScriptBlock("OpenResep", sbRes.ToString)
        End If

        ' Only the first request sets the date to today and loads the grid; postbacks refresh it
        ' through the event handlers below.
        If Not Page.IsPostBack Then
            calTanggal.selectedDate = Date.Now
            PrepareScreen()
            UpdateViewGridReg()
        End If
        ' The client dialog receives the client id of txtKodePoli, not its server id.
        lbtnPoli.Attributes.Add("OnClick", "ShowDialogPoliklinik('" & txtKodePoli.ClientID & "');")

    End Sub

    ''' <summary>
    ''' Picks one of four queries. If chkAllPasien is checked, it loads every registration for the
    ''' date. Otherwise, when the RJ_ setting nobuktipnj is true, it loads either the work list
    ''' (when the RS_ setting IsOrderBecomeWorklist is true) or the job-order registrations for the
    ''' date and polyclinic. When nobuktipnj is false, it loads the polyclinic transactions. CBool
    ''' throws if a setting's text is not boolean or numeric.
    ''' </summary>
    Private Sub UpdateViewGridReg()
        Dim dtbData As DataTable
        Dim myVar As New SetVar
        If chkAllPasien.Checked Then
            Dim oRegistrasiAll As New Registrasi
            With oRegistrasiAll
                ' New SqlDateTime throws for dates outside SQL Server's datetime range, which
                ' starts in 1753.
                .TglTransaksi = New SqlDateTime(calTanggal.selectedDate)
                dtbData = .SelectRegistrasiAll
            End With
            oRegistrasiAll.Dispose()
            oRegistrasiAll = Nothing
        Else
            If CBool(myVar.GetValue("nobuktipnj", "RJ_").Trim) Then
                If CBool(myVar.GetValue("IsOrderBecomeWorklist", "RS_").Trim) Then
                    lblTotPasien.Text = "Total No. Bukti : "
                    Dim oWorkList As New BussinessRules.WorkList
                    ' Nothing as a Date is DateTime.MinValue, so an empty calendar loads the work
                    ' list without a date filter.
                    If DateTime.Compare(calTanggal.selectedDate, Nothing) = 0 Then
                        With oWorkList
                            dtbData = .SelectByTglRencanaRealisasiForResepRJNotByDate()
                        End With
                    Else
                        With oWorkList
                            .TglRencanaRealisasi = calTanggal.selectedDate
                            dtbData = .SelectByTglRencanaRealisasiForResepRJ()
                        End With
                    End If
                    oWorkList.Dispose()
                    oWorkList = Nothing
                Else
                    'panggil no pendaftaran
                    lblTotPasien.Text = "Total No. Bukti : "
                    Dim oRegistrasiJO As New Registrasi
                    With oRegistrasiJO
                        .TglTransaksi = New SqlDateTime(calTanggal.selectedDate)
                        .KdPoli = New SqlString(Trim(txtKodePoli.Text))
                        dtbData = .SelectRegistrasiJO
                    End With
                    oRegistrasiJO.Dispose()
                    oRegistrasiJO = Nothing
                End If
            Else
                'panggil no transaksipoliklinik
                lblTotPasien.Text = "Total Pasien : "
                Dim oRegistrasiPoli As New Registrasi
                With oRegistrasiPoli
                    .TglTransaksi = New SqlDateTime(calTanggal.selectedDate)
                    .KdPoli = New SqlString(Trim(txtKodePoli.Text))
                    dtbData = .SelectRegistrasiByTransaksiPoliklinik
                End With
                oRegistrasiPoli.Dispose()
                oRegistrasiPoli = Nothing
            End If
            myVar = Nothing
        End If

        ' The DefaultView is kept in Session so that BindDataGrid can sort without querying again;
        ' the count shown is the number of rows in the table.
        grdRegHeader.DataSource = dtbData
        grdRegHeader.DataBind()
        Session("DictatedDV") = dtbData.DefaultView
        txtTotPasien.Text = CStr(dtbData.Rows.Count)

    End Sub

    ''' <summary>
    ''' DataItem is Nothing for header and footer rows, and for rows rebuilt from view state on
    ''' postback, so the row attributes are added only while binding. Column 0 is read by position.
    ''' A DBNull in any of these columns makes the String cast throw.
    ''' </summary>
    Private Sub grdRegHeader_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles grdRegHeader.ItemCreated
        Dim drowv As DataRowView = CType(e.Item.DataItem, DataRowView)
        If drowv Is Nothing Then Return

        Dim strPoliklinik As String = CType(drowv.Row.Item(0), String).Trim
        Dim strNoRegistrasi As String = CType(drowv.Row.Item("noreg"), String).Trim
        Dim kddokter As String = CType(drowv.Row.Item("kddokter"), String).Trim
        Dim nobukti As String = CType(drowv.Row.Item("nobukti"), String).Trim
        Dim notransaksi As String = CType(drowv.Row.Item("notransaksi"), String).Trim
        Dim nojo As String = CType(drowv.Row.Item("nojo"), String).Trim
        Dim kdlayan As String = CType(drowv.Row.Item("kdlayan"), String).Trim
        Dim sCarabayar As String = "'"

        ' Quotes become spaces so the registration number can sit inside a single-quoted
        ' JavaScript argument below.
        strPoliklinik = Replace(strPoliklinik, "'", " ")
        strPoliklinik = Replace(strPoliklinik, """", " ")
        strNoRegistrasi = Replace(strNoRegistrasi, "'", " ")
        strNoRegistrasi = Replace(strNoRegistrasi, """", " ")


        e.Item.Attributes.Add("onmouseover", "javascript:this.style.backgroundColor='#ffd27a';this.style.color='#000000';this.focus;this.style.cursor='pointer';")
        ' On mouse-out, plain Item rows go back to white and every other row type, such as
        ' alternating rows, goes back to #eeeeee.
        If e.Item.ItemType = ListItemType.Item Then
            e.Item.Attributes.Add("onmouseout", "javascript:this.style.backgroundColor='#ffffff';this.style.color='#000000';")
        Else
            e.Item.Attributes.Add("onmouseout", "javascript:this.style.backgroundColor='#eeeeee';this.style.color='#000000';")
        End If

        ' Calls the function registered in Page_Load. The arguments map in order to nb, nt, no, kl
        ' and nr.
        e.Item.Attributes.Add("onclick", "javascript:openResepRJ('" & nobukti & "', '" & notransaksi & "', '" & nojo & "', '" & kdlayan & "', '" & strNoRegistrasi & "')")

    End Sub

    ''' <summary>
    ''' Refreshes the polyclinic name first, then reloads the grid for the new code.
    ''' </summary>
    Private Sub txtKodePoli_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtKodePoli.TextChanged
        _OpenPoliklinik()
        UpdateViewGridReg()
    End Sub

    ''' <summary>
    ''' Empty input does nothing, and so does a job-order number with no work-list record. When a
    ''' record is found, the redirect takes NoBukti and NoReg from the same object after SelectOne,
    ''' leaves nt empty and takes kl from the FM_ setting kdlayanfm.
    ''' </summary>
    Private Sub BtnNoReg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnNoReg.Click
        If Len(Trim(txtNoReg.Text)) = 0 Then Return
        Dim oWorkList As New BussinessRules.WorkList
        oWorkList.NoJO = txtNoReg.Text.Trim
        If oWorkList.SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
            Dim myVar As New SetVar
            Dim strKodeInstalasiFM As String = myVar.GetValue("kdlayanfm", "FM_")
            With oWorkList
                Response.Redirect(UrlBase + "/secure/transaksi/Pelayanan/PenjualanResep/PenjualanObatRJ/reseprj.aspx/?nt=&no=" + _
                               .NoJO.Trim + _
                               "&nb=" + .NoBukti.Trim + _
                               "&nr=" + .NoReg + _
                               "&kl=" + strKodeInstalasiFM)
            End With

        End If
    End Sub

    ''' <summary>
    ''' Queries again with the current date, polyclinic and checkbox values.
    ''' </summary>
    Private Sub lbtnRefresh_Clicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbtnRefresh.Click
        UpdateViewGridReg()
    End Sub

    ''' <summary>
    ''' Clears the polyclinic code and its name, and shows a count of zero until the grid loads.
    ''' </summary>
    Private Sub PrepareScreen()
        txtKodePoli.Text = String.Empty
        Desc_txtKodePoli.Text = String.Empty
        txtTotPasien.Text = "0"
    End Sub

    ''' <summary>
    ''' An empty or unknown polyclinic code clears the name shown.
    ''' </summary>
    Private Sub _OpenPoliklinik()
        Dim oPoli As New Poli
        With oPoli
            .kdpoli = New SqlString(Trim(txtKodePoli.Text))
            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                Desc_txtKodePoli.Text = Trim(.nmpoli.Value)
            Else
                Desc_txtKodePoli.Text = String.Empty
            End If
        End With
        oPoli.Dispose()
        oPoli = Nothing

    End Sub

    ''' <summary>
    ''' Clicking the same column flips the direction, and clicking a new column starts ascending.
    ''' For example, noreg then noreg gives "noreg asc" and then "noreg desc", and a following click
    ''' on nobukti gives "nobukti asc". The state is kept in session keys, not in the page.
    ''' </summary>
    Private Sub grdRegHeader_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles grdRegHeader.SortCommand
        Dim strSortExp As String = CType(Session.Item("SortExp"), String)
        Dim strSortDir As String = CType(Session.Item("SortDir"), String)
        If strSortExp <> e.SortExpression Then
            strSortExp = e.SortExpression
            strSortDir = "asc"
        Else
            If strSortDir = "asc" Then
                strSortDir = "desc"
            Else
                strSortDir = "asc"
            End If
        End If

        Session.Item("SortExp") = strSortExp
        Session.Item("SortDir") = strSortDir

        Me.BindDataGrid(strSortExp & " " & strSortDir)
    End Sub

    ''' <summary>
    ''' An empty expression keeps the view's current sort. UpdateViewGridReg stores a new unsorted
    ''' view, so a later query drops the sort while SortExp and SortDir stay in Session.
    ''' </summary>
    Private Sub BindDataGrid(ByVal sortExpression As String)
        ' Retrieve the DataView from the Session.
        Dim dataView As DataView = CType(Session.Item("DictatedDV"), DataView)

        If sortExpression.Length > 0 Then
            dataView.Sort = sortExpression
            ' Store the DataView to the session
            Session.Item("DictatedDV") = dataView
        End If

        Me.grdRegHeader.DataSource = dataView
        Me.grdRegHeader.DataBind()
    End Sub

    ''' <summary>
    ''' Only the Save command acts. A checked validation box marks that row's work-list entry as
    ''' serviced under the signed-in user, and the grid is reloaded after every Save, checked or
    ''' not.
    ''' </summary>
    Private Sub grdRegHeader_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles grdRegHeader.ItemCommand
        If e.CommandName = "Save" Then
            If CType(e.Item.FindControl("grdRegHeader_chkValidasi"), CheckBox).Checked Then
                Dim oWorkList As New BussinessRules.WorkList
                With oWorkList
                    .NoJO = CType(e.Item.FindControl("_lblNoJO"), Label).Text.Trim
                    .IsServiced = True
                    .UsrUpdate = LoggedOnUserID.Trim
                    .UpdateHDIsServiced()
                End With
                oWorkList.Dispose()
                oWorkList = Nothing
            End If
            Me.UpdateViewGridReg()
        End If
    End Sub

    ''' <summary>
    ''' Switching the all-patients mode reloads the grid straight away with the other query.
    ''' </summary>
    Private Sub chkAllPasien_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAllPasien.CheckedChanged
        Me.UpdateViewGridReg()
    End Sub
End Class
End Namespace
