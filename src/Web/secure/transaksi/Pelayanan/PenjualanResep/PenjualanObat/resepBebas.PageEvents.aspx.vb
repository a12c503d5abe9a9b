' Code-behind event handlers for a free (walk-in) prescription sale screen. Page_Load runs once
' per first request: it checks module access, hides the add-row and prescription-picker panels,
' prepares the screen and wires client-side lookup dialogs. Later postbacks come through control
' change events. These reload the prescription, patient, doctor, warehouse, institution or item
' from their codes, keep the birth date and the age fields (years, months, days) consistent with
' each other, and show or hide panels for the institution, employee and substitution sections.
' Totals, packaging charges and unit handling are delegated to helper methods such as HitungHasil,
' hitungTotaldt and CekSatuan.
Imports System.Web.UI.WebControls
Imports Telerik.Web.UI
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports DRAVANIX.BussinessRules
Imports DRAVANIX.Common

Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.PenjualanObat
Partial Class resepBebas
    Inherits PageBase

#Region " Web Form Designer Generated Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub


    ''' <summary>
    ''' Runs the empty designer initializer before the page loads.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        InitializeComponent()
    End Sub

#End Region

#Region " Page Events Handler "

    ''' <summary>
    ''' All setup below runs only on the first request; postbacks keep control state and attributes
    ''' through view state.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Returning early on postback keeps the setup from running again and resetting panels,
        ' dropdowns and dialog wiring while the user is editing.
        If IsPostBack Then Return
        'menu
        CSSToolbar.UserGroupID = Me.LoggedOnUserGroupID
        ' The toolbar gets the user group and module so it can decide which buttons to show,
        ' before the access check rejects the request.
        CSSToolbar.MenuID = MODULE_ID.Trim
        setToolbarVisibleButton()
        ' Raises an access-denied exception when the logged-on user lacks rights to this module,
        ' so none of the remaining setup runs.
        If Not Me(MODULE_ID) Then
            Throw New Exception(CommonFunction.MSG_ACCESS_DENIED)
        End If
        ' Both the add-row panel and the prescription picker start hidden; other handlers show
        ' them later.
        ShowPanel(PanelROPAddNewRow, False)
        ShowPanel(PanelPilihResep, False)
        prepareScreen()
        ' Called again after prepareScreen so the button visibility matches the state
        ' prepareScreen leaves behind.
        setToolbarVisibleButton()

        'memuculkan form rsp bebas, dokter, aturan pakai, gudang, barang, instansi
        lbtnNoResep.Attributes.Add("OnClick", "ShowDialogRspBebas('" & txtNoResep.ClientID & "');")
        ' Each lookup link opens a client dialog and passes the client ID of the textbox that
        ' receives the chosen code.
        lbtnDokter.Attributes.Add("OnClick", "ShowDialogDokter('" & txtKodeDokter.ClientID & "');")
        lbtnAturanPakai.Attributes.Add("OnClick", "ShowDialogAturan('" & AddNewRow_txtAturanPakai.ClientID & "');")
        lbtnKodeGudang.Attributes.Add("OnClick", "ShowDialogGudang('" & txtKodeGudang.ClientID & "');")
        ' Warehouse and location values are read in the browser at click time, so the item dialog
        ' filters by whatever is selected at that moment, not at page load.
        lbtnKodeBarang.Attributes.Add("OnClick", "sDlgBrgByGL('" & AddNewRow_txtKodeBarang.ClientID & "',document.getElementById('" & txtKodeGudang.ClientID & "').value,document.getElementById('" & ddlLokasi.ClientID & "').value);")
        ' The substitution dialog also receives the currently typed item code, so substitutes are
        ' looked up for that item within the same warehouse and location.
        lbtnSubsBarang.Attributes.Add("OnClick", "sDlgBrgBySubstitusi('" & AddNewRow_txtSubsBarang.ClientID & "',document.getElementById('" & AddNewRow_txtKodeBarang.ClientID & "').value,document.getElementById('" & txtKodeGudang.ClientID & "').value,document.getElementById('" & ddlLokasi.ClientID & "').value);")
        lbtnKodeInstansi.Attributes.Add("OnClick", "ShowDialogPerusahaan('" & txtKodeInstansi.ClientID & "');")
        lbtnNIP.Attributes.Add("OnClick", "showDialogPegawai('" & txtNIP.ClientID & "');")
        ' Pressing keys in the employee number box goes through HookKeyCode with the typed value
        ' and the target ID, alongside the dialog button.
        txtNIP.Attributes.Add("OnKeyDown", "HookKeyCode(urlbPegawai,document.getElementById('" & txtNIP.ClientID & "').value,'" & txtNIP.ClientID & "','nopegawai');")
        ' Fills the prescription-type dropdown from standard data of group TipeResep.
        SetDropDownLisToStdData(ddlTipePenjualanResep, "TipeResep", True)

        'menampilkan form pencarian
        lbtnNoRM.Attributes.Add("OnClick", "showDialogRekamMedis('" & txtNoRM.ClientID & "');")
        ' Same key hook for the medical record number box, using the record lookup.
        txtNoRM.Attributes.Add("OnKeyDown", "HookKeyCode(urlbRekamMedis,document.getElementById('" & txtNoRM.ClientID & "').value,'" & txtNoRM.ClientID & "','nama');")

        ' The MRN textbox mask comes from the shared format, so typed numbers match stored
        ' records.
        txtNoRM.Mask = Methods.FormatMRN()

        'Load DropDown Etiket
        Me.GetEtiketList()

    End Sub

#End Region


    ''' <summary>
    ''' Both unit radio buttons share one handler, so toggling either runs CekSatuan.
    ''' </summary>
    Private Sub rbtnTipe_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddNewRow_rbtnSatuan.CheckedChanged, AddNewRow_rbtnKadar.CheckedChanged
        CekSatuan()
    End Sub

    ''' <summary>
    ''' Changing the drug quantity recalculates the row result first and then the overall total, in
    ''' that order.
    ''' </summary>
    Private Sub AddNewRow_txtJumlahObat_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNewRow_txtJumlahObat.TextChanged
        HitungHasil()
        hitungTotaldt()
    End Sub

    Private Sub AddNewRow_txtJumlahR_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNewRow_txtJumlahR.TextChanged
        _HitungEmbalaceR()
    End Sub

    Private Sub AddNewRow_txtJumlahO_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNewRow_txtJumlahO.TextChanged
        _HitungEmbalaceO()
    End Sub

    ''' <summary>
    ''' Adds a client-side confirmation to each data row's delete button; a false return from
    ''' dlgDeleteRecordInGrid cancels the postback.
    ''' </summary>
    Private Sub gridResep_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridResep.ItemCreated
        Select Case e.Item.ItemType
            Case ListItemType.AlternatingItem, ListItemType.Item
                Dim ibtnDelete As ImageButton = CType(e.Item.FindControl("__ibtnDelete"), ImageButton)
                If Not ibtnDelete Is Nothing Then
                    ibtnDelete.Attributes.Add("OnClick", "javascript:return dlgDeleteRecordInGrid();")
                End If
        End Select
    End Sub

    Private Sub txtNoResep_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNoResep.TextChanged
        ' Loads the current record for the typed prescription number.
        _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord, "", False)
    End Sub

    ''' <summary>
    ''' Derives years, months and days of age from the birth date typed as dd-MM-yyyy. If the date
    ''' is empty or cannot be parsed, the numeric age fields are written back unchanged, and
    ''' non-numeric text becomes 0.
    ''' </summary>
    Private Sub txtTglLahir_TextChanged(sender As Object, e As EventArgs) Handles txtTglLahir.TextChanged
        Dim Tahun As Integer
        Dim Bulan As Integer
        Dim Hari As Integer
        Dim pHari As Integer
        Dim dtt As Date
        Dim DateNow As Date
        Tahun = IIf(IsNumeric(txtUmurTahun.Text), txtUmurTahun.Text, 0)
        Bulan = IIf(IsNumeric(txtUmurBulan.Text), txtUmurBulan.Text, 0)
        Hari = IIf(IsNumeric(txtUmurHari.Text), txtUmurHari.Text, 0)

        If Len(Trim(txtTglLahir.Text)) = 0 Then
            Try
                dtt = DateSerial(Year(Now) - Tahun, Month(DateTime.Now), Day(DateTime.Now))
            Catch ex As Exception
            End Try
        Else
            Try

                dtt = CommonFunction.CDate(txtTglLahir.Text, "dd-MM-yyyy")
                ' Each part is a plain difference that may be negative; the two corrections below
                ' borrow from the next larger unit.
                Tahun = Year(Now) - Year(CommonFunction.CDate(txtTglLahir.Text, "dd-MM-yyyy"))
                Bulan = Month(Now) - Month(CommonFunction.CDate(txtTglLahir.Text, "dd-MM-yyyy"))
                Hari = Day(Now) - Day(CommonFunction.CDate(txtTglLahir.Text, "dd-MM-yyyy"))

                ' Borrowing a month adds the length of the previous month. Example: today 10
                ' March, born 25 January 2000. Hari = 10 - 25 = -15, plus 28 days of February
                ' gives 13. Bulan = 3 - 1 - 1 = 1.
                If Hari < 0 Then
                    pHari = Hari
                    ' Subtracting today's day number from today's OLE date lands on the last day
                    ' of the previous month, so Day of it is that month's length.
                    Hari = pHari + Day(DateNow.FromOADate(Now.ToOADate - Day(DateTime.Now)))
                    Bulan = Bulan - 1
                End If

                ' Borrowing a year adds 12 months. Example: today in March, born in November:
                ' Bulan = 3 - 11 = -8, which becomes 4, and Tahun drops by one.
                If Bulan < 0 Then
                    Bulan = Bulan + 12
                    Tahun = Tahun - 1
                End If
            Catch ex As Exception

            End Try
        End If

        txtUmurTahun.Text = Convert.ToString(Tahun)
        txtUmurBulan.Text = Convert.ToString(Bulan)
        txtUmurHari.Text = Convert.ToString(Hari)
    End Sub

    ''' <summary>
    ''' Entering years of age sets the birth date to today's day and month that many years back.
    ''' Only values from 1 to 120 are applied.
    ''' </summary>
    Private Sub txtUmurTahun_TextChanged(sender As Object, e As EventArgs) Handles txtUmurTahun.TextChanged
        Dim Tahun As Integer = IIf(IsNumeric(txtUmurTahun.Text), txtUmurTahun.Text, 0)

        If Tahun > 0 And Tahun <= 120 Then
            Dim dtt As Date
            Dim thn As Integer = Year(Now) - Tahun
            Dim bln As Integer = Month(Now)
            Dim hari As Integer = Day(Now)
            Try
                dtt = DateSerial(thn, bln, hari)
                ' Substring keeps the ten characters of dd-MM-yyyy. If DateSerial throws, the
                ' birth date falls back to today.
                txtTglLahir.Text = Convert.ToString(Format(dtt, "dd-MM-yyyy")).Substring(0, 10)
            Catch ex As Exception
                txtTglLahir.Text = Format(DateTime.Now, "dd-MM-yyyy")
            End Try
            ' The age is now expressed in years alone, so months and days are reset.
            txtUmurBulan.Text = "0"
            txtUmurHari.Text = "0"

        End If
    End Sub

    ''' <summary>
    ''' Entering 1 to 12 months sets the birth date that many months before today and resets years
    ''' and days.
    ''' </summary>
    Private Sub txtUmurBulan_TextChanged(sender As Object, e As EventArgs) Handles txtUmurBulan.TextChanged
        Dim Bulan As Integer = IIf(IsNumeric(txtUmurBulan.Text), txtUmurBulan.Text, 0)

        If Bulan > 0 And Bulan <= 12 Then
            Dim dtt As Date
            Dim thn As Integer = Year(Now)
            Dim bln As Integer = Month(Now) - Bulan
            Dim hari As Integer = Day(Now)

            ' A negative month wraps into the previous year. Example: March (3) minus 5 months
            ' gives -2, which becomes 12 + (3 - 5) = 10 of last year.
            If bln < 0 Then
                bln = 12 + (Month(Now) - Bulan)
                thn = thn - 1
            End If
            Try
                dtt = DateSerial(thn, bln, hari)
                txtTglLahir.Text = Convert.ToString(Format(dtt, "dd-MM-yyyy")).Substring(0, 10)
            Catch ex As Exception
                txtTglLahir.Text = Format(DateTime.Now, "dd-MM-yyyy")
            End Try
            txtUmurTahun.Text = "0"
            txtUmurHari.Text = "0"
        End If
    End Sub

    ''' <summary>
    ''' Entering 1 to 31 days sets the birth date that many days before today and resets years and
    ''' months.
    ''' </summary>
    Private Sub txtUmurHari_TextChanged(sender As Object, e As EventArgs) Handles txtUmurHari.TextChanged
        Dim Hari As Integer = IIf(IsNumeric(txtUmurHari.Text), txtUmurHari.Text, 0)
        If Hari <= 31 And Hari > 0 Then
            Dim dtt As Date
            Dim thn As Integer = Year(Now)
            Dim bln As Integer = Month(Now)
            Dim hr As Integer = Day(Now) - Hari
            Dim harikmrn As Integer

            ' A negative day borrows the previous month's length. Example: the 5th minus 10 days
            ' gives -5, plus 30 for a 30-day previous month gives day 25 of the previous month.
            If hr < 0 Then
                bln = Month(Now) - 1
                harikmrn = hr + Day(DateTime.Now.FromOADate(Now.ToOADate - Day(DateTime.Now)))
                hr = harikmrn
            End If

            Try
                dtt = DateSerial(thn, bln, hr)
                txtTglLahir.Text = Convert.ToString(Format(dtt, "dd-MM-yyyy")).Substring(0, 10)
            Catch ex As Exception
                txtTglLahir.Text = Format(DateTime.Now, "dd-MM-yyyy")
            End Try
            txtUmurTahun.Text = "0"
            txtUmurBulan.Text = "0"
        End If
    End Sub

    Private Sub txtNoRM_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNoRM.TextChanged
        _OpenPasien()
    End Sub

    Private Sub ddlJenisResep_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlJenisResep.SelectedIndexChanged
        ' When the prescription type differs from the jnrspbbs setting, the doctor defaults to the
        ' dokterfm setting and is picked through the lookup. Otherwise the lookup is disabled and
        ' only the free-text outside doctor field is editable.
        If ddlJenisResep.SelectedItem.Value <> Methods.GetSettingParameter("jnrspbbs", HisConfiguration.AppId) Then
            txtKodeDokter.Text = Methods.GetSettingParameter("dokterfm", HisConfiguration.AppId)
            _OpenDokter()
            txtDokterLuar.Text = String.Empty
            lbtnDokter.Attributes.Add("OnClick", "ShowDialogDokter('" & txtKodeDokter.ClientID & "');")
            lbtnDokter.Enabled = True
            txtKodeDokter.ReadOnly = False
            txtDokterLuar.ReadOnly = True
        Else
            lbtnDokter.Attributes.Remove("OnClick")
            lbtnDokter.Enabled = False
            txtKodeDokter.ReadOnly = True
            txtDokterLuar.ReadOnly = False
            txtKodeDokter.Text = String.Empty
            lblNamaDokter.Text = String.Empty
            txtDokterLuar.Text = String.Empty
        End If

    End Sub

    Private Sub txtKodeGudang_TextChanged(ByVal Sender As Object, ByVal e As System.EventArgs) Handles txtKodeGudang.TextChanged
        _OpenGudang()
        SetDropDownLisToLokasi(ddlLokasi, txtKodeGudang.Text.Trim, False)
    End Sub

    Private Sub txtKodeInstansi_TextChanged(ByVal Sender As Object, ByVal e As System.EventArgs) Handles txtKodeInstansi.TextChanged
        _OpenInstansi(txtKodeInstansi, lblNamaInstansi)
    End Sub

    Private Sub ddlJenisPasien_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlJenisPasien.SelectedIndexChanged
        ' For the institution patient type, the institution panel is shown and its required
        ' validator points at the institution code. Otherwise the validator is detached and the
        ' institution fields are cleared.
        If ddlJenisPasien.SelectedItem.Value = Methods.GetSettingParameter("kdpasieninstansi", HisConfiguration.AppId) Then
            ShowPanel(pnlInstansi, True)
            rfvInstansi.ControlToValidate = "txtKodeInstansi"
        Else
            ShowPanel(pnlInstansi, False)
            rfvInstansi.ControlToValidate = ""
            txtKodeInstansi.Text = String.Empty
            lblNamaInstansi.Text = String.Empty
        End If

        Dim objSetVar As New SetVar
        ' When the patient type matches the kdjualbebas setting, the employee panel is shown and
        ' the discount box is ticked. The relationship list resets to its first item in both
        ' branches.
        If ddlJenisPasien.SelectedItem.Value = objSetVar.GetValue("kdjualbebas", "FM_").Trim Then
            ShowPanel(pnlKaryawan, True)
            chkDiskon.Checked = True
            ddlHubungan.SelectedIndex = 0
        Else
            ShowPanel(pnlKaryawan, False)
            chkDiskon.Checked = False
            ddlHubungan.SelectedIndex = 0
        End If
    End Sub

    Private Sub ddlHubungan_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlHubungan.SelectedIndexChanged
        Dim objSetVar As New SetVar
        ' If the relationship matches the kdhubdirisendiri setting, patient details come from the
        ' employee record. Otherwise the identity and age fields are cleared for manual entry.
        If ddlHubungan.SelectedItem.Value = objSetVar.GetValue("kdhubdirisendiri", "FM_").Trim Then
            _openpegawai()
        Else
            txtNama.Text = String.Empty
            txtAlamat.Text = String.Empty
            txtTglLahir.Text = String.Empty
            txtUmurTahun.Text = String.Empty
            txtUmurBulan.Text = String.Empty
            txtUmurHari.Text = String.Empty

        End If

    End Sub

    Private Sub ddlJenisDiskon_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlJenisDiskon.SelectedIndexChanged
        _opentipediskon()
    End Sub

    Private Sub ddlLokasi_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlLokasi.SelectedIndexChanged
        ' Refreshes the stock text for the current item in the chosen warehouse and location.
        AddNewRow_QtyStock.Text = CommonFunction.StockText(AddNewRow_txtKodeBarang.Text, txtKodeGudang.Text, ddlLokasi.SelectedItem.Value)
    End Sub

    Private Sub AddNewRow_txtKodeBarang_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNewRow_txtKodeBarang.TextChanged
        ' A non-empty item code is first checked for substitutes against this prescription number.
        ' If any exist, the substitution panel is shown and the item is not loaded here; otherwise
        ' the item loads with the selected sale type and the cito flag.
        If Len(AddNewRow_txtKodeBarang.Text) > 0 Then
            Dim objSubObat As New SubstitusiObat()
            objSubObat.KdBarang = AddNewRow_txtKodeBarang.Text.Trim

            If objSubObat.CekItemSubstitusi(txtNoResep.Text.Trim, "FM_").Rows.Count > 0 Then
                ShowPanel(PanelSubsObat, True)
            Else
                ShowPanel(PanelSubsObat, False)
                _OpenItem(DRAVANIXRecStatus.CurrentRecord, AddNewRow_txtKodeBarang.Text.Trim, ddlJenisPenjualan.SelectedItem.Value, True, AddNewRow_chkCito.Checked, True)
            End If
            objSubObat.Dispose()
            objSubObat = Nothing

            ' The sale type dropdown is disabled once an item code has been entered.
            ddlJenisPenjualan.Enabled = False
        Else
            ' An empty code resets every row field to its default: zero amounts, unit mode
            ' selected and both unit radio buttons enabled.
            AddNewRow_lblNamaBarang.Text = String.Empty
            lblKadar.Text = "0"
            lblKdSatuan.Text = String.Empty
            lblSatuanKc.Text = String.Empty
            lblPotong.Text = "0"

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
