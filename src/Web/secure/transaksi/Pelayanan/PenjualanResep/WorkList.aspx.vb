#Region "Imports"
Imports System
Imports System.Linq
Imports System.Data
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Web.UI.WebControls

Imports DRAVANIX.BussinessRules
Imports DRAVANIX.Common
Imports DRAVANIX.Common.Methods
Imports DRAVANIX.SystemFrameWork
Imports DRAVANIX.Medinfras.Common
Imports DRAVANIX.Web.UI
#End Region

Namespace Web.Secure.Transaksi.Pelayanan.PenjualanResep
Partial Public Class WorkList
    Inherits PageBase

    ''' <summary>
    ''' MODULE_ID is the key passed to the page's default indexer in the access check at the top of
    ''' Page_Load. When Me(MODULE_ID) is False, the check throws before any control is set up.
    ''' </summary>
    Private MODULE_ID As String = "84001"
    ''' <summary>
    ''' ReadQueryString fills this from the "pj" query-string value. A blank or missing value makes
    ''' ReadQueryString report that the page was not opened with a transaction context.
    ''' </summary>
    Private strKdPMedis As String = String.Empty
    ''' <summary>
    ''' Holds the date parsed from the "tgl" query-string value, or the current time when "tgl" is
    ''' absent. Page_Load copies it into both date pickers only when ReadQueryString returned True.
    ''' </summary>
    Private datTanggal As Date
    Private OtorisasiRuang As Boolean
    Private OtorisasiPMedis As Boolean
    ''' <summary>
    ''' Scratch date that btnSaveApp and the "__AddNewRowAppointment" command copy from calTanggal
    ''' just before using it. It carries nothing between requests, because page fields are rebuilt
    ''' on every postback.
    ''' </summary>
    Dim tanggal As Date

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        ' The age script is registered before the postback exit, so it is emitted on every
        ' response and not only on the first. The registration check inside InsertScriptHitungUmur
        ' keeps the later call in this method from adding a second block.
        InsertScriptHitungUmur()

        ' Access is checked on every request, postbacks included. Because of the throw, no handler
        ' on this page runs while Me(MODULE_ID) is False.
        If Me(MODULE_ID) = False Then
            Throw New Exception("ACCESS DENIED<br/>You might not have permission to view this directory or page.<br/>If you believe you should be able to view this directory or page, please contact your System Administrator.")
        End If

        ' Everything below runs only on the first request. On postbacks, control values come back
        ' from view state, and each event handler rebinds whichever grid it affects.
        If IsPostBack Then
            Exit Sub
        End If

        '---------------------------------------------------------------------------------
        'Setup Control-Control Saat Pertama Page Dipanggil
        '---------------------------------------------------------------------------------

        'ALL Asal Pasien, kecuali Medical Check Up
        CommonFunction.SetDropDownLisToStdData(ddlAsalPasienRegistrasi, "ASALPASIENFM", False)
        ' The order-view origin list gets True as its third argument and the registration list
        ' gets False. All lists are filled before the view switch below, because those branches
        ' read their SelectedValue.
        CommonFunction.SetDropDownLisToStdData(ddlAsalPasien, "ASALPASIENFM", True)
        CommonFunction.SetDropDownLisToStdData(ddlAsalPasienApp, "ASALPASIENMDAPP", True)

        'Jenis Kelamin
        CommonFunction.SetDropDownLisToStdData(ddlJenisKelamin, "KDSEKS", False)

        'Penunjang Medis (the unit of an appointment and of the orders without a unit)
        CommonFunction.SetDropDownLisToPMedis(ddlPnjMedis, False)

        '-----------------------------------------------------------------------------------------------
        'Otorisasi Penanggung Medis Atau Ruang
        '-----------------------------------------------------------------------------------------------
        Dim fromTransaksi As Boolean = ReadQueryString()

        If Me(MODULE_ID) = False Then
            Throw New Exception("ACCESS DENIED<br/>You might not have permission to view this directory or page.<br/>If you believe you should be able to view this directory or page, please contact your System Administrator.")
        End If
        pnl_1.Visible = True

        ' The query-string date is used only when a "pj" value came with it. A "tgl" value on its
        ' own still leaves both pickers on today, even though ReadQueryString parsed it into
        ' datTanggal.
        If fromTransaksi = True Then
            calTanggal.selectedDate = datTanggal
            calTglRegistrasi.selectedDate = datTanggal
        Else
            calTanggal.selectedDate = DateTime.Now
            calTglRegistrasi.selectedDate = DateTime.Now
        End If

        InsertScriptHitungUmur()

        ' The stored parameter "LPDefView" under prefix "MD_" picks the first view. Exactly "1"
        ' after trimming opens the order worklist; any other value, an empty one included, opens
        ' the registration list.
        If GetSettingParameter("LPDefView", "MD_").Trim() = ("1") Then
            rdbDaftarPasien.SelectedValue = "Order"
        Else
            rdbDaftarPasien.SelectedValue = "Registrasi"
        End If

        ' This block repeats the logic of rdbDaftarPasien_SelectedIndexChanged, so the first
        ' response shows the same panels and grid the radio list would produce. Changes to one
        ' must be made in both; the RI branch here passes True to SetDropDownLisToRuang where the
        ' handler passes False.
        Select Case rdbDaftarPasien.SelectedValue
            Case "Registrasi"
                CommonFunction.ShowPanel(pnl_Registrasi, True)
                CommonFunction.ShowPanel(pnl_Order, False)

                ' For registrations, the origin decides which filters appear: RJ shows the date
                ' and the clinic list, RD the date only, RI the room list without a date, and MD
                ' the date only. The unit list is cleared first so items from a previous origin
                ' never remain.
                Select Case ddlAsalPasienRegistrasi.SelectedValue
                    Case "RJ"
                        ddlServiceUnit.Items.Clear()
                        CommonFunction.ShowPanel(pnl_Registrasi_Tanggal, True)
                        CommonFunction.ShowPanel(pnl_ServiceUnit, True)

                        CommonFunction.SetDropDownLisToPoli(ddlServiceUnit, True)
                    Case "RD"
                        ddlServiceUnit.Items.Clear()
                        CommonFunction.ShowPanel(pnl_Registrasi_Tanggal, True)
                        CommonFunction.ShowPanel(pnl_ServiceUnit, False)
                    Case "RI"
                        ddlServiceUnit.Items.Clear()
                        CommonFunction.ShowPanel(pnl_Registrasi_Tanggal, False)
                        CommonFunction.ShowPanel(pnl_ServiceUnit, True)

                        CommonFunction.SetDropDownLisToRuang(ddlServiceUnit, True)
                    Case "MD"
                        ddlServiceUnit.Items.Clear()
                        CommonFunction.ShowPanel(pnl_Registrasi_Tanggal, True)
                        CommonFunction.ShowPanel(pnl_ServiceUnit, False)
                End Select

                ' UpdateViewGridRegistrasi reads ddlServiceUnit, so it must run after the list is
                ' refilled above. For RD and MD the list stays empty and its SelectedValue is an
                ' empty string.
                UpdateViewGridRegistrasi()
            Case "Order"
                CommonFunction.ShowPanel(pnl_Registrasi, False)
                CommonFunction.ShowPanel(pnl_Order, True)

                UpdateViewGridWorkList()
        End Select

        ' Both edit panels start hidden. Only the commands in gridInformasiPasien_ItemCommand open
        ' them.
        CommonFunction.ShowPanel(pnlEditWorkList, False)
        CommonFunction.ShowPanel(pnlEditWorkListAppointment, False)

        ' Clears the edit form and binds gridDetailOrder for an empty order number, so the detail
        ' grid exists before any order is opened.
        PrepareScreenEditWorkList()

        txtUmurTahun.Attributes.Add("onchange", "return UpdateUmur2();")
        txtUmurBulan.Attributes.Add("onchange", "return UpdateUmur2();")
        txtUmurHari.Attributes.Add("onchange", "return UpdateUmur2();")

        ' FindControl relies on the calendar control containing a TextBox with ID "txtPopUpCal".
        ' If it returns Nothing, the Attributes call throws.
        Dim txtPopUpCal As TextBox = CType(calTglLahir.FindControl("txtPopUpCal"), TextBox)
        txtPopUpCal.Attributes.Add("OnBlur", "calChange()")

        ' Page.DataBind binds every control on the page, including the grids whose DataSource was
        ' set earlier in this request.
        DataBind()
    End Sub

    Private Sub lbtnRefresh_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lbtnRefresh.Click
        UpdateViewGridWorkList()
    End Sub

    Private Sub ddlAsalPasien_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlAsalPasien.SelectedIndexChanged
        UpdateViewGridWorkList()
    End Sub

    Private Sub txtNoRM_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNoRM.TextChanged
        ' Looks up the typed record number. A hit fills the appointment form and recomputes the
        ' age from the birth date. A miss clears the form, including the typed number, so an
        ' unknown number never stays in the box.
        Dim oPasien As New Pasien
        With oPasien
            .Norm = txtNoRM.Text.Trim
            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                txtNmPasien.Text = .Nama.Value.Trim
                txtMargaPasien.Text = .Marga.Value.Trim
                CommonFunction.SelectListItem(ddlJenisKelamin, .kdseks.Value.Trim)

                calTglLahir.selectedDate = .TglLahir.Value
                ' The birth date is written as dd-MM-yyyy because HitungUmurApp parses it back
                ' with that exact format.
                txtTglLahir.Text = Format(.TglLahir.Value, "dd-MM-yyyy")
                HitungUmurApp()

                txtNoTelpon.Text = .notelepon.Value.Trim
            Else
                txtNoRM.Text = String.Empty
                txtNmPasien.Text = String.Empty
                txtMargaPasien.Text = String.Empty
                ddlJenisKelamin.SelectedIndex = 0

                ' On a miss the birth date becomes today, so HitungUmurApp yields 0 years, 0
                ' months and 0 days. txtNoHP is cleared only on this branch; a hit leaves it
                ' untouched.
                calTglLahir.selectedDate = Date.Now
                txtTglLahir.Text = Format(Date.Now, "dd-MM-yyyy")

                HitungUmurApp()

                txtNoTelpon.Text = String.Empty
                txtNoHP.Text = String.Empty
            End If
        End With
        oPasien.Dispose()
        oPasien = Nothing
    End Sub


#Region "BEGIN GRID EDIT"
    Private Sub Edit_btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Edit_btnCancel.Click
        ' The edit form is reset before the panel is hidden, so the next order opened does not
        ' show values from this one. The worklist is then read again from the database.
        PrepareScreenEditWorkList()
        CommonFunction.ShowPanel(pnlEditWorkList, False)

        UpdateViewGridWorkList()
    End Sub

    Private Sub Edit_btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Edit_btnSave.Click
        ' Index 0 of ddlLokasiPelayanan counts as nothing chosen. The save is refused with a
        ' message, and focus moves to the list.
        If ddlLokasiPelayanan.SelectedIndex = 0 Then
            CommonFunction.MsgBox(Me, "Lokasi Pelayanan belum diisi")
            CommonFunction.Focus(Me, ddlLokasiPelayanan.ID)
            Exit Sub
        End If

        Dim oHD As New DRAVANIX.BussinessRules.WorkList
        With oHD
            .NoJO = Edit_txtNoJO.Text
            .KdLokasiLayan = ddlLokasiPelayanan.SelectedValue
            .TglRencanaRealisasi = Edit_calTglRencanaRealisasi.selectedDate
            .JamRencanaRealisasi = Edit_txtJamRencana.Text.Trim
            .UsrUpdate = LoggedOnUserID.Trim
            ' The form is cleared and hidden, and the worklist rebound, only when
            ' UpdateHDKdLokasiLayan returns True. Otherwise the panel stays open with the user's
            ' input.
            If .UpdateHDKdLokasiLayan() = True Then
                PrepareScreenEditWorkList()
                CommonFunction.ShowPanel(pnlEditWorkList, False)

                UpdateViewGridWorkList()
            End If
        End With
        oHD.Dispose()
        oHD = Nothing
    End Sub
#End Region

#Region "BEGIN APPOINTMENT PASIEN LANGSUNG"

    Private Sub btnSaveApp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSaveApp.Click
        ' Page validation runs first. A failing validator ends the save without any message from
        ' this method.
        Me.Page.Validate()
        If Not Me.Page.IsValid Then
            Exit Sub
        End If

        Dim oHD As New DRAVANIX.BussinessRules.WorkList

        With oHD

            ' NewNoJO supplies a fresh order number at save time, replacing the one shown when the
            ' panel opened, so the saved number can differ from the displayed one. NoJO and
            ' NoBukti both receive this value.
            Me.txtNoJO.Text = .NewNoJO
            .NoJO = txtNoJO.Text.Trim
            .NoBukti = txtNoJO.Text.Trim
            ' Appointments are stored with an empty NoReg and App "MD". In
            ' gridInformasiPasien_ItemCreated such rows fall into the empty-registration branch
            ' and link to direct registration with this order number.
            .NoReg = String.Empty
            .NoRM = txtNoRM.Text.Trim
            .App = "MD"
            .KdUnit = txtKdUnit.Text
            .KdPMedis = ddlPnjMedis.SelectedItem.Value.Trim
            .NoTransaksi = String.Empty

            .Validasi = False

            ' The "__AddNewRowAppointment" command writes txtTglOrder month-first, and ParseExact
            ' accepts only "MM-dd-yyyy". A day-first text whose day is above 12, for example,
            ' throws here.
            .TglOrder = Date.ParseExact(txtTglOrder.Text.Trim, "MM-dd-yyyy", Globalization.CultureInfo.InvariantCulture)

            tanggal = calTanggal.selectedDate
            ' The planned date is the worklist date taken from calTanggal, so the new row falls
            ' within the worklist that is rebound at the end of this method.
            .TglRencanaRealisasi = tanggal
            .JamRencanaRealisasi = txtJamRencana.Text
            .CatatanKlinis = txtCatatanKlinis.Text.Trim

            .UsrInsert = LoggedOnUserID.Trim
            .UsrUpdate = LoggedOnUserID.Trim
            .TglInsert = Date.Now
            .KdLokasiLayan = String.Empty

            .InsertHDApp()

        End With
        oHD.Dispose()
        oHD = Nothing

        CommonFunction.ShowPanel(pnlEditWorkListAppointment, False)

        UpdateViewGridWorkList()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        ' Cancel resets the appointment form through PrepareScreenWorkList, not the edit-form
        ' reset, then hides the panel and rebinds the worklist.
        PrepareScreenWorkList()
        CommonFunction.ShowPanel(pnlEditWorkListAppointment, False)

        UpdateViewGridWorkList()
    End Sub


#End Region

#Region "BEGIN EVENT HANDLER TAMBAHAN"

    Private Sub rdbDaftarPasien_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbDaftarPasien.SelectedIndexChanged
        ' Runs the same panel and grid switch as Page_Load each time the user changes the view.
        Select Case rdbDaftarPasien.SelectedValue
            Case "Registrasi"
                CommonFunction.ShowPanel(pnl_Registrasi, True)
                CommonFunction.ShowPanel(pnl_Order, False)

                Select Case ddlAsalPasienRegistrasi.SelectedValue
                    Case "RJ"
                        ddlServiceUnit.Items.Clear()
                        CommonFunction.ShowPanel(pnl_Registrasi_Tanggal, True)
                        CommonFunction.ShowPanel(pnl_ServiceUnit, True)

                        CommonFunction.SetDropDownLisToPoli(ddlServiceUnit, True)
                    Case "RD"
                        ddlServiceUnit.Items.Clear()
                        CommonFunction.ShowPanel(pnl_Registrasi_Tanggal, True)
                        CommonFunction.ShowPanel(pnl_ServiceUnit, False)
                    Case "RI"
                        ddlServiceUnit.Items.Clear()
                        CommonFunction.ShowPanel(pnl_Registrasi_Tanggal, False)
                        CommonFunction.ShowPanel(pnl_ServiceUnit, True)

                        CommonFunction.SetDropDownLisToRuang(ddlServiceUnit, False)
                    Case "MD"
                        ddlServiceUnit.Items.Clear()
                        CommonFunction.ShowPanel(pnl_Registrasi_Tanggal, True)
                        CommonFunction.ShowPanel(pnl_ServiceUnit, False)
                End Select

                UpdateViewGridRegistrasi()

            Case "Order"
                CommonFunction.ShowPanel(pnl_Registrasi, False)
                CommonFunction.ShowPanel(pnl_Order, True)

                UpdateViewGridWorkList()
        End Select
    End Sub

    Private Sub ddlAsalPasienRegistrasi_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlAsalPasienRegistrasi.SelectedIndexChanged
        ' ddlServiceUnit is refilled for the new origin before the rebind, because
        ' UpdateViewGridRegistrasi filters by that list's selected value.
        Select Case ddlAsalPasienRegistrasi.SelectedValue
            Case "RJ"
                ddlServiceUnit.Items.Clear()
                CommonFunction.ShowPanel(pnl_Registrasi_Tanggal, True)
                CommonFunction.ShowPanel(pnl_ServiceUnit, True)

                CommonFunction.SetDropDownLisToPoli(ddlServiceUnit, True)
            Case "RD"
                ddlServiceUnit.Items.Clear()
                CommonFunction.ShowPanel(pnl_Registrasi_Tanggal, True)
                CommonFunction.ShowPanel(pnl_ServiceUnit, False)
            Case "RI"
                ddlServiceUnit.Items.Clear()
                CommonFunction.ShowPanel(pnl_Registrasi_Tanggal, False)
                CommonFunction.ShowPanel(pnl_ServiceUnit, True)

                CommonFunction.SetDropDownLisToRuang(ddlServiceUnit, True)
            Case "MD"
                ddlServiceUnit.Items.Clear()
                CommonFunction.ShowPanel(pnl_Registrasi_Tanggal, True)
                CommonFunction.ShowPanel(pnl_ServiceUnit, False)
        End Select

        UpdateViewGridRegistrasi()
    End Sub

    Private Sub ddlServiceUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlServiceUnit.SelectedIndexChanged
        UpdateViewGridRegistrasi()
    End Sub

    Private Sub lbtnRefreshRegistrasi_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lbtnRefreshRegistrasi.Click
        UpdateViewGridRegistrasi()
    End Sub

    Private Sub lbtnListTransaksi_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lbtnListTransaksi.Click
        ' Sends the browser to the sales page for the chosen origin with every query value empty,
        ' by writing a script that replaces the location. MD writes nothing, so the link does
        ' nothing for that origin.
        Dim App As String

        App = ddlAsalPasienRegistrasi.SelectedValue

        Select Case App
            Case "RJ"
                Response.Write("<script language=javascript>hwnd=window.location.replace('" & UrlBase & "/secure/transaksi/Pelayanan/PenjualanResep/PenjualanObatRJ/reseprj.aspx?nr=&nb=&no=&kl=&nt=&app=');hwnd.focus();window.event.returnValue=false;</script>")
            Case "RD"
                Response.Write("<script language=javascript>hwnd=window.location.replace('" & UrlBase & "/secure/transaksi/Pelayanan/PenjualanResep/PenjualanObatRD/reseprd.aspx?nr=&nb=&no=&kl=&nt=&app=');hwnd.focus();window.event.returnValue=false;</script>")
            Case "RI"
                Response.Write("<script language=javascript>hwnd=window.location.replace('" & UrlBase & "/secure/transaksi/Pelayanan/PenjualanResep/PenjualanObatRI/resepri.aspx?nr=&nb=&no=&kl=&nt=&app=');hwnd.focus();window.event.returnValue=false;</script>")
            Case "MD"
        End Select

    End Sub

#End Region

#Region "BEGIN INI UNTUK QUERY STRING"
    ''' <summary>
    ''' Returns True only when "pj" is non-blank and "tgl" is present. CDate converts "tgl" under
    ''' the server culture, so a text it cannot read throws here, before the page is set up.
    ''' </summary>
    Private Function ReadQueryString() As Boolean
        strKdPMedis = Request.QueryString("pj")

        If Request.QueryString("tgl") Is Nothing Then
            datTanggal = Date.Now
        Else
            datTanggal = CDate(Request.QueryString("tgl"))
        End If


        ' VB's Trim turns a missing "pj" into an empty string, so Len gives 0 instead of failing.
        ' VB's And evaluates both sides.
        Return (Len(Trim(strKdPMedis)) > 0) And Not (Request.QueryString("tgl") Is Nothing)
    End Function

    Private Function AuthorizedUserForPMedis(ByVal kdpmedis As String) As Boolean
        OtorisasiPMedis = True

        Return OtorisasiPMedis
    End Function

#End Region


    Private Sub TotalWorkList()
        ' Counts the ticked "grdRegHeader_chkDilayani" boxes among the rows now in
        ' gridInformasiPasien, and derives the open count from txtTotalPasien. For example, a
        ' total of " 10" with 3 ticked gives 3 served and 7 not served.
        Dim Count As Integer
        Dim item As DataGridItem
        Dim chk As CheckBox
        For Each item In gridInformasiPasien.Items
            ' Every data row template must contain this checkbox; otherwise chk is Nothing and
            ' reading Checked throws.
            chk = CType(item.FindControl("grdRegHeader_chkDilayani"), CheckBox)
            If chk.Checked = True Then
                Count = Count + 1
            End If
        Next
        txtTotalSudahDilayani.Text = CStr(Count)
        ' Relies on UpdateViewGridWorkList having already written txtTotalPasien. The leading
        ' space is removed by Trim, and a non-numeric text would make CInt throw.
        txtTotalBelumDilayani.Text = CStr(CInt(txtTotalPasien.Text.Trim) - Count)
    End Sub

    ' ========================================================================================================
    ' INISIALISASI GRID EDIT
    ' ========================================================================================================
    Private Sub PrepareScreenEditWorkList()
        ' Both lists are reloaded before SelectedIndex is set to 0, so the reset works even when
        ' the lists were empty.
        CommonFunction.SetDropDownLisToStdData(Edit_ddlAsalPasien, "ASALPASIENMDAPP", True)
        CommonFunction.SetDropDownLisToStdData(Edit_ddlJenisKelamin, "KDSEKS", False)

        Edit_txtNoJO.Text = String.Empty
        Edit_txtNoReg.Text = String.Empty
        Edit_txtTglOrder.Text = String.Empty

        Edit_calTglRencanaRealisasi.selectedDate = DateTime.Now
        Edit_txtJamRencana.Text = String.Empty

        Edit_ddlAsalPasien.SelectedIndex = 0
        Edit_txtKdUnit.Text = String.Empty
        Edit_txtNmUnit.Text = String.Empty
        Edit_txtKdPMedis.Text = String.Empty
        Edit_txtNmPMedis.Text = String.Empty

        Edit_txtNoRM.Text = String.Empty
        Edit_txtNmPasien.Text = String.Empty
        Edit_txtMargaPasien.Text = String.Empty

        Edit_ddlJenisKelamin.SelectedIndex = 0

        Edit_calTglLahir.selectedDate = DateTime.Now
        ' Setting the birth date to today in dd-MM-yyyy makes HitungUmur reset the age boxes to
        ' zeros.
        Edit_txtTglLahir.Text = Format(DateTime.Now, "dd-MM-yyyy").Trim
        HitungUmur()

        Edit_txtNoTelpon.Text = String.Empty
        Edit_txtNoHP.Text = String.Empty

        Edit_txtCatatanKlinis.Text = String.Empty

        ' Because Edit_txtNoJO was just cleared, this rebinds the detail grid for an empty order
        ' number.
        UpdateViewGridOrderDetail()
    End Sub

    Private Sub PrepareScreenWorkList()
        ' Resets the appointment panel. Unlike the edit-form reset, it leaves the phone boxes and
        ' the age boxes as they are.
        CommonFunction.SetDropDownLisToStdData(ddlAsalPasienApp, "ASALPASIENMDAPP", True)
        CommonFunction.SetDropDownLisToStdData(ddlJenisKelamin, "KDSEKS", False)

        txtNoJO.Text = String.Empty
        txtTglOrder.Text = String.Empty

        ddlAsalPasienApp.SelectedIndex = 0
        txtKdUnit.Text = String.Empty
        txtNmUnit.Text = String.Empty
        txtKdPMedis.Text = String.Empty
        txtNmPMedis.Text = String.Empty

        txtNoRM.Text = String.Empty
        txtNmPasien.Text = String.Empty
        txtMargaPasien.Text = String.Empty

        ddlJenisKelamin.SelectedIndex = 0

        calTglLahir.selectedDate = DateTime.Now
        txtTglLahir.Text = Format(DateTime.Now, "dd-MM-yyyy").Trim

        txtCatatanKlinis.Text = String.Empty
        txtJamRencana.Text = String.Empty
    End Sub

#Region "ISI GRID REGISTRASI"

    Private Sub UpdateViewGridRegistrasi()
        Dim oHD As New WorkListHD
        Dim dt As DataTable

        With oHD

            ' MD registrations are not queried: an empty DataTable is bound, so the grid is empty
            ' and the total shows " 0". For RI the date panel is hidden, but calTglRegistrasi's
            ' value is still passed to the query.
            If ddlAsalPasienRegistrasi.SelectedValue.Trim = "MD" Then
                dt = New DataTable
            Else
                dt = .SelectByRegistrasi(ddlAsalPasienRegistrasi.SelectedValue.Trim, ddlServiceUnit.SelectedValue.Trim, calTglRegistrasi.selectedDate)
            End If

        End With

        gridRegistrasi.DataSource = dt.DefaultView
        gridRegistrasi.DataBind()

        ' The count is written with a leading space, the same layout used for txtTotalPasien.
        txtTotalPasienRegistrasi.Text = " " & dt.Rows.Count

        oHD.Dispose()
        oHD = Nothing
    End Sub


    Private Sub gridRegistrasi_ItemCreated(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridRegistrasi.ItemCreated
        ' ItemCreated also fires when rows are rebuilt from view state on a postback. DataItem is
        ' Nothing then, so the attributes are added only during a DataBind call.
        Select Case e.Item.ItemType
            Case ListItemType.AlternatingItem, ListItemType.Item
                Dim dataRow As DataRowView = CType(e.Item.DataItem, DataRowView)
                If dataRow Is Nothing Then
                    Exit Select
                End If

                Dim noreg As String = dataRow.Row("noreg").ToString().Trim()
                Dim kdUnit As String
                Dim nojo As String = String.Empty
                Dim nobukti As String = String.Empty
                Dim norm As String = dataRow.Row("norm").ToString().Trim()
                Dim app As String

                If pnl_ServiceUnit.Visible = True Then
                    kdUnit = ddlServiceUnit.SelectedValue.Trim
                Else
                    kdUnit = String.Empty
                End If
                Dim nmpasien As String = dataRow.Row("nama").ToString().Trim()

                ' The mouse-out colours restore the row colour: #F5F5F5 for items and #EEEEEE for
                ' alternating items. They must match the grid's own row styles.
                e.Item.Attributes.Add("onmouseover", "javascript:this.style.backgroundColor='#ffd27a';this.focus;this.style.cursor='pointer';")
                If e.Item.ItemType = ListItemType.Item Then
                    e.Item.Attributes.Add("onmouseout", "javascript:this.style.backgroundColor='#F5F5F5'")
                Else
                    e.Item.Attributes.Add("onmouseout", "javascript:this.style.backgroundColor='#EEEEEE'")
                End If

                ' Only rows with a registration number get a click target. The sales page receives
                ' only nr, with nb, no and the remaining values empty. MD never reaches this
                ' branch, because its list is always empty.
                If Len(noreg.Trim) > 0 Then
                    app = ddlAsalPasienRegistrasi.SelectedValue
                    Select Case app
                        Case "RI"
                            e.Item.Attributes.Add("onclick", "javascript:window.location.replace('" & UrlBase & "" & "/secure/transaksi/Pelayanan/PenjualanResep/PenjualanObatRI/resepri.aspx?nr=" & noreg & "&nb=" & nobukti & "&no=" & nojo & "&kl=&nt=&app=')")
                        Case "RJ"
                            e.Item.Attributes.Add("onclick", "javascript:window.location.replace('" & UrlBase & "" & "/secure/transaksi/Pelayanan/PenjualanResep/PenjualanObatRJ/reseprj.aspx?nr=" & noreg & "&nb=" & nobukti & "&no=" & nojo & "&kl=&nt=&app=')")
                        Case "RD"
                            e.Item.Attributes.Add("onclick", "javascript:window.location.replace('" & UrlBase & "" & "/secure/transaksi/Pelayanan/PenjualanResep/PenjualanObatRD/reseprd.aspx?nr=" & noreg & "&nb=" & nobukti & "&no=" & nojo & "&kl=&nt=&app=')")
                    End Select
                End If

        End Select
    End Sub

#End Region

#Region "ISI GRID ORDER"


    ' ========================================================================================================
    ' INFO AKSI
    ' ========================================================================================================
    Private Sub _OpenHD(ByVal NoJO As String)
        ' Loads one order header into the edit panel. An empty number leaves the panel unchanged
        ' and also skips the detail rebind.
        If Len(NoJO.Trim) = 0 Then
            Exit Sub
        End If

        txtJamRencana.Mask = "99:99"

        Dim oHD As New DRAVANIX.BussinessRules.WorkList
        Dim OpenRJ As String = String.Empty

        With oHD
            .NoJO = NoJO.Trim
            ' An order that is not found resets the edit form, so fields from a previously opened
            ' order do not remain.
            If .SelectOneHD.Rows.Count > 0 Then

                Edit_txtNoJO.Text = .NoJO.Trim
                Edit_txtNoReg.Text = .NoReg.Trim
                Edit_txtTglOrder.Text = Format(.TglOrder, "dd-MM-yyyy")

                Edit_calTglRencanaRealisasi.selectedDate = .TglRencanaRealisasi
                Edit_txtJamRencana.Text = .JamRencanaRealisasi.Trim

                CommonFunction.SelectListItem(Edit_ddlAsalPasien, .App.Trim)
                ' The inpatient planned-date panel appears only when the order's origin is RI.
                ' This depends on SelectListItem having selected that origin in Edit_ddlAsalPasien
                ' just before.
                pnlTglRencanaRealisasiRI.Visible = (Edit_ddlAsalPasien.SelectedItem.Value.Trim = "RI")

                Edit_txtKdUnit.Text = .KdUnit.Trim
                ' The unit name comes from _OpenUnit using the origin and unit code. For example,
                ' origin RD gives the fixed text whatever the code is.
                Edit_txtNmUnit.Text = _OpenUnit(.App.Trim, Edit_txtKdUnit.Text.Trim).Trim

                ' Patient details are loaded only when the order has a record number. Otherwise
                ' the patient fields keep whatever they held before.
                If Len(.NoRM.Trim) > 0 Then
                    Edit_txtNoRM.Text = .NoRM.Trim
                    _OpenPasien(Edit_txtNoRM.Text.Trim)
                Else
                End If

                Edit_txtKdPMedis.Text = .KdPMedis.Trim
                Edit_txtNmPMedis.Text = _OpenPMedis(Edit_txtKdPMedis.Text.Trim).Trim

                Edit_txtCatatanKlinis.Text = (.CatatanKlinis.Trim)

                CommonFunction.Focus(Me, Edit_txtJamRencana.ClientID)
            Else
                PrepareScreenEditWorkList()
            End If
        End With

        oHD.Dispose()
        oHD = Nothing


        ' The detail grid is rebound last because UpdateViewGridOrderDetail reads Edit_txtNoJO,
        ' which was filled above or cleared by the reset.
        UpdateViewGridOrderDetail()
    End Sub

    Private Sub _OpenPasien(ByVal NoRM As String)
        ' Fills the edit panel's patient fields and recomputes the age. An unknown number changes
        ' nothing.
        Dim oPasien As New Pasien
        With oPasien
            .Norm = NoRM.Trim
            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                Edit_txtNmPasien.Text = .Nama.Value.Trim
                Edit_txtMargaPasien.Text = .Marga.Value.Trim
                CommonFunction.SelectListItem(Edit_ddlJenisKelamin, .kdseks.Value.Trim)

                Edit_calTglLahir.selectedDate = .TglLahir.Value
                Edit_txtTglLahir.Text = Format(.TglLahir.Value, "dd-MM-yyyy")
                HitungUmur()

                Edit_txtNoTelpon.Text = .notelepon.Value.Trim
            Else

            End If
        End With
        oPasien.Dispose()
        oPasien = Nothing

    End Sub

    Private Function _OpenUnit(ByVal App As String, ByVal KdUnit As String) As String
        ' Returns a display name chosen by origin: the clinic name for RJ, the room name for RI,
        ' and the fixed text "Rawat Darurat" for RD. The MD family, an unknown code, and a blank
        ' origin or code all give an empty string.
        If Len(App.Trim) = 0 Or Len(KdUnit.Trim) = 0 Then
            Return String.Empty
        End If

        Dim kperawatan As String = String.Empty
        Select Case App
            Case "RJ"
                Dim oPoli As New Poli
                With oPoli
                    .kdpoli = KdUnit.Trim
                    If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                        kperawatan = .nmpoli.Value.Trim
                    End If
                End With

                oPoli.Dispose()
                oPoli = Nothing

            Case "RD"
                'Tahu bahwa unitnya Rawat Darurat, kdunit diisi kdruangan
                kperawatan = "Rawat Darurat"

            Case "RI"
                Dim oruang As New ruang
                With oruang
                    .kdruang = KdUnit.Trim

                    If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                        kperawatan = .nmruang.Value.Trim
                    End If
                End With
                oruang.Dispose()
                oruang = Nothing

            Case "MD" 'namun jika MCU kdunit-nya adalah asal pasien, dalam hal ini MCU
            Case "MDRJ"
            Case "MDRD"
            Case "MDRI"
        End Select

        Return kperawatan.Trim

    End Function

    Private Function _OpenPMedis(ByVal KdPMedis As String) As String
        ' Returns the medical-support name for the code. A blank code or one not found gives an
        ' empty string.
        If Len(KdPMedis.Trim) = 0 Then
            Return String.Empty
        End If

        Dim pmedis As String = String.Empty
        Dim oPMedis As New pnjmedis
        With oPMedis
            .KdpMedis = KdPMedis.Trim
            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                pmedis = .NmpMedis.Value.Trim
            End If
        End With
        oPMedis.Dispose()
        oPMedis = Nothing

        Return pmedis.Trim
    End Function

#Region "GRID INFORMASI PASIEN"

    ' ========================================================================================================
    ' ISI GRID INFORMASI PASIEN
    ' ========================================================================================================
    Private Sub gridInformasiPasien_SortCommand(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridInformasiPasien.SortCommand
        Dim SortExp, SortDir As String

        ' Sort state is kept in session under "SortExp" and "SortDir". For example, clicking
        ' column A gives "A asc", clicking A again gives "A desc", and then clicking B gives "B
        ' asc".
        SortExp = CStr(Session("SortExp"))
        SortDir = CStr(Session("SortDir"))

        ' Check if this event is sorting the same column as last time
        If SortExp <> e.SortExpression Then
            ' If sorting a new column then set new SortExp and default sort direction
            SortExp = e.SortExpression
            SortDir = "asc"
        Else
            ' Sort the same column so flip the sort direction
            If SortDir = "asc" Then
                SortDir = "desc"
            Else
                SortDir = "asc"
            End If
        End If

        ' Save the sort expression and sort direction 
        Session("SortExp") = SortExp
        Session("SortDir") = SortDir

        ' Call a common DataGrid bind procedure
        BindDataGrid(SortExp & " " & SortDir)


    End Sub

    Private Sub BindDataGrid(ByVal sortExpression As String)
        ' Sorts the DataView that UpdateViewGridWorkList saved in session and rebinds from it
        ' without a new query. That view must already be in session. An empty expression rebinds
        ' in the current order.
        Dim dv As DataView = CType(Session("DictatedDV"), DataView)

        If sortExpression.Length > 0 Then
            dv.Sort = sortExpression
            Session("DictatedDV") = dv
        End If

        gridInformasiPasien.DataSource = dv
        gridInformasiPasien.DataBind()
    End Sub

    Private Sub gridInformasiPasien_ItemCreated(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridInformasiPasien.ItemCreated
        Select Case e.Item.ItemType
            Case ListItemType.AlternatingItem, ListItemType.Item
                ' Rows start out MistyRose; the rules below recolour them and give them a click
                ' target.
                Dim dataRow As DataRowView = CType(e.Item.DataItem, DataRowView)
                If dataRow Is Nothing Then
                    Exit Sub
                End If

                Dim app, noreg, nojo, nobukti, tgllahir As String
                Dim openOrder, jmlRealisasi As Decimal
                Dim norm As String
                Dim kdUnit As String
                Dim kdPMedis As String
                Dim kdLokasiLayan As String
                Dim nmpasien As String
                Dim CatatanKlinis As String
                Dim NoTransaksi As String

                app = dataRow.Row("App").ToString.Trim
                noreg = dataRow.Row("noreg").ToString.Trim

                nojo = dataRow.Row("nojo").ToString.Trim
                nobukti = dataRow.Row("nobukti").ToString.Trim
                norm = dataRow.Row("norm").ToString.Trim
                kdUnit = dataRow.Row("kdUnit").ToString.Trim

                nmpasien = dataRow.Row("nmpasien").ToString.Trim
                tgllahir = dataRow.Row("tgllahir").ToString.Trim

                ' CDec throws on DBNull, so the query must return numbers in OpenOrder and
                ' JmlRealisasi for every row.
                openOrder = CDec(dataRow.Row("OpenOrder"))
                jmlRealisasi = CDec(dataRow.Row("JmlRealisasi"))
                CatatanKlinis = dataRow.Row("CatatanKlinis").ToString.Trim
                kdLokasiLayan = dataRow.Row("KdLayan").ToString.Trim

                'MD - manual diagnostik - kdPMedis -nya dari yang dikirim pada saat pencarian Appointment, untuk AsalPasien yang lain dari hasil select dari tabel
                NoTransaksi = dataRow.Row("NoTransaksi").ToString.Trim
                If dataRow.Row("kdUnit").ToString.Trim.Length = 0 Then
                    kdPMedis = ddlPnjMedis.SelectedItem.Value.Trim
                Else
                    kdPMedis = dataRow.Row("kdPMedis").ToString.Trim
                End If


                e.Item.Attributes.Add("onmouseover", "javascript:this.style.backgroundColor='#ffd27a';this.style.Color='#666666';this.focus;this.style.cursor='pointer';")
                e.Item.BackColor = ColorTranslator.FromHtml("MistyRose")

                e.Item.Attributes.Add("onmouseout", "javascript:this.style.backgroundColor='MistyRose'")

                ' Rows with a registration number become grey and clickable when work has been
                ' realised (open >= 0 and realised > 0), when orders are still open with nothing
                ' realised (open > 0 and realised = 0), or when the origin is MD.
                If Len(noreg.Trim) > 0 Then
                    ' Worked cases: open 0 and realised 2 gives a clickable row, while open 0 and
                    ' realised 0 with origin RJ stays MistyRose with no click. An MD row turns
                    ' grey, but no Case below matches it, so it gets no click target.
                    If (openOrder >= 0 And jmlRealisasi > 0) Or (openOrder > 0 And jmlRealisasi = 0) Or app = "MD" Then
                        e.Item.BackColor = ColorTranslator.FromHtml("#F5F5F5")

                        e.Item.Attributes.Add("onmouseover", "javascript:this.style.backgroundColor='#ffd27a';this.focus;this.style.cursor='pointer';")
                        If e.Item.ItemType = ListItemType.Item Then
                            e.Item.Attributes.Add("onmouseout", "javascript:this.style.backgroundColor='#F5F5F5'")
                        Else
                            e.Item.Attributes.Add("onmouseout", "javascript:this.style.backgroundColor='#EEEEEE'")
                        End If

                        ' Origins with and without the MD prefix open the same sales page. The
                        ' origin itself is passed in app, together with the order number, proof
                        ' number, service location and transaction number.
                        Select Case app
                            Case "RI" : e.Item.Attributes.Add("onclick", "javascript:window.location.replace('" & UrlBase & "" & "/secure/transaksi/Pelayanan/PenjualanResep/PenjualanObatRI/resepri.aspx?nr=" & noreg & "&nb=" & nobukti & "&no=" & nojo & "&kl=" & kdLokasiLayan & "&nt=" & NoTransaksi & "&app=" & app & "')")
                            Case "MDRI" : e.Item.Attributes.Add("onclick", "javascript:window.location.replace('" & UrlBase & "" & "/secure/transaksi/Pelayanan/PenjualanResep/PenjualanObatRI/resepri.aspx?nr=" & noreg & "&nb=" & nobukti & "&no=" & nojo & "&kl=" & kdLokasiLayan & "&nt=" & NoTransaksi & "&app=" & app & "')")

                            Case "RJ" : e.Item.Attributes.Add("onclick", "javascript:window.location.replace('" & UrlBase & "" & "/secure/transaksi/Pelayanan/PenjualanResep/PenjualanObatRJ/reseprj.aspx?nr=" & noreg & "&nb=" & nobukti & "&no=" & nojo & "&kl=" & kdLokasiLayan & "&nt=" & NoTransaksi & "&app=" & app & "')")
                            Case "MDRJ" : e.Item.Attributes.Add("onclick", "javascript:window.location.replace('" & UrlBase & "" & "/secure/transaksi/Pelayanan/PenjualanResep/PenjualanObatRJ/reseprj.aspx?nr=" & noreg & "&nb=" & nobukti & "&no=" & nojo & "&kl=" & kdLokasiLayan & "&nt=" & NoTransaksi & "&app=" & app & "')")

                            Case "RD" : e.Item.Attributes.Add("onclick", "javascript:window.location.replace('" & UrlBase & "" & "/secure/transaksi/Pelayanan/PenjualanResep/PenjualanObatRD/reseprd.aspx?nr=" & noreg & "&nb=" & nobukti & "&no=" & nojo & "&kl=" & kdLokasiLayan & "&nt=" & NoTransaksi & "&app=" & app & "')")
                            Case "MDRD" : e.Item.Attributes.Add("onclick", "javascript:window.location.replace('" & UrlBase & "" & "/secure/transaksi/Pelayanan/PenjualanResep/PenjualanObatRD/reseprd.aspx?nr=" & noreg & "&nb=" & nobukti & "&no=" & nojo & "&kl=" & kdLokasiLayan & "&nt=" & NoTransaksi & "&app=" & app & "')")
                        End Select

                    End If
                Else
                    ' Rows without a registration number, such as appointments saved by
                    ' btnSaveApp, are always white and clickable whatever their order counts. They
                    ' pass the order number as NoApp to direct registration.
                    e.Item.BackColor = ColorTranslator.FromHtml("white")
                    e.Item.Attributes.Add("onmouseout", "javascript:this.style.backgroundColor='white'")
                    e.Item.Attributes.Add("onclick", "javascript:window.location.replace('" & UrlBase & "/secure/Transaksi/RegistrasiLangsung/RegistrasiLangsung.aspx?NoApp=" & nojo.Trim & "')")
                End If

        End Select
    End Sub

    Public Sub gridInformasiPasien_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles gridInformasiPasien.ItemCommand
        ' Every branch reads the order number from the row's "_lbtnNoOrder" label, so the row
        ' template must contain that label.
        Dim aksi As String = e.CommandName

        Select Case aksi
            Case "gridInformasiPasien_Edit"
                Dim NoJO As Label = CType(e.Item.FindControl("_lbtnNoOrder"), Label)
                Dim oOpen As Label = CType(e.Item.FindControl("_lblOpenOrder"), Label)
                Dim oJmlRealisasi As Label = CType(e.Item.FindControl("_lblJmlRealisasi"), Label)

                CommonFunction.ShowPanel(pnlEditWorkList, True)

                CommonFunction.FormatJam(Edit_txtJamRencana)

                ' The panel is shown and the hour box formatted before _OpenHD loads the order.
                ' The open-order count from the row label then enables or disables editing. CDec
                ' throws on an empty label.
                _OpenHD(NoJO.Text.Trim)

                CekOpenOrderJmlRealisasi(CDec(oOpen.Text.Trim))

            Case "Save"

                Dim _chk As Boolean
                _chk = CType(e.Item.FindControl("_chkValidasi"), CheckBox).Checked
                ' Marks the order as serviced only when its validation box is ticked. An unticked
                ' box makes this command do nothing, not even a rebind.
                If _chk = True Then
                    Dim oHD As New DRAVANIX.BussinessRules.WorkList
                    With oHD
                        .NoJO = CType(e.Item.FindControl("_lbtnNoOrder"), Label).Text.Trim

                        .IsServiced = True
                        .UsrUpdate = LoggedOnUserID.Trim
                        .UpdateHDIsServiced()
                    End With
                    oHD.Dispose()
                    oHD = Nothing

                    UpdateViewGridWorkList()
                End If
            Case "__AddNewRowAppointment"

                Dim NoJO As Label = CType(e.Item.FindControl("_lbtnNoOrder"), Label)

                CommonFunction.ShowPanel(pnlEditWorkListAppointment, True)

                ' The record-number picker hooks are attached when the panel opens, using
                ' txtNoRM's client id.
                lbtnNomorRekamMedis.Attributes.Add("OnClick", "showDialogRekamMedis('" + txtNoRM.ClientID + "');")
                txtNoRM.Attributes.Add("OnKeyDown", "HookKeyCode(urlbRekamMedis,document.getElementById('" + txtNoRM.ClientID + "').value,'" + txtNoRM.ClientID + "','nama');")

                Dim oHD As New DRAVANIX.BussinessRules.WorkList
                ' This number is only for display. btnSaveApp draws a new number when it saves.
                txtNoJO.Text = oHD.NewNoJO
                oHD.Dispose()
                oHD = Nothing
                tanggal = calTanggal.selectedDate
                ' Written month-first because btnSaveApp parses it with "MM-dd-yyyy".
                txtTglOrder.Text = Format(tanggal, "MM-dd-yyyy")
                ddlAsalPasienApp.SelectedIndex = 1

                CommonFunction.FormatJam(txtJamRencana)

                ' The unit code and the medical-support code both come from ddlPnjMedis. _OpenUnit
                ' with origin "MD" always returns an empty string, so only the medical-support
                ' name is filled in.
                txtKdUnit.Text = ddlPnjMedis.SelectedItem.Value.Trim
                txtNmUnit.Text = _OpenUnit("MD", txtKdUnit.Text.Trim).Trim

                txtKdPMedis.Text = ddlPnjMedis.SelectedItem.Value.Trim
                txtNmPMedis.Text = _OpenPMedis(txtKdPMedis.Text.Trim).Trim

                txtNoRM.Text = String.Empty
                txtNmPasien.Text = String.Empty
                txtMargaPasien.Text = String.Empty

                CommonFunction.SetDropDownLisToStdData(ddlJenisKelamin, "KDSEKS", False)

                calTglLahir.selectedDate = DateTime.Now
                txtTglLahir.Text = Format(DateTime.Now, "dd-MM-yyyy")
                HitungUmurApp()

                txtNoTelpon.Text = String.Empty
                txtNoHP.Text = String.Empty

                CommonFunction.Focus(Me, txtJamRencana.ClientID)

            Case "__deleteWorklist"
                Dim NoJO As Label = CType(e.Item.FindControl("_lbtnNoOrder"), Label)

                Dim oHD As New DRAVANIX.BussinessRules.WorkList
                With oHD
                    ' Deletes the header for the row's order number, then rebinds the worklist.
                    .NoJO = NoJO.Text.Trim

                    .DeleteHD()
                End With
                oHD.Dispose()
                oHD = Nothing

                UpdateViewGridWorkList()
            Case "_UpdateIsService"
                Dim NoJO As Label = CType(e.Item.FindControl("_lbtnNoOrder"), Label)
                Dim OpenUnit As Label = CType(e.Item.FindControl("_lblUnit"), Label)
                Dim oHD As New WorkListHD
                With oHD
                    .NoJO = NoJO.Text.Trim
                    ' Stores the negation of the checkbox's posted state, so a ticked box stores
                    ' False. The row's unit label and the selected medical-support code are passed
                    ' along with it.
                    .IsServiced = Not CType(e.Item.FindControl("grdRegHeader_chkDilayani"), CheckBox).Checked
                    .UsrUpdate = LoggedOnUserID.Trim
                    .UpdateisService(OpenUnit.Text.Trim, ddlPnjMedis.SelectedValue.Trim)
                End With
                oHD.Dispose()
                oHD = Nothing

                UpdateViewGridWorkList()
        End Select
    End Sub

#End Region

#Region "GRID Detail Order"

    Public Sub gridDetailOrder_OnItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
        ' For the row in edit mode, fills the status list from standard data "STATUSORDERMD".
        ' Selecting the current status happens in OnItemDataBound, where the row's data is
        ' available.
        If e.Item.ItemType = ListItemType.EditItem Then

            CommonFunction.SetUpdateCommandCausesValidation(gridDetailOrder, e.Item, False)

            Dim ddlStatus As DropDownList = CType(e.Item.FindControl("__ddlStatus"), DropDownList)

            CommonFunction.SetDropDownLisToStdData(ddlStatus, "STATUSORDERMD", False)
        End If
    End Sub

    Private Sub gridDetailOrder_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles gridDetailOrder.ItemCommand
        Dim aksi As String = e.CommandName

        Select Case aksi
            ' Opens appointment information in a new window for the row's date and the open
            ' order's medical-support code. CStr formats the date under the server culture.
            Case "__InfoAppointmentPMedis"
                Dim Tgl As calendarModule2 = CType(e.Item.FindControl("__calTglAppointment"), calendarModule2)

                If Not Tgl Is Nothing Then
                    Response.Write("<script language=javascript>window.open('" & UrlBase & "/secure/Transaksi/Appoitment/InformasiAppointmentAll.aspx?tgl=" & CStr(Tgl.selectedDate) & "&pnj=" & Edit_txtKdPMedis.Text.Trim & "',null,'" & "status=no,resizable=yes,toolbar=no,menubar=no,location=no;')</script>")
                End If
        End Select
    End Sub

    Public Sub gridDetailOrder_OnUpdateCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        Dim NoApp As Label = CType(e.Item.FindControl("_lblNoAppointment"), Label)
        Dim lblKdLayan As Label = CType(e.Item.FindControl("_lblKdLayan"), Label)
        Dim lblResep As Label = CType(e.Item.FindControl("_lblResep"), Label)
        Dim Tgl As calendarModule2 = CType(e.Item.FindControl("__calTglAppointment"), calendarModule2)
        Dim Jam As TextBox = CType(e.Item.FindControl("__txtJamAppointment"), TextBox)

        Dim ddlstatus As DropDownList = CType(e.Item.FindControl("__ddlStatus"), DropDownList)
        Dim ChkTutup As CheckBox = CType(e.Item.FindControl("_chkTutup"), CheckBox)
        Dim tglRealisasi As Label = CType(e.Item.FindControl("_lblTglRealisasi"), Label)

        ' Setting EditItemIndex to -1 ends edit mode. The rebind is what renders the grid without
        ' the edit row.
        gridDetailOrder.EditItemIndex = -1

        UpdateViewGridOrderDetail()
    End Sub

    Public Sub gridDetailOrder_OnCancelCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        ' Leaves edit mode, then looks at the last row of a fresh query. It is rejected only when
        ' in Added state, and if that was the only row on the page, the grid steps back one page.
        ' The query must return at least one row, or the index is -1.
        gridDetailOrder.EditItemIndex = -1

        Dim oHD As New DRAVANIX.BussinessRules.WorkList
        Dim dr As DataRow
        Dim dt As DataTable
        With oHD
            .NoJO = Edit_txtNoJO.Text.Trim

            dt = .SelectDTByNoJOEdit

        End With
        oHD.Dispose()
        oHD = Nothing

        dr = dt.Rows(dt.Rows.Count - 1)
        If dr.RowState = DataRowState.Added Then
            dr.RejectChanges()

            If gridDetailOrder.Items.Count = 1 Then
                gridDetailOrder.CurrentPageIndex = gridDetailOrder.CurrentPageIndex - 1
            End If
        End If

        UpdateViewGridOrderDetail()
    End Sub

    Public Sub gridDetailOrder_OnEditCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        ' A new edit index takes effect only on the next DataBind, so both grids are rebound.
        gridDetailOrder.EditItemIndex = e.Item.ItemIndex
        UpdateViewGridOrderDetail()
        UpdateViewGridWorkList()
    End Sub

    Public Sub gridDetailOrder_OnItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
        If e.Item.ItemType = ListItemType.EditItem Then
            CommonFunction.SetUpdateCommandCausesValidation(gridDetailOrder, e.Item, False)

            Dim ddlStatus As DropDownList = CType(e.Item.FindControl("__ddlStatus"), DropDownList)
            Dim lblKdStatus As Label = CType(e.Item.FindControl("_lblKdStatus"), Label)
            Dim JamApp As TextBox = CType(e.Item.FindControl("__txtJamAppointment"), TextBox)

            ' Focus goes to the status list, which is filled first. SelectListItem must come after
            ' the fill because it needs the items to exist.
            CommonFunction.Focus(Me, ddlStatus.ClientID)

            CommonFunction.SetDropDownLisToStdData(ddlStatus, "STATUSORDERMD", False)
            CommonFunction.SelectListItem(ddlStatus, lblKdStatus.Text.Trim)
        End If
    End Sub

#End Region

#End Region


#Region "BEGIN FUNGSI HITUNG UMUR"

    ''' <summary>
    ''' Derives the edit panel's age in years, months and days from Edit_txtTglLahir (dd-MM-yyyy) by
    ''' subtracting date parts and borrowing. When the date box is empty, the numbers already in the
    ''' age boxes are written back, and any non-numeric box becomes 0.
    ''' </summary>
    Private Sub HitungUmur()
        Dim tglLahir As Date
        Dim iTahun As Integer = CInt(IIf(IsNumeric(Edit_txtUmurTahun.Text), Edit_txtUmurTahun.Text, 0))
        Dim iBulan As Integer = CInt(IIf(IsNumeric(Edit_txtUmurBulan.Text), Edit_txtUmurBulan.Text, 0))
        Dim iHari As Integer = CInt(IIf(IsNumeric(Edit_txtUmurHari.Text), Edit_txtUmurHari.Text, 0))

        If Len(Trim(Edit_txtTglLahir.Text)) = 0 Then
            'hitung Tanggal Lahir
            Try
                tglLahir = DateSerial(Year(Now()) - iTahun, Month(Date.Now()), Day(Date.Now()))
            Catch ex As Exception

            End Try
        Else
            'hitung umur
            Try
                tglLahir = CommonFunction.CDate(Edit_txtTglLahir.Text.Trim(), "dd-MM-yyyy")
                iTahun = Year(Now()) - Year(tglLahir)
                iBulan = Month(Now()) - Month(tglLahir)
                iHari = Day(Now()) - Day(tglLahir)

                ' Day borrow: born on day 20 with today on day 5 gives -15. Adding the previous
                ' month's length (30 for a 30-day month) gives 15, and one month is taken away.
                If iHari < 0 Then
                    ' Subtracting today's day number from today's OA date lands on the last day of
                    ' the previous month, so Day of that date is the previous month's length.
                    iHari = iHari + Day(Date.FromOADate(Now.ToOADate - Day(Date.Now())))
                    iBulan = iBulan - 1
                End If

                ' Month borrow: born in month 9 with today in month 3 gives -6, which becomes 6
                ' with one year fewer.
                If iBulan < 0 Then
                    iBulan = iBulan + 12
                    iTahun = iTahun - 1
                End If
            Catch ex As Exception

            End Try


        End If

        Edit_txtUmurTahun.Text = Convert.ToString(iTahun)
        Edit_txtUmurBulan.Text = Convert.ToString(iBulan)
        Edit_txtUmurHari.Text = Convert.ToString(iHari)

    End Sub

    ''' <summary>
    ''' Runs the same calculation on the appointment panel's boxes. It is called after a patient
    ''' lookup and when a new appointment is opened.
    ''' </summary>
    Private Sub HitungUmurApp()
        Dim tglLahir As Date
        Dim iTahun As Integer = CInt(IIf(IsNumeric(txtUmurTahun.Text), txtUmurTahun.Text, 0))
        Dim iBulan As Integer = CInt(IIf(IsNumeric(txtUmurBulan.Text), txtUmurBulan.Text, 0))
        Dim iHari As Integer = CInt(IIf(IsNumeric(txtUmurHari.Text), txtUmurHari.Text, 0))

        If Len(Trim(txtTglLahir.Text)) = 0 Then
            'hitung Tanggal Lahir
            Try
                tglLahir = DateSerial(Year(Now()) - iTahun, Month(Date.Now()), Day(Date.Now()))
            Catch ex As Exception

            End Try
        Else
            'hitung umur
            Try
                tglLahir = CommonFunction.CDate(txtTglLahir.Text.Trim(), "dd-MM-yyyy")
                iTahun = Year(Now()) - Year(tglLahir)
                iBulan = Month(Now()) - Month(tglLahir)
                iHari = Day(Now()) - Day(tglLahir)

                If iHari < 0 Then
                    iHari = iHari + Day(Date.FromOADate(Now.ToOADate - Day(Date.Now())))
                    iBulan = iBulan - 1
                End If

                If iBulan < 0 Then
                    iBulan = iBulan + 12
                    iTahun = iTahun - 1
                End If
            Catch ex As Exception

            End Try


        End If

        txtUmurTahun.Text = Convert.ToString(iTahun)
        txtUmurBulan.Text = Convert.ToString(iBulan)
        txtUmurHari.Text = Convert.ToString(iHari)

    End Sub


#End Region

#Region "BEGIN CEK TGL DAN JAM APPOINTMENT AVAILABLE"
    Private Function IsAppointmentExists(ByVal TglRencanaRealisasi As Date, ByVal JamRencanaRealisasi As String) As Boolean
        Dim flag As Boolean = True
        Return flag
    End Function
    Private Function IsPenunjangTglJamAppointmentAvailable(ByVal TglRencanaRealisasi As Date, ByVal JamRencanaRealisasi As String) As Boolean
        Dim flag As Boolean = False
        Return flag
    End Function
    Private Function ValidasiJam(ByVal TglApp As Date, ByVal JamApp As String) As Boolean
        Dim oDate1 As Date = DateSerial(Year(DateTime.Now), Month(DateTime.Now), Microsoft.VisualBasic.DateAndTime.Day(Date.Now))

        Dim Jam As Integer
        Dim Menit As Integer
        Dim Sj As String
        Dim Sm As String

        If TglApp < oDate1 Then
            CommonFunction.MsgBox(Me, "Tanggal Appointment Tidak boleh lebih kecil dari tanggal hari ini.")
            ValidasiJam = False
            Exit Function
        End If

        If TglApp = oDate1 Then
            If Len(JamApp.Trim) > 0 Then
                If JamApp.Trim.Length >= 5 Then
                    Jam = CInt(JamApp.Trim.Substring(0, 2))
                    Menit = CInt(JamApp.Trim.Substring(3))

                    While Menit > 60
                        Menit = Menit - 60
                        Jam = Jam + 1
                        If Jam > 23 Then
                            Jam = 0
                        End If
                    End While

                    If Jam <= 9 Then
                        Sj = "0"
                    Else
                        Sj = String.Empty
                    End If

                    If Menit <= 9 Then
                        Sm = "0"
                    Else
                        Sm = String.Empty
                    End If

                    JamApp = Sj & Jam & ":" & Sm & Menit

                    Dim JamAppointment As Date = CDate(JamApp.Trim)
                    If JamAppointment > CDate(Date.Now.ToShortTimeString) Then
                        ValidasiJam = True
                    Else
                        CommonFunction.MsgBox(Me, "Jam Appointments Harus Lebih Besar Dari Jam Saat Ini")
                        ValidasiJam = False
                    End If
                Else
                    CommonFunction.MsgBox(Me, "Format Jam Yang Anda Masukkan Tidak Valid")
                    ValidasiJam = False
                End If
            Else
                CommonFunction.MsgBox(Me, "Jam Appointments Harus Diisi")
                ValidasiJam = False
            End If
        Else
            If TglApp > oDate1 Then
                ValidasiJam = True
            End If
        End If
    End Function
    Private Function CekTglJamAppointmentByPasien(ByVal TglApp As Date, ByVal JamApp As String, ByVal KdPMedis As String, ByVal NoRM As String, ByVal NamaPasien As String, ByVal TglLahir As Date) As Boolean
        Dim flag As Boolean = True
        Return flag
    End Function
    Private Function CekTglJamAppointment(ByVal TglApp As Date, ByVal JamApp As String, ByVal KdPMedis As String) As Boolean
        Dim flag As Boolean = True
        Return flag
    End Function
#End Region

#Region "BEGIN OPEN DAN CEK ORDER"
    Private Sub CekOpenOrderJmlRealisasi(ByVal JmlOpenOrder As Decimal)
        ' The hour, the location and the save button are enabled only when more than zero orders
        ' are open. A count of 0, or a negative one, locks the form.
        If JmlOpenOrder > 0 Then
            Edit_txtJamRencana.Enabled = True
            ddlLokasiPelayanan.Enabled = True
            Edit_btnSave.Enabled = True
        Else
            Edit_txtJamRencana.Enabled = False
            ddlLokasiPelayanan.Enabled = False
            Edit_btnSave.Enabled = False
        End If

    End Sub
#End Region

#Region "BEGIN UPDATE GRID"

    Private Sub UpdateViewGridWorkList()
        Dim oHD As New WorkListHD
        Dim dt As DataTable
        Dim Var As New DRAVANIX.Common.SetVar

        With oHD
            ' Lists orders for the date in calTanggal and the medical-support code stored as
            ' "kdpnjfarmasi" under prefix "RS_".
            .TglRencanaRealisasi = calTanggal.selectedDate
            .KdPMedis = Var.GetValue("kdpnjfarmasi", "RS_")
            ' For "MCU" the query runs without an origin filter and the rows are narrowed to App
            ' 'MCU' in a DataView. Every other choice passes the origin to the query itself.
            If ddlAsalPasien.SelectedItem.Value.Trim = "MCU" Then
                dt = .SelectByTglRencanaRealisasiKdPMedisAndOrApp("")
                Dim dView As New DataView(dt)
                dView.RowFilter = "App = 'MCU'"
                gridInformasiPasien.DataSource = dView

            Else
                dt = .SelectByTglRencanaRealisasiKdPMedisAndOrApp(ddlAsalPasien.SelectedItem.Value.Trim)
                gridInformasiPasien.DataSource = dt.DefaultView
            End If
        End With

        gridInformasiPasien.DataBind()
        ' Both branches set a DataView as the source, so this cast holds. The view's Count
        ' reflects the MCU row filter.
        Dim dvWorkList As DataView = CType(gridInformasiPasien.DataSource, DataView)

        txtTotalPasien.Text = " " & dvWorkList.Count

        oHD.Dispose()
        oHD = Nothing

        ' TotalWorkList must run after DataBind and after txtTotalPasien is written, since it
        ' reads both. The fresh, unsorted view then replaces the one in session, so a column sort
        ' is not kept across this rebind.
        TotalWorkList()

        'Save Value to Session Object
        Session("DictatedDV") = dvWorkList

    End Sub

    Private Sub UpdateViewGridOrderDetail()
        ' Binds the detail grid for whatever number is in Edit_txtNoJO, so callers must fill or
        ' clear that box first.
        Dim oHD As New DRAVANIX.BussinessRules.WorkList
        Dim dt As DataTable
        With oHD
            .NoJO = Edit_txtNoJO.Text.Trim

            dt = .SelectDTByNoJOEdit

            gridDetailOrder.DataSource = dt.DefaultView
            gridDetailOrder.DataBind()
        End With
        oHD.Dispose()
        oHD = Nothing
    End Sub

#End Region

    Private Sub InitializeComponent()

    End Sub

    Private Sub InsertScriptHitungUmur()
        ' Builds the age script from the calendar and the three age boxes, and registers it once
        ' per page under "_scriptUpdateUmur". The check makes repeated calls harmless.
        Dim sb As System.Text.StringBuilder = CommonFunction.InsertScriptHitungUmur(calTglLahir, txtUmurTahun, txtUmurBulan, txtUmurHari)

        If Page.IsClientScriptBlockRegistered("_scriptUpdateUmur") = False Then
            Page.RegisterClientScriptBlock("_scriptUpdateUmur", sb.ToString)
        End If
    End Sub

End Class
End Namespace
