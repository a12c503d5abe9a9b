#Region " Imports "

Imports System.Data
Imports System.Web.UI.WebControls
Imports System.Web.UI

#End Region

Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.PenjualanObatRD
Partial Public Class reseprd
    Inherits PageBase

#Region " Page Events"

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Setup runs in a fixed order: toolbar and access check first, then the query string, then the
    ''' screen and registration, then the prescription. Only after those come the client-side dialog
    ''' hooks.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' All of the setup below, including the OnClick attributes added to the lookup buttons,
        ' runs only on the first request.
        If IsPostBack Then
            Exit Sub 'This is not the first time processing this page (Happen if this page PostBack to itself.)
        End If

        'Set CSSToolbar properties
        Me.CSSToolbar.UserGroupID = LoggedOnUserGroupID
        Me.CSSToolbar.MenuID = Me.MODULE_ID.Trim

        'Set visibility of toolbar button based on its security level
        setToolbarVisibleButton()

        'Security control
        If Not Me(Me.MODULE_ID) Then
            ' A user group without rights to MODULE_ID gets an exception before the query string
            ' is read or any record is loaded.
            Throw New Exception(CommonFunction.MSG_ACCESS_DENIED)
        End If

        ' Both panels start hidden on the first load.
        ShowPanel(Me.PanelROPAddNewRow, False)
        ShowPanel(Me.PanelPilihResep, False)

        'Call ReadQueryString.  Initialize member variables using the provided query strings.
        Dim hasOpenTransaction As Boolean = Me.ReadQueryString()

        'Prepare Screen using member variables
        Me.prepareScreen()
        ' The first call uses the fields that prepareScreen filled. It is called again below after
        ' an open transaction has been loaded.
        _OpenRegistrasi()

        ' Both transaction numbers get the same value, and the job order and service code come
        ' from the query-string members. OpenResep below reads these textboxes as its keys.
        If hasOpenTransaction Then
            Me.txtNoBuktiRd.Text = _nobukti.Trim
            Me.txtNoBuktiMD.Text = _nobukti.Trim
            Me.txtNoJO.Text = _nojo.Trim
            Me.txtKdLayan.Text = _kdlayan.Trim

            ' The registration is reopened and the prescription text loaded only when the
            ' transaction was found.
            If Me.OpenByNobukti() Then
                _OpenRegistrasi()
                OpenResep()
            End If
        End If

        ' A prescription number opens that prescription; _Open also refreshes the grid and the
        ' patient banner.
        If Len(_noresep.Trim) > 0 Then
            ' The prescription number from the query string goes into the textbox first, because
            ' _Open is called with an empty key and the textbox holds the number.
            Me.txtNoResep.Text = _noresep.Trim
            _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord, "", False)
            If IsPosting() Then TutupSementara()
        Else
            ' With no prescription number, the banner is filled from the registration and job
            ' order textboxes under application id "RD_".
            Me.PatientBanner.RegistrationNo = txtNoReg.Text.Trim
            Me.PatientBanner.AppID = "RD_"
            Me.PatientBanner.JobOrderNo = txtNoJO.Text.Trim
            Me.PatientBanner.GetPatientBannerInformation()
        End If

        lbtnNoResep.Attributes.Add("OnClick", "ShowDialogResepRD('" & Me.txtNoResep.ClientID & "');")
        lbtnKodeInstansi.Attributes.Add("OnClick", "ShowDialogPerusahaan('" & Me.lblKodePerusahaan.ClientID & "');")
        lbtnDokter.Attributes.Add("OnClick", "ShowDialogDokter('" & Me.txtKodeDokter.ClientID & "');")
        lbtnKodeGudang.Attributes.Add("OnClick", "ShowDialogGudang('" & Me.txtKodeGudang.ClientID & "');")
        ' The item dialog reads the current warehouse code and location value in the browser when
        ' clicked, not the values the server had when it rendered the page.
        lbtnKodeBarang.Attributes.Add("OnClick", "sDlgBrgByGL('" & Me.AddNewRow_txtKodeBarang.ClientID & "',document.getElementById('" & Me.txtKodeGudang.ClientID & "').value,document.getElementById('" & Me.ddlLokasi.ClientID & "').value);")
        ' The substitute dialog also passes the item code typed so far, so substitutes are looked
        ' up for that item.
        lbtnSubsBarang.Attributes.Add("OnClick", "sDlgBrgBySubstitusi('" & Me.AddNewRow_txtSubsBarang.ClientID & "',document.getElementById('" & Me.AddNewRow_txtKodeBarang.ClientID & "').value,document.getElementById('" & Me.txtKodeGudang.ClientID & "').value,document.getElementById('" & Me.ddlLokasi.ClientID & "').value);")
        lbtnAturanPakai.Attributes.Add("OnClick", "ShowDialogAturan('" & Me.AddNewRow_txtAturanPakai.ClientID & "');")
        ' When checksubmit returns false, the return cancels the postback, so no row is added.
        btnAddNewRow.Attributes.Add("OnClick", "return checksubmit();")
        GetEtiketList()
    End Sub

#End Region

#Region " Control Events"

    Private Sub lblKodePerusahaan_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblKodePerusahaan.TextChanged
        _OpenInstansi(lblKodePerusahaan, lblPerusahaan)
    End Sub

    ''' <summary>
    ''' Both the unit and the strength radio buttons share this handler, so either change rechecks
    ''' the unit.
    ''' </summary>
    Private Sub rbtnTipe_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNewRow_rbtnSatuan.CheckedChanged, AddNewRow_rbtnKadar.CheckedChanged
        CekSatuan()
    End Sub

    Private Sub AddNewRow_txtJumlahObat_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNewRow_txtJumlahObat.TextChanged
        ' The line result is recalculated before the total.
        HitungHasil()
        hitungTotaldt()
    End Sub

    Private Sub AddNewRow_txtJumlahR_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNewRow_txtJumlahR.TextChanged
        _HitungEmbalaceR()
    End Sub

    Private Sub AddNewRow_txtJumlahO_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNewRow_txtJumlahO.TextChanged
        _HitungEmbalaceO()
    End Sub

    Private Sub gridResep_ItemCreated(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridResep.ItemCreated
        Dim ibtnDelete As ImageButton
        ' Header, footer and separator rows are skipped, so only data rows get the delete
        ' confirmation.
        Select Case e.Item.ItemType
            Case ListItemType.AlternatingItem, ListItemType.Item
                ibtnDelete = e.Item.FindControl("__ibtnDelete")
                ' The null check covers rows whose template has no delete button.
                If Not ibtnDelete Is Nothing Then
                    ibtnDelete.Attributes.Add("OnClick", "javascript:return dlgDeleteRecordInGrid();")
                End If
        End Select
    End Sub

    Private Sub txtNoResep_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNoResep.TextChanged
        ' _Open reads the registration of the prescription and refreshes the grid and the banner.
        _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord, "", False)
        If IsPosting() Then TutupSementara()
    End Sub

    Private Sub txtKodeGudang_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKodeGudang.TextChanged
        _OpenGudang()
        ' The location list is rebuilt from the new warehouse code.
        CommonFunction.SetDropDownLisToLokasi(ddlLokasi, txtKodeGudang.Text.Trim, False)
    End Sub

    Private Sub ddlLokasi_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ddlLokasi.SelectedIndexChanged
        ' Stock is shown for the item code at the chosen warehouse and location.
        AddNewRow_QtyStock.Text = CommonFunction.StockText(AddNewRow_txtKodeBarang.Text, txtKodeGudang.Text, ddlLokasi.SelectedItem.Value)
    End Sub

    Private Sub AddNewRow_txtKodeBarang_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNewRow_txtKodeBarang.TextChanged
        'Cek Item Substitusi
        If Len(AddNewRow_txtKodeBarang.Text) > 0 Then
            Dim cSubsObat As New DRAVANIX.BussinessRules.SubstitusiObat
            cSubsObat.KdBarang = AddNewRow_txtKodeBarang.Text.Trim
            ' When the item has substitutes for this registration under "RD_", the panel is shown
            ' and the item is not loaded yet. Choosing a substitute then loads it through
            ' AddNewRow_txtSubsBarang_TextChanged.
            If cSubsObat.CekItemSubstitusi(txtNoReg.Text.Trim, "RD_").Rows.Count > 0 Then
                CommonFunction.ShowPanel(PanelSubsObat, True)
            Else
                CommonFunction.ShowPanel(PanelSubsObat, False)
                _OpenItem(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord, AddNewRow_txtKodeBarang.Text.Trim, True, AddNewRow_chkCito.Checked, True)
            End If
            ' The lookup object is disposed on both branches before leaving.
            cSubsObat.Dispose()
            cSubsObat = Nothing
        Else
            ClearItemFields()
        End If
    End Sub

    Private Sub AddNewRow_txtSubsBarang_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNewRow_txtSubsBarang.TextChanged
        ' The check is on the item code box, while the lookup uses the substitute item text.
        If Len(AddNewRow_txtKodeBarang.Text) > 0 Then
            ' The substitute code is loaded with the current Cito flag, just as a direct item code
            ' is.
            _OpenItem(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord, AddNewRow_txtSubsBarang.Text.Trim, True, AddNewRow_chkCito.Checked, True)
        Else
            ClearItemFields()
        End If
    End Sub

    ''' <summary>
    ''' Back to no item: unit mode, discount off and locked, every amount 0.00.
    ''' </summary>
    Private Sub ClearItemFields()
        AddNewRow_lblNamaBarang.Text = String.Empty
        lblKadar.Text = "0"
        lblKdSatuan.Text = String.Empty
        lblSatuanKc.Text = String.Empty
        lblPotong.Text = "0"

        ' Both radio buttons are re-enabled so that the next item can pick either mode.
        AddNewRow_rbtnSatuan.Enabled = True
        AddNewRow_rbtnKadar.Enabled = True
        AddNewRow_rbtnSatuan.Checked = True
        AddNewRow_rbtnKadar.Checked = False
        AddNewRow_txtJumlahObat.Text = "0.00"

        AddNewRow_txtJumlahR.Enabled = True
        AddNewRow_txtJumlahR.Text = "0.00"
        AddNewRow_Satuan.Text = String.Empty
        AddNewRow_Satuan_code.Text = String.Empty
        AddNewRow_txtDiskon.Text = "0.00"
        chkDiskon.Checked = False
        ' Read-only discount matches the unchecked discount box set just above.
        AddNewRow_txtDiskon.ReadOnly = True

        AddNewRow_txtHarga.Text = "0.00"
        AddNewRow_txtSelisih.Text = "0.00"
        AddNewRow_Hasil.Text = "0.00"
        AddNewRow_txtTotal.Text = "0.00"
        AddNewRow_txtHpr.Text = "0.00"
        AddNewRow_txtHargaDsr.Text = "0.00"
        AddNewRow_txtMarkUp.Text = "0.00"
        AddNewRow_txtCoverage.Text = "0.00"
    End Sub

    ''' <summary>
    ''' Expects a DataView already stored under DictatedDV. An empty sortExpression rebinds it in
    ''' its current order.
    ''' </summary>
    Private Sub BindDataGrid(ByVal sortExpression As String)
        Dim dtView As DataView

        ' DirectCast does not convert, so the session entry must really be a DataView.
        dtView = DirectCast(Session("DictatedDV"), DataView)

        ' The sorted view is stored back. For example, BindDataGrid("KdBarang DESC") followed by
        ' BindDataGrid("") keeps the descending order.
        If sortExpression.Length > 0 Then
            dtView.Sort = sortExpression
            Session("DictatedDV") = dtView
        End If

        gridResep.DataSource = dtView
        gridResep.DataBind()
    End Sub

#End Region

#Region " Printer Cetak Langsung "

    ''' <summary>
    ''' Response.Write puts the script into the response, so the print window opens when the browser
    ''' loads the reply. The host is taken from the current request, with a fixed path.
    ''' </summary>
    Private Sub PrintCetakNotaResep_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintCetakNotaResep.Click
        ' Nothing is printed until a prescription number exists.
        If Len(txtNoResep.Text) > 0 Then
            ' URL-encoded for the query string first, then JavaScript-encoded for the script literal.
            Response.Write("<script language=javascript>window.open('http://" + Context.Request.Url.Host + "/prohms/rj_print/FM/CetakNotaResepRD.aspx?noresep=" & Global.System.Web.HttpUtility.JavaScriptStringEncode(Global.System.Web.HttpUtility.UrlEncode(txtNoResep.Text)) & "','_CetakNotaResepRD','left=400,top=100,height=200,width=400,status=no,resizable=no,scrollbars=no,toolbar=no,location=no,menubar=no')</script>")
        End If
    End Sub

    Private Sub btnRightPanelPrintEtiket_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnRightPanelPrintEtiket.Click
        ' Label printing runs only when the DirectPrint setting for "RS_" is exactly "1"; the
        ' selected value of rdbEtiket is the printer address.
        If DRAVANIX.Common.Methods.GetSettingParameter("DirectPrint", "RS_") = "1" Then
            ' The label printer object is created only when direct printing is enabled, and it is
            ' disposed right after the labels are generated.
            Dim oClass As New DRAVANIX.Web.secure.transaksi.PrintOtomatis
            ' UrlEncode would turn "R/01 A" into "R%2f01+A" in the print link above. Here the
            ' trimmed number is passed as-is, together with "RD_".
            oClass.GenerateEtiket(txtNoResep.Text.Trim, "RD_", rdbEtiket.SelectedValue.Trim)
            oClass.dispose()
        End If
    End Sub

#End Region

End Class
End Namespace
