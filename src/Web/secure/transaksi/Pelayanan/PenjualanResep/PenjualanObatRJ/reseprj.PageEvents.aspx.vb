#Region " Imports "

Imports System.Data
Imports System.Web.UI.WebControls
Imports System.Web.UI

#End Region

Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.PenjualanObatRJ
Partial Public Class reseprj
    Inherits PageBase

#Region " Page Events"

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Runs setup only on the first request; postbacks are left to the event handlers below. The
    ''' order matters: the toolbar and access check come first, then ReadQueryString fills the
    ''' member fields that prepareScreen and the opening steps read. The client dialog hooks are
    ''' attached last, whether or not a transaction was opened.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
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
            ' A denied user gets an exception instead of a page, so none of the loading below
            ' runs.
            Throw New Exception(CommonFunction.MSG_ACCESS_DENIED)
        End If

        ' Both panels start hidden on the first load.
        ShowPanel(Me.PanelROPAddNewRow, False)
        ShowPanel(Me.PanelPilihResep, False)

        'Call ReadQueryString.  Initialize member variables using the provided query strings.
        Dim hasOpenTransaction As Boolean = Me.ReadQueryString()

        'Prepare Screen using member variables (it opens the registration of _noreg)
        Me.prepareScreen()

        ' These boxes are filled after prepareScreen and before OpenResep, which reads txtNoJO,
        ' txtKdLayan and txtNoBuktiRj to find the recipe text.
        If hasOpenTransaction Then
            Me.txtNoBuktiRj.Text = _nobukti.Trim
            Me.txtNoBuktiMD.Text = _nobukti.Trim
            Me.txtNoJO.Text = _nojo.Trim
            Me.txtKdLayan.Text = _kdlayan.Trim

            ' Registration and recipe text are loaded only when OpenByNobukti returns True.
            If Me.OpenByNobukti() Then
                _OpenRegistrasi()
                OpenResep()
            End If
        End If

        ' A prescription number opens that prescription; _Open also refreshes the grid and the
        ' patient banner.
        If Len(_noresep.Trim) > 0 Then
            ' prepareScreen empties txtNoResep, so the number from the query string is written
            ' back before _Open is called.
            Me.txtNoResep.Text = _noresep.Trim
            _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord, "", False)
            ' For an approved transaction TutupSementara is called after loading, the same step
            ' the toolbar takes when approve or delete meets an approved record.
            If IsPosting() Then TutupSementara()
        End If

        ' Each lookup link passes the rendered ClientID of its target box, because ASP.NET may
        ' change the server id. This lets the dialog write its choice into that box on the client.
        lbtnNoResep.Attributes.Add("OnClick", "ShowDialogResep('" & Me.txtNoResep.ClientID & "');")
        lbtnKodeInstansi.Attributes.Add("OnClick", "ShowDialogPerusahaan('" & Me.lblKodePerusahaan.ClientID & "');")
        lbtnDokter.Attributes.Add("OnClick", "ShowDialogDokter('" & Me.txtKodeDokter.ClientID & "');")
        lbtnKodeGudang.Attributes.Add("OnClick", "ShowDialogGudang('" & Me.txtKodeGudang.ClientID & "');")
        ' The warehouse and location are read from the browser at click time rather than page
        ' load, so a changed choice is used without a postback.
        lbtnKodeBarang.Attributes.Add("OnClick", "sDlgBrgByGL('" & Me.AddNewRow_txtKodeBarang.ClientID & "',document.getElementById('" & Me.txtKodeGudang.ClientID & "').value,document.getElementById('" & Me.ddlLokasi.ClientID & "').value);")
        ' The substitute dialog also gets the item code currently typed, along with the warehouse
        ' and location.
        lbtnSubsBarang.Attributes.Add("OnClick", "sDlgBrgBySubstitusi('" & Me.AddNewRow_txtSubsBarang.ClientID & "',document.getElementById('" & Me.AddNewRow_txtKodeBarang.ClientID & "').value,document.getElementById('" & Me.txtKodeGudang.ClientID & "').value,document.getElementById('" & Me.ddlLokasi.ClientID & "').value);")
        lbtnAturanPakai.Attributes.Add("OnClick", "ShowDialogAturan('" & Me.AddNewRow_txtAturanPakai.ClientID & "');")
        ' The add-row button posts back only when checksubmit returns true.
        btnAddNewRow.Attributes.Add("OnClick", "return checksubmit();")
        GetEtiketList()
    End Sub

#End Region

#Region " Control Events"

    Private Sub lblKodePerusahaan_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblKodePerusahaan.TextChanged
        ' Reloads the company name into lblPerusahaan whenever the code box changes, for example
        ' after the company dialog fills it.
        _OpenInstansi(lblKodePerusahaan, lblPerusahaan)
    End Sub

    ''' <summary>
    ''' The unit and strength radio buttons share this handler.
    ''' </summary>
    Private Sub rbtnTipe_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNewRow_rbtnSatuan.CheckedChanged, AddNewRow_rbtnKadar.CheckedChanged
        CekSatuan()
    End Sub

    Private Sub AddNewRow_txtJumlahObat_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNewRow_txtJumlahObat.TextChanged
        ' HitungHasil runs first because hitungTotaldt reads AddNewRow_Hasil as the quantity.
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
        ' Header, footer and other row types are skipped.
        Select Case e.Item.ItemType
            Case ListItemType.AlternatingItem, ListItemType.Item
                ibtnDelete = e.Item.FindControl("__ibtnDelete")
                ' FindControl returns Nothing when a row has no such button.
                If Not ibtnDelete Is Nothing Then
                    ' Returning the dialog result cancels the delete postback when the user
                    ' declines.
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
        ' The location list is rebuilt for the warehouse code just entered.
        CommonFunction.SetDropDownLisToLokasi(ddlLokasi, txtKodeGudang.Text.Trim, False)
    End Sub

    Private Sub ddlLokasi_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ddlLokasi.SelectedIndexChanged
        ' Shows stock for the current item at the chosen warehouse and location.
        AddNewRow_QtyStock.Text = CommonFunction.StockText(AddNewRow_txtKodeBarang.Text, txtKodeGudang.Text, ddlLokasi.SelectedItem.Value)
    End Sub

    Private Sub AddNewRow_txtKodeBarang_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNewRow_txtKodeBarang.TextChanged
        'Cek Item Substitusi
        If Len(AddNewRow_txtKodeBarang.Text) > 0 Then
            Dim cSubsObat As New DRAVANIX.BussinessRules.SubstitusiObat
            cSubsObat.KdBarang = AddNewRow_txtKodeBarang.Text.Trim
            ' If the item has substitutes for this registration under RJ_, the substitute panel is
            ' shown and item details wait for a choice. Otherwise the item details load straight
            ' away.
            If cSubsObat.CekItemSubstitusi(txtNoReg.Text.Trim, "RJ_").Rows.Count > 0 Then
                CommonFunction.ShowPanel(PanelSubsObat, True)
            Else
                CommonFunction.ShowPanel(PanelSubsObat, False)
                _OpenItem(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord, AddNewRow_txtKodeBarang.Text.Trim, True, AddNewRow_chkCito.Checked, True)
            End If
            ' The rule object is disposed on both branches.
            cSubsObat.Dispose()
            cSubsObat = Nothing
        Else
            ' An empty item code clears the item fields of the entry row.
            ClearItemFields()
        End If
    End Sub

#End Region

End Class
End Namespace
