' Serves the page events of a prescription sale screen, with records opened through "RI_"
' registration data. Page_Load reads two settings and checks module access on every request. On
' the first request only, it sets up the toolbar and panels, reads the query string, opens the
' records that string names and wires the client-side dialog buttons. Later postbacks are driven
' by TextChanged and CheckedChanged handlers, each of which reloads the fields that depend on the
' edited control.
#Region " Imports "

Imports System.Data
Imports DRAVANIX.Web.CommonFunction
Imports System.Web.UI.WebControls
Imports System.Web.UI

#End Region

Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.PenjualanObatRI
Partial Public Class resepri
    Inherits PageBase

#Region " Page member variables/constants"

#End Region

#Region " Page Events"

<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim myScriptStr As New Text.StringBuilder
        Dim vsetvar As New DRAVANIX.Common.SetVar
        ' Both values are read before the postback exit, so they are refreshed on every request.
        ' CBool throws if the stored "nobuktipnj" value cannot be converted to Boolean.
        _kdpnjfm = vsetvar.GetValue("kdpnjfarmasi", "RS_")
        _fnobuktipnj = CBool(vsetvar.GetValue("nobuktipnj", "RI_"))
        vsetvar = Nothing

        'Security control
        If Not Me(Me.MODULE_ID) Then
            ' This check also comes before the postback exit, so postbacks are refused too
            ' whenever Me(MODULE_ID) is False.
            Throw New Exception("ACCESS DENIED<br/>You might not have permission to view this directory or page.<br/>If you believe you should be able to view this directory or page, please contact your System Administrator.")
        End If

        ' On a postback everything below is skipped, including the toolbar setup, the dialog
        ' handlers and GetEtiketList, so those run only on the first request.
        If IsPostBack Then
            Exit Sub 'This is not the first time processing this page (Happen if this page PostBack to itself.)
        End If

        'Set CSSToolbar properties
        Me.CSSToolbar.UserGroupID = LoggedOnUserGroupID
        Me.CSSToolbar.MenuID = Me.MODULE_ID.Trim

        'Set visibility of toolbar button based on its security level
        setToolbarVisibleButton()

        ' Both panels start hidden on the first request, whatever the query string holds.
        ShowPanel(Me.PanelROPAddNewRow, False)
        ShowPanel(Me.PanelPilihResep, False)

        'Call ReadQueryString.  Initialize member variables using the provided query strings.
        Dim hasOpenTransaction As Boolean = Me.ReadQueryString()

        'Prepare Screen using member variables
        Me.prepareScreen()

        'Special handling
        If hasOpenTransaction Then
            ' The same _nobuktiri value fills both txtNoBuktiRi and txtNoBuktiMD.
            Me.txtNoBuktiRi.Text = _nobuktiri.Trim
            Me.txtNoBuktiMD.Text = _nobuktiri.Trim
            Me.txtNoJO.Text = _nojo.Trim
            Me.txtKdLayan.Text = _kdlayan.Trim

            ' The registration is opened through _nobuktiri only when that value is non-empty and
            ' OpenByNobukti is True; OpenResep follows it.
            If Len(_nobuktiri.Trim) > 0 AndAlso Me.OpenByNobukti = True Then
                Me._OpenRegistrasiRI()
                OpenResep()
            End If

            If Len(_noresep.Trim) > 0 Then
                Me.txtNoResep.Text = _noresep.Trim
                ' This follows the same sequence as txtNoResep_TextChanged: open the prescription,
                ' fill its number, set the toolbar, refresh the grid.
                _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord, "", False)
                txtNoBuktiResep.Text = _OpenNomorfmUtama()
                Me._initToolbarAfterOpen()

                Me.UpdateViewGridResep()
            End If

            ' When both _nobuktiri and _noreg are supplied, _OpenRegistrasiRI can run twice on one
            ' request.
            If Len(_noreg.Trim) > 0 Then
                txtNoReg.Text = _noreg
                Me._OpenRegistrasiRI()
            End If

            ' The banner reads txtNoReg and txtNoJO after all the opens above, so it shows
            ' whatever values they left in those boxes.
            Me.PatientBanner.RegistrationNo = txtNoReg.Text.Trim
            Me.PatientBanner.AppID = "RI_"
            Me.PatientBanner.JobOrderNo = txtNoJO.Text.Trim
            Me.PatientBanner.GetPatientBannerInformation()
        End If

        ' txtNoReg is read in the browser at click time, so the dialog gets the box's current
        ' value, not the value rendered by the server.
        lbtnNoResep.Attributes.Add("OnClick", "ShowDialogResepRI('" & Me.txtNoResep.ClientID & "', document.getElementById('" & Me.txtNoReg.ClientID & "').value);")

        lbtnKodeInstansi.Attributes.Add("OnClick", "ShowDialogPerusahaan('" & Me.lblKodePerusahaan.ClientID & "');")

        lbtnDokter.Attributes.Add("OnClick", "ShowDialogDokter('" & Me.txtKodeDokter.ClientID & "');")

        lbtnKodeGudang.Attributes.Add("OnClick", "ShowDialogGudang('" & Me.txtKodeGudang.ClientID & "');")

        ' The item dialog receives the warehouse code and the selected location as they stand when
        ' the button is clicked.
        lbtnKodeBarang.Attributes.Add("OnClick", "sDlgBrgByGL('" & Me.AddNewRow_txtKodeBarang.ClientID & "',document.getElementById('" & Me.txtKodeGudang.ClientID & "').value,document.getElementById('" & Me.ddlLokasi.ClientID & "').value);")

        ' The substitute dialog also receives the item code currently typed in
        ' AddNewRow_txtKodeBarang.
        lbtnSubsBarang.Attributes.Add("OnClick", "sDlgBrgBySubstitusi('" & Me.AddNewRow_txtSubsBarang.ClientID & "',document.getElementById('" & Me.AddNewRow_txtKodeBarang.ClientID & "').value,document.getElementById('" & Me.txtKodeGudang.ClientID & "').value,document.getElementById('" & Me.ddlLokasi.ClientID & "').value);")

        lbtnAturanPakai.Attributes.Add("OnClick", "ShowDialogAturan('" & Me.AddNewRow_txtAturanPakai.ClientID & "');")

        ' Returning the result of checksubmit lets the script cancel the postback when it returns
        ' false.
        btnAddNewRow.Attributes.Add("OnClick", "return checksubmit();")
        GetEtiketList()
    End Sub

    Private Sub txtKodeInstansi_TextChanged(ByVal Sender As Object, ByVal e As System.EventArgs) Handles lblKodePerusahaan.TextChanged
        ' The company name label is filled from the code now in lblKodePerusahaan.
        _OpenInstansi(lblKodePerusahaan, lblPerusahaan)
    End Sub

    Private Sub rbtnTipe_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNewRow_rbtnSatuan.CheckedChanged, AddNewRow_rbtnKadar.CheckedChanged
        ' One handler serves both radio buttons, so CekSatuan runs whichever of them changes.
        CekSatuan()
    End Sub

    Private Sub AddNewRow_txtJumlahObat_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNewRow_txtJumlahObat.TextChanged
        ' The row result is recomputed first, then the detail total.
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
        Select Case e.Item.ItemType
            Case ListItemType.AlternatingItem, ListItemType.Item
                ' Header and footer rows fall outside the Select. FindControl returns Nothing when
                ' a row has no such button, hence the check.
                ibtnDelete = e.Item.FindControl("__ibtnDelete")
                If Not ibtnDelete Is Nothing Then
                    ' The confirmation's return value lets the browser cancel the delete postback.
                    ibtnDelete.Attributes.Add("OnClick", "javascript:return dlgDeleteRecordInGrid();")
                End If
        End Select
    End Sub

    Private Sub txtNoResep_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNoResep.TextChanged
        ' The prescription is opened before the registration, so txtNoReg holds the number the
        ' banner below will use.
        Me._Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord, "", False)
        _OpenRegistrasiRI()

        Me.PatientBanner.RegistrationNo = txtNoReg.Text.Trim
        Me.PatientBanner.AppID = "RI_"
        Me.PatientBanner.JobOrderNo = txtNoJO.Text.Trim
        Me.PatientBanner.GetPatientBannerInformation()

        txtNoBuktiResep.Text = Me._OpenNomorfmUtama()
        Me._initToolbarAfterOpen()
        UpdateViewGridResep()
    End Sub

    Private Sub txtNoBuktiResep_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNoBuktiResep.TextChanged

    End Sub

    Private Sub txtKodeGudang_TextChanged(ByVal Sender As Object, ByVal e As System.EventArgs) Handles txtKodeGudang.TextChanged
        _OpenGudang()
        ' The location list is rebuilt for the new warehouse code.
        CommonFunction.SetDropDownLisToLokasi(ddlLokasi, txtKodeGudang.Text.Trim, False)

    End Sub

    Private Sub ddlLokasi_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ddlLokasi.SelectedIndexChanged
        ' The stock text is recomputed for the current item at the chosen warehouse and location.
        AddNewRow_QtyStock.Text = CommonFunction.StockText(AddNewRow_txtKodeBarang.Text, txtKodeGudang.Text, ddlLokasi.SelectedItem.Value)
    End Sub

    Private Sub AddNewRow_txtKodeBarang_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNewRow_txtKodeBarang.TextChanged
        'Cek Item Substitusi
        If Len(AddNewRow_txtKodeBarang.Text) > 0 Then
            Dim cSubsObat As New DRAVANIX.BussinessRules.SubstitusiObat
            cSubsObat.KdBarang = AddNewRow_txtKodeBarang.Text.Trim
            ' If the item has any substitution rows for this registration, only the substitute
            ' panel is shown and the item is not opened here. Otherwise the panel is hidden and
            ' the item is opened directly, passing the cito checkbox state.
            If cSubsObat.CekItemSubstitusi(txtNoReg.Text.Trim, "RI_").Rows.Count > 0 Then
                CommonFunction.ShowPanel(PanelSubsObat, True)
            Else
                CommonFunction.ShowPanel(PanelSubsObat, False)
                _OpenItem(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord, AddNewRow_txtKodeBarang.Text.Trim, True, AddNewRow_chkCito.Checked, True)
            End If
            ' The substitution object is disposed after either branch.
            cSubsObat.Dispose()
            cSubsObat = Nothing
        Else
            ' An empty item code resets the new-row fields to their defaults.
            AddNewRow_lblNamaBarang.Text = String.Empty
            lblKadar.Text = "0"
            lblKdSatuan.Text = String.Empty
            lblSatuanKc.Text = String.Empty
            lblPotong.Text = "0"

            AddNewRow_rbtnSatuan.Enabled = True
            AddNewRow_rbtnKadar.Enabled = True
            ' The unit radio button is selected by default, and both options are re-enabled.
            AddNewRow_rbtnSatuan.Checked = True
            AddNewRow_rbtnKadar.Checked = False

            AddNewRow_txtJumlahObat.Text = "0.00"
            AddNewRow_txtJumlahR.Enabled = True
            AddNewRow_txtJumlahR.Text = "0.00"

            AddNewRow_Satuan.Text = String.Empty
            AddNewRow_Satuan_code.Text = String.Empty

            AddNewRow_txtDiskon.Text = "0.00"
            chkdiskon.Checked = False
            ' The discount field is locked and chkdiskon is cleared, so the discount stays at zero
            ' until the box is checked again.
            AddNewRow_txtDiskon.ReadOnly = True

            AddNewRow_txtHarga.Text = "0.00"
            AddNewRow_txtSelisih.Text = "0.00"

            AddNewRow_txtJumlahR.Text = "0.00"
            AddNewRow_Hasil.Text = "0.00"
            AddNewRow_txtTotal.Text = "0.00"

            AddNewRow_txtHpr.Text = "0.00"
            AddNewRow_txtHargaDsr.Text = "0.00"
            AddNewRow_txtMarkUp.Text = "0.00"
            AddNewRow_txtCoverage.Text = "0.00"
        End If
    End Sub

End Class
End Namespace
