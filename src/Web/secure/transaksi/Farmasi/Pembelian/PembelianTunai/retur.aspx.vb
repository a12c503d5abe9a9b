' Edits a return document made of one header record, keyed by a return number, and any number of
' detail rows, each keyed by a GUID counter under that number. The header links to a purchase
' document number, a supplier, a warehouse and a location. Page_Load checks access and sets up the
' screen only on the first request. Every later action is a postback that rereads records through
' the business objects, so the controls themselves hold the working state. Detail rows are added
' one at a time through the add-row panel, which saves the header first so a number exists, or
' copied in bulk from the purchase lines in the copy panel. Totals are rebuilt from the stored
' rows in UpdateViewGridRetur and adjusted from the header discount and tax fields. Once the
' stored header has Posting set, the toolbar, grid and copy actions refuse changes and the locked
' layout is shown.
Imports System.Data.SqlTypes
Imports System.Web.UI.WebControls
Imports DRAVANIX.BussinessRules
Imports DRAVANIX.Common
Imports DRAVANIX.Common.BussinessRules
Imports DRAVANIX.SystemFrameWork

Namespace Web.secure.transaksi.Farmasi.Pembelian.PembelianTunai
    Public Class retur
        Inherits PageBase

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

        End Sub

        Private designerPlaceholderDeclaration As System.Object

        ''' <summary>
        ''' Module key passed to the indexer access check in Page_Load, to the toolbar as its menu
        ''' id, and to AllowEdit and AllowDelete when choosing which toolbar buttons to show.
        ''' </summary>
        Dim MODULE_ID As String = "82302"

        Protected WithEvents CSSToolbar As Global.DRAVANIX.CSSToolbar
        Protected WithEvents panelHeader As Panel
        Protected WithEvents lBtnNoRetur As LinkButton
        Protected WithEvents txtNoRetur As TextBox
        Protected WithEvents txtTanggal As TextBox
        Protected WithEvents lbtnKodeSupplier As LinkButton
        Protected WithEvents txtKodeSupplier As TextBox
        Protected WithEvents rfvKodeSupplier As RequiredFieldValidator
        Protected WithEvents lblInformasiSupplier As Label
        Protected WithEvents lblNamaSupplier As Label
        Protected WithEvents lblAlamat As Label
        Protected WithEvents lblKota As Label
        Protected WithEvents lblTelepon As Label
        Protected WithEvents lblFax As Label
        Protected WithEvents lblKodePos As Label
        Protected WithEvents lblContact As Label
        Protected WithEvents lbtnNoBPB As LinkButton
        Protected WithEvents txtNoBPB As TextBox
        Protected WithEvents rfvNoBPB As RequiredFieldValidator
        Protected WithEvents lbtnGudang As LinkButton
        Protected WithEvents txtKodeGudang As TextBox
        Protected WithEvents txtNamaGudang As TextBox
        Protected WithEvents rfvGudang As RequiredFieldValidator
        Protected WithEvents lblLokasi As Label
        Protected WithEvents ddlLokasi As DropDownList
        Protected WithEvents rfvLokasi As RequiredFieldValidator
        Protected WithEvents lblCatatan As Label
        Protected WithEvents ddlCatatan As DropDownList
        Protected WithEvents chkPosting As CheckBox
        Protected WithEvents chkPPn As CheckBox
        Protected WithEvents panelReturAddNewRow As Panel
        Protected WithEvents Retur_AddNewRow_chkNonMaster As CheckBox
        Protected WithEvents lBtnCounter As LinkButton
        Protected WithEvents Retur_AddNewRow_txtCounter As TextBox
        Protected WithEvents Retur_AddNewRow_txtKodeItem As TextBox
        Protected WithEvents Retur_AddNewRow_txtNamaItem As TextBox
        Protected WithEvents chkNonStock As CheckBox
        Protected WithEvents Retur_AddNewRow_txtKuantitas As TextBox
        Protected WithEvents AddNewRow_QtyStock As TextBox
        Protected WithEvents Retur_AddNewRow_ddlSatuan As DropDownList
        Protected WithEvents Retur_AddNewRow_txtFaktor As TextBox
        Protected WithEvents Retur_AddNewRow_txtharga As TextBox
        Protected WithEvents Retur_AddNewRow_txtDiskonPc As TextBox
        Protected WithEvents rvDiskonPc As RangeValidator
        Protected WithEvents cvDiskonPc As CompareValidator
        Protected WithEvents Retur_AddNewRow_txtExpired As TextBox
        Protected WithEvents Retur_AddnewRow_txtNoBatch As TextBox
        Protected WithEvents Retur_btnAddNewRow As Button
        Protected WithEvents Retur_btnDone As Button
        Protected WithEvents gridRetur As DataGrid
        Protected WithEvents lblJudulTotal As Label
        Protected WithEvents lblTotal As TextBox
        Protected WithEvents lblJudulTotalDiskonDT As Label
        Protected WithEvents lblTotalDiskonDT As TextBox
        Protected WithEvents lblHdDiskonPc As Label
        Protected WithEvents txtHdDiskonPc As TextBox
        Protected WithEvents lblHdDiskonRp As Label
        Protected WithEvents txtHdDiskonRp As TextBox
        Protected WithEvents lblPPn As Label
        Protected WithEvents txtPPn As TextBox
        Protected WithEvents lblMaterai As Label
        Protected WithEvents txtMaterai As TextBox
        Protected WithEvents lblJudulTotalAkhir As Label
        Protected WithEvents lblTotalAkhir As TextBox
        Protected WithEvents lblCur1 As Label
        Protected WithEvents lblCur2 As Label
        Protected WithEvents lblCur3 As Label
        Protected WithEvents lblCur4 As Label
        Protected WithEvents lblCur5 As Label
        Protected WithEvents lblCur6 As Label
        Protected WithEvents ValidationSummary As ValidationSummary
        Protected WithEvents btnSalinRetur As Button
        Protected WithEvents panelSalinRetur As Panel
        Protected WithEvents btnSaveRetur As Button
        Protected WithEvents btnCancel As Button
        Protected WithEvents gridSalinPembelian As DataGrid
        Protected WithEvents pnlPosting As Panel
        Protected WithEvents lblError As Label
        Protected WithEvents btnCetakReturPTTanpaHarga As Button
        Protected WithEvents btnCetakReturPTDenganHarga As Button
        Private _post As Boolean
        Protected WithEvents btnRightPanelPrint As ImageButton
        Protected WithEvents rdbCetakan As RadioButtonList
        Protected WithEvents txtJmlLabel As TextBox

        Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
            InitializeComponent()
        End Sub

#Region "Page Event"
        Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
            ' A denied user gets an exception instead of the page, on postbacks too.
            If Not Me(MODULE_ID) Then
                Throw New Exception("ACCESS DENIED<br/>You might not have permission to view this directory or page.<br/>If you believe you should be able to view this directory or page, please contact your System Administrator.")
            End If

            ' Everything below runs only on the first request. On postbacks the control values and
            ' the added client attributes come back from view state, and the event handlers take
            ' over.
            If IsPostBack = True Then Exit Sub

            CSSToolbar.UserGroupID = LoggedOnUserGroupID
            CSSToolbar.MenuID = MODULE_ID.Trim

            setToolbarVisibleButton()

            CommonFunction.ShowPanel(panelReturAddNewRow, False)
            CommonFunction.ShowPanel(panelSalinRetur, False)

            ' When ReadQueryString reports False, the screen is reset to a blank new return by
            ' prepareScreen. The True branch leaves the controls as they are.
            Dim IsShowCurrentData As Boolean = Me.ReadQueryString()

            If IsShowCurrentData = True Then
            Else
                Me.prepareScreen()
            End If

            ' Client-side lookups write the chosen value into the text box by its ClientID. The
            ' server-side TextChanged handlers below then load the matching record when the box's
            ' value changes.
            Me.lBtnNoRetur.Attributes.Add("OnClick", "ShowDialogReturPembelianCash('" & Me.txtNoRetur.ClientID & "');")
            Me.txtNoRetur.Attributes.Add("OnKeyDown", "HookKeyCode(urlbReturPembelianCash,document.getElementById('" & Me.txtNoRetur.ClientID & "').value,'" + _
             Me.txtNoRetur.ClientID & "','noretur');")

            ' One click opens two dialogs in order: the supplier lookup, then the purchase lookup.
            ' The purchase lookup receives the supplier code read from the box at click time, so
            ' it reflects whatever the first dialog just filled in.
            Me.lbtnKodeSupplier.Attributes.Add("OnClick", "ShowDialogSupplierRPembCash('" & Me.txtKodeSupplier.ClientID & "');ShowDialogPembCashPosting('" & Me.txtNoBPB.ClientID & "',document.getElementById('" & Me.txtKodeSupplier.ClientID & "').value);")
            Me.txtKodeSupplier.Attributes.Add("OnKeyDown", "HookKeyCode(urlbSupplierRPembCash,document.getElementById('" & Me.txtKodeSupplier.ClientID & "').value,'" + _
             Me.txtKodeSupplier.ClientID & "','kdsupplier');")

            Me.lbtnGudang.Attributes.Add("OnClick", "ShowDialogGudang('" & Me.txtKodeGudang.ClientID & "');")
            Me.txtKodeGudang.Attributes.Add("OnKeyDown", "HookKeyCode(urlbgudang,document.getElementById('" & Me.txtKodeGudang.ClientID & "').value,'" + _
             Me.txtKodeGudang.ClientID & "','kodeGudang');")

            Me.lbtnNoBPB.Attributes.Add("OnClick", "ShowDialogPembCashPosting('" & Me.txtNoBPB.ClientID & "',document.getElementById('" & Me.txtKodeSupplier.ClientID & "').value);")
            ' The key hook appends the current supplier code as an extra '&gp=' query fragment, so
            ' typing in the purchase number box looks up purchases of that supplier only.
            Me.txtNoBPB.Attributes.Add("OnKeyDown", "HookKeyCode(urlbPembCashPost,document.getElementById('" & Me.txtNoBPB.ClientID & "').value,'" + _
             Me.txtNoBPB.ClientID & "','nobpb','&gp='+document.getElementById('" & Me.txtKodeSupplier.ClientID & "').value);")

            ' The browser cancels the save postback when konfirmasi() returns false.
            Me.btnSaveRetur.Attributes.Add("onclick", "return konfirmasi()")

            ' Evaluates any data-binding expressions in the markup after the defaults above are in
            ' place.
            Me.DataBind()
        End Sub

        ''' <summary>
        ''' Reloads the header, its purchase, supplier, warehouse and rows for the number typed. An
        ''' unknown number resets the form, because CurrentRecord takes the reset branch in _Open.
        ''' </summary>
        Private Sub txtNoRetur_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNoRetur.TextChanged
            Me._Open(DRAVANIXRecStatus.CurrentRecord, "")
        End Sub
        ''' <summary>
        ''' The order matters: the location list is rebuilt for the new warehouse before _cekStock
        ''' reads ddlLokasi.SelectedItem, so the stock shown belongs to the new warehouse.
        ''' </summary>
        Private Sub txtKodeGudang_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKodeGudang.TextChanged
            Me._OpenGudang()
            CommonFunction.SetDropDownLisToLokasi(Me.ddlLokasi, Me.txtKodeGudang.Text, False)
            Me._cekStock()
        End Sub

        Private Sub ddlLokasi_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlLokasi.SelectedIndexChanged
            Me._cekStock()
        End Sub

        ''' <summary>
        ''' Loading the purchase also replaces the supplier details and the PPn flag with those
        ''' stored on that purchase.
        ''' </summary>
        Private Sub txtNoBPB_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNoBPB.TextChanged
            Me._OpenPembelian(DRAVANIXRecStatus.CurrentRecord)
        End Sub

        ''' <summary>
        ''' Switches to the copy panel, which lists the purchase lines for the number currently in
        ''' txtNoBPB. Validation runs first, so the required supplier, purchase and warehouse fields
        ''' must be filled in.
        ''' </summary>
        Private Sub btnSalinRetur_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSalinRetur.Click
            Me.Page.Validate()
            If Not Me.Page.IsValid Then
                Exit Sub
            End If

            If IsPosting() Then
                CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa tambah lagi.")
                Me._Open(DRAVANIXRecStatus.CurrentRecord, "")
                Exit Sub
            End If

            CommonFunction.ShowPanel(panelHeader, False)
            CommonFunction.ShowPanel(panelReturAddNewRow, False)
            CommonFunction.ShowPanel(panelSalinRetur, True)

            UpdateViewGridSalinPembelian()
        End Sub
        ''' <summary>
        ''' Copies the lines ticked in the copy panel. SalinPembelian throws on a bad selection
        ''' before anything is written.
        ''' </summary>
        Private Sub btnSaveRetur_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveRetur.Click
            Me.Page.Validate()
            If Not Me.Page.IsValid Then
                Exit Sub
            End If

            SalinPembelian()
        End Sub
        ''' <summary>
        ''' Only swaps panels back. Nothing chosen in the copy grid is kept.
        ''' </summary>
        Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
            CommonFunction.ShowPanel(panelHeader, True)
            CommonFunction.ShowPanel(panelSalinRetur, False)
        End Sub

        Private Sub txtHdDiskonPc_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtHdDiskonPc.TextChanged
            hitungTotalAll()
        End Sub

        ''' <summary>
        ''' Derives the header discount percentage from the amount typed, then rebuilds the amount
        ''' from that rounded percentage. With a subtotal of 300 and an amount of 10, the percentage
        ''' becomes 3.33 and the amount becomes 9.99. With a 10 percent rate the tax is 29.00 and
        ''' the final total is 319.01. Unlike hitungTotalAll, this path does not subtract
        ''' lblTotalDiskonDT.
        ''' </summary>
        Private Sub txtHdDiskonRp_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtHdDiskonRp.TextChanged
            Dim _SubTotal As Double = 0
            Dim StbDiskonPc As Double
            Dim StbDiskonRp As Double
            Dim pDiskonPc As Double = 0
            Dim pDiskonRp As Double = 0
            Dim PajakPPn As Double = 0
            Dim pMaterai As Double = 0
            Dim StbPPn As Double
            Dim StbTotal As Double
            Dim stbMaterai As Double
            Dim cPPn As Boolean = chkPPn.Checked
            Dim SettingPPn As New SetVar

            If cPPn = False Then
                PajakPPn = 0
            Else
                ' The tax rate is a percentage read from the settings under "ppn" each time it is
                ' needed. It applies only while chkPPn is ticked.
                PajakPPn = CDbl(Methods.GetSettingParameter("ppn", HisConfiguration.AppId))
            End If

            StbDiskonRp = CDbl(txtHdDiskonRp.Text)

            _SubTotal = CDbl(lblTotal.Text)

            ' Formatting to two decimals before reading the value back means the stored percentage
            ' and the recomputed amount agree with what the user sees, even if this differs
            ' slightly from the amount typed.
            txtHdDiskonPc.Text = Format(StbDiskonRp / _SubTotal * 100, "#,##0.00")
            pDiskonPc = CDbl(txtHdDiskonPc.Text)
            StbDiskonPc = (_SubTotal * pDiskonPc) / 100
            txtHdDiskonRp.Text = Format(StbDiskonPc, "#,##0.00")
            txtPPn.Text = Format(((_SubTotal - StbDiskonPc) * PajakPPn) / 100, "#,##0.00")

            StbTotal = (_SubTotal - StbDiskonPc) + ((_SubTotal - StbDiskonPc) * PajakPPn) / 100
            lblTotalAkhir.Text = Format(StbTotal, "#,##0.00")
        End Sub
        Private Sub chkPPn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPPn.CheckedChanged
            hitungTotalAll()
        End Sub
        ''' <summary>
        ''' A non-empty code loads the item's units, price and stock, then the conversion factor for
        ''' the unit selected by that load. An empty code clears the row fields instead.
        ''' </summary>
        Private Sub Retur_AddNewRow_txtKodeItem_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Retur_AddNewRow_txtKodeItem.TextChanged
            If Len(Retur_AddNewRow_txtKodeItem.Text) > 0 Then
                Me._OpenItem(DRAVANIXRecStatus.CurrentRecord)
                Me._OpenFaktor(DRAVANIXRecStatus.CurrentRecord)
            Else
                Retur_AddNewRow_txtNamaItem.Text = String.Empty
                Retur_AddNewRow_ddlSatuan.Items.Clear()
                Retur_AddNewRow_txtFaktor.Text = String.Empty
                Retur_AddNewRow_txtKuantitas.Text = "0.00"
                Retur_AddNewRow_txtharga.Text = "0.00"
            End If
        End Sub
        ''' <summary>
        ''' The price is recomputed for the new unit before the factor is looked up for that same
        ''' unit.
        ''' </summary>
        Private Sub Retur_AddNewRow_ddlSatuan_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Retur_AddNewRow_ddlSatuan.SelectedIndexChanged
            Me._PilihSatuan(DRAVANIXRecStatus.CurrentRecord)
            Me._OpenFaktor(DRAVANIXRecStatus.CurrentRecord)
        End Sub
        ''' <summary>
        ''' Only hides the panel. The values typed stay in the controls until clearAddNewRow runs.
        ''' </summary>
        Private Sub Retur_btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Retur_btnDone.Click
            CommonFunction.ShowPanel(Me.panelReturAddNewRow, False)
        End Sub
        ''' <summary>
        ''' Stock is checked only for master items that are not flagged non-stock. The quantity is
        ''' converted to base units first, so 2 units with a factor of 10 are checked as 20 against
        ''' the chosen warehouse and location.
        ''' </summary>
        Private Sub Retur_btnAddNewRow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Retur_btnAddNewRow.Click
            Me.Page.Validate()
            If Not Me.Page.IsValid Then
                Exit Sub
            End If
            Dim stbQty, pFaktor, pQtyStok As Double
            '-- cek stock dahulu
            stbQty = CDbl(Retur_AddNewRow_txtKuantitas.Text)
            pFaktor = CDbl(Retur_AddNewRow_txtFaktor.Text)
            pQtyStok = CDbl(AddNewRow_QtyStock.Text)
            If Not (Retur_AddNewRow_chkNonMaster.Checked) Then
                If Not (chkNonStock.Checked) Then
                    CommonFunction.cekStock(Trim(Retur_AddNewRow_txtKodeItem.Text), Trim(txtKodeGudang.Text), Trim(ddlLokasi.SelectedItem.Value), stbQty * pFaktor)
                End If
            End If
            AddNewRetur()
        End Sub
        ''' <summary>
        ''' The row's GUID key is copied into the counter box, which is how _deleteRetur, OpenDetil
        ''' and AddNewRetur know which stored row to touch.
        ''' </summary>
        Private Sub gridRetur_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles gridRetur.ItemCommand
            System.Diagnostics.Debug.WriteLine(e.CommandName)
            Dim stbDiksonPc, stbDiksonPc2, stbHarga, stbFaktor As Label
            Dim stbKodeItem, stbNamaItem, stbNoBatch As Label
            Dim stbSatuan As Label
            Dim stbKuantitas, stbSubTotal As Label
            Dim stbExpired As Label

            Select Case e.CommandName
                Case "__delete"
                    If IsPosting() Then
                        CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa dihapus.")
                        Me._Open(DRAVANIXRecStatus.CurrentRecord, "")
                        Exit Sub
                    End If
                    ' DataKeys holds the key column of each bound row, and the cast requires that
                    ' column to be a GUID.
                    Retur_AddNewRow_txtCounter.Text = CType(gridRetur.DataKeys.Item(e.Item.ItemIndex), Guid).ToString
                    _deleteRetur()
                ' After Edit the counter box stays filled. The next add-row click therefore
                ' updates this row instead of inserting a new one.
                Case "Edit"
                    If IsPosting() Then
                        CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa diubah.")
                        Me._Open(DRAVANIXRecStatus.CurrentRecord, "")
                        Exit Sub
                    End If
                    CommonFunction.ShowPanel(panelReturAddNewRow, True)
                    stbKodeItem = CType(e.Item.FindControl("_lblKodeItem"), Label)
                    stbNamaItem = CType(e.Item.FindControl("_lblNamaItem"), Label)
                    stbKuantitas = CType(e.Item.FindControl("_lblKuantitas"), Label)
                    stbSatuan = CType(e.Item.FindControl("_lblSatuan"), Label)
                    stbDiksonPc = CType(e.Item.FindControl("_lblDiskonPc"), Label)
                    stbDiksonPc2 = CType(e.Item.FindControl("_lblDiskonPc2"), Label)
                    stbHarga = CType(e.Item.FindControl("_lblHarga"), Label)
                    stbSubTotal = CType(e.Item.FindControl("_lblSubTotal"), Label)
                    stbExpired = CType(e.Item.FindControl("_lblExpired"), Label)
                    stbNoBatch = CType(e.Item.FindControl("_lblNoBatch"), Label)
                    stbFaktor = CType(e.Item.FindControl("_lblFaktor"), Label)
                    Retur_AddNewRow_txtCounter.Text = CType(gridRetur.DataKeys.Item(e.Item.ItemIndex), Guid).ToString
                    ' The panel is filled from the stored row found by number and counter, not
                    ' from the grid labels.
                    Me.OpenDetil()
            End Select
        End Sub
        ''' <summary>
        ''' ItemCreated fires on every postback as well as on binding. The delete confirmation is
        ''' therefore attached again each time the grid rows are rebuilt.
        ''' </summary>
        Private Sub gridRetur_ItemCreated(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridRetur.ItemCreated
            Select Case e.Item.ItemType
                Case ListItemType.Item, ListItemType.AlternatingItem
                    Dim stbDelete As ImageButton
                    stbDelete = CType(e.Item.FindControl("__ibtnDelete"), ImageButton)

                    If Not stbDelete Is Nothing Then
                        ' Returning the dialog result lets the browser cancel the delete postback.
                        stbDelete.Attributes.Add("OnClick", "javascript:return dlgDeleteRecordInGrid();")
                    End If
            End Select

        End Sub
#End Region

#Region "Control"
        ''' <summary>
        ''' Save and Approve follow edit rights and Delete follows delete rights. Void and Print are
        ''' always hidden on this page.
        ''' </summary>
        Private Sub setToolbarVisibleButton()
            With Me.CSSToolbar
                .VisibleButton(CSSToolbarItem.tidSave) = AllowEdit(MODULE_ID.Trim)
                .VisibleButton(CSSToolbarItem.tidApprove) = AllowEdit(MODULE_ID.Trim)
                .VisibleButton(CSSToolbarItem.tidDelete) = AllowDelete(MODULE_ID.Trim)
                .VisibleButton(CSSToolbarItem.tidVoid) = False
                .VisibleButton(CSSToolbarItem.tidPrint) = False
            End With
        End Sub

        ''' <summary>
        ''' Save, Approve and Delete are refused once the stored header is posted. Approve saves
        ''' with posting enabled, which writes the header and then posts it through History.
        ''' </summary>
        Private Sub mdlToolbar_commandBarClick(ByVal sender As Object, ByVal e As CSSToolbarItem) Handles CSSToolbar.CSSToolbarItemClick
            Select Case e
                Case CSSToolbarItem.tidApprove
                    If IsPosting() Then
                        CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa diposting lagi.")
                        Me._initToolbarAfterPosting()
                        Exit Sub
                    End If
                    Me._save(True)

                Case CSSToolbarItem.tidDelete
                    If IsPosting() Then
                        CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa dihapus.")
                        Me._initToolbarAfterPosting()
                        Exit Sub
                    End If
                    _deleteNoRetur()

                Case CSSToolbarItem.tidNew
                    ' Starts a blank return with default warehouse and location. Nothing is saved
                    ' until Save or the first added row.
                    prepareScreen()

                Case CSSToolbarItem.tidNext
                    CommonFunction.ShowPanel(Me.panelReturAddNewRow, False)
                    Me.clearAddNewRow()
                    ' Moves to the neighbouring return relative to the number in txtNoRetur. At
                    ' either end the screen is left unchanged because of the recStatus check in
                    ' _Open.
                    Me._Open(DRAVANIXRecStatus.NextRecord, "")

                Case CSSToolbarItem.tidPrevious
                    CommonFunction.ShowPanel(Me.panelReturAddNewRow, False)
                    Me.clearAddNewRow()
                    Me._Open(DRAVANIXRecStatus.PreviousRecord, "")

                Case CSSToolbarItem.tidSave
                    If IsPosting() Then
                        CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa disimpan lagi.")
                        Me._Open(DRAVANIXRecStatus.CurrentRecord, "")
                        Exit Sub
                    End If

                    Me._save()
            End Select
        End Sub
#End Region

#Region "Function and Procedure"
        Private Function ReadQueryString() As Boolean

        End Function
        ''' <summary>
        ''' Resets the header, supplier details, totals and add-row panel for a new return. The
        ''' warehouse and location defaults come from the settings under "gdretcash" and "lkretcash"
        ''' with the "FM_" prefix.
        ''' </summary>
        Private Sub prepareScreen()
            Me.txtNoRetur.Text = String.Empty
            Me.txtTanggal.Text = Format(Now, "dd-MM-yyyy")
            Me.txtNoBPB.Text = String.Empty

            Me.txtKodeGudang.Text = Methods.GetSettingParameter("gdretcash", "FM_")

            ' The warehouse code is placed in the box first, because both the name lookup and the
            ' location list read it from there.
            Me._OpenGudang()

            Me.ddlLokasi.Items.Clear()
            CommonFunction.SetDropDownLisToLokasi(Me.ddlLokasi, Me.txtKodeGudang.Text.Trim, False)
            ' The default location can be selected only after the list for that warehouse has been
            ' filled.
            CommonFunction.SelectListItem(ddlLokasi, Methods.GetSettingParameter("lkretcash", "FM_"))

            Me.ddlCatatan.Items.Clear()
            Me.chkPosting.Checked = False
            Me.chkPPn.Checked = False

            Me.txtKodeSupplier.Text = String.Empty
            Me.lblNamaSupplier.Text = String.Empty
            Me.lblInformasiSupplier.Text = "Informasi supplier : undefined"
            Me.lblAlamat.Text = String.Empty
            Me.lblKota.Text = String.Empty
            Me.lblTelepon.Text = String.Empty
            Me.lblFax.Text = String.Empty
            Me.lblKodePos.Text = String.Empty
            Me.lblContact.Text = String.Empty

            Me.lblTotal.Text = "0.00"
            Me.lblTotalDiskonDT.Text = "0.00"
            Me.txtHdDiskonPc.Text = "0.00"
            Me.txtHdDiskonRp.Text = "0.00"
            Me.txtMaterai.Text = "0.00"
            Me.lblPPn.Text = "0.00"
            Me.txtPPn.Text = "0.00"
            Me.lblTotalAkhir.Text = "0.00"

            Me.initField()
            Me.clearAddNewRow()

            ' Binds the grid and totals for the now empty return number.
            UpdateViewGridRetur()

            Me.gridRetur.Columns(0).Visible = True
            Me.gridRetur.Columns(1).Visible = True

            CommonFunction.ShowPanel(Me.pnlPosting, False)
            setToolbarVisibleButton()
            Me.btnSalinRetur.Enabled = True

        End Sub
        ''' <summary>
        ''' Clearing the counter means the next add-row click inserts a new row rather than updating
        ''' one.
        ''' </summary>
        Private Sub clearAddNewRow()
            Retur_AddNewRow_chkNonMaster.Checked = False
            Retur_AddNewRow_txtCounter.Text = String.Empty
            Retur_AddNewRow_txtKodeItem.Text = String.Empty
            chkNonStock.Checked = False
            Retur_AddNewRow_txtNamaItem.Text = String.Empty
            Retur_AddNewRow_txtKuantitas.Text = "0.00"
            AddNewRow_QtyStock.Text = "0.00"
            lblError.Text = String.Empty
            Retur_AddNewRow_ddlSatuan.Items.Clear()
            Retur_AddNewRow_txtFaktor.Text = "0.00"
            Retur_AddNewRow_txtExpired.Text = String.Empty
            Retur_AddnewRow_txtNoBatch.Text = String.Empty
            Retur_AddNewRow_txtharga.Text = "0.00"
            Retur_AddNewRow_txtDiskonPc.Text = "0.00"

            ' A posted header keeps the add button disabled even after the panel is cleared.
            If chkPosting.Checked = True Then
                Retur_btnAddNewRow.Enabled = False
            Else
                Retur_btnAddNewRow.Enabled = True
            End If

        End Sub
        Private Sub initField()
            CommonFunction.SetDropDownLisToStdData(ddlCatatan, "CTTRET", False)
        End Sub
        ''' <summary>
        ''' Recomputes the header discount amount, tax and final total from the subtotal, the
        ''' row-discount total and the header percentage. With subtotal 1,000, row discounts 100,
        ''' header percentage 10 and tax 10: the base is 900, the discount 90, the taxable amount
        ''' 810, the tax 81 and the total 891. The rate comes from the current setting, not from
        ''' lblPPn.
        ''' </summary>
        Private Sub hitungTotalAll()
            Dim stbSubTotal As Double = 0
            Dim stbDiskonDt As Double = 0

            Dim StbDiskonPc As Double
            Dim cPPn As Boolean = chkPPn.Checked
            Dim PajakPPn As Double = 0

            Dim StbDiskonRp As Double = 0
            Dim StbPPn As Double = 0
            Dim StbTotal As Double = 0
            Dim stbMaterai As Double = 0
            Dim SettingPPn As New SetVar

            If cPPn = False Then
                PajakPPn = 0
            Else
                PajakPPn = CDbl(Methods.GetSettingParameter("ppn", HisConfiguration.AppId))
            End If

            stbSubTotal = CDbl(lblTotal.Text)
            stbDiskonDt = CDbl(lblTotalDiskonDT.Text)
            cPPn = Me.chkPPn.Checked
            StbDiskonPc = CDbl(txtHdDiskonPc.Text)
            StbDiskonRp = ((stbSubTotal - stbDiskonDt) * StbDiskonPc) / 100
            StbTotal = (stbSubTotal - stbDiskonDt) - StbDiskonRp + (stbSubTotal - stbDiskonDt - StbDiskonRp) * PajakPPn / 100

            txtHdDiskonRp.Text = Format(StbDiskonRp, "#,##0.00")
            txtPPn.Text = Format(((stbSubTotal - stbDiskonDt - StbDiskonRp) * PajakPPn / 100), "#,##0.00")

            lblTotalAkhir.Text = Format(StbTotal, "#,##0.00")
        End Sub
        ''' <summary>
        ''' Reads the stored header fresh on each call, so the answer reflects the database rather
        ''' than the checkbox. An unsaved return with no header row gives False.
        ''' </summary>
        Private Function IsPosting() As Boolean
            Dim _result As Boolean = False

            Dim objMaster As New returPembCashHD
            With objMaster
                .noRetur = Me.txtNoRetur.Text.Trim
                If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    _result = .Posting.Value
                End If
            End With
            objMaster.Dispose()

            Return _result
        End Function
        ''' <summary>
        ''' Applies the same locked layout that _Open uses for a posted header. The add button is
        ''' disabled, the first two grid columns and the Save, Approve and Delete buttons are
        ''' hidden, and copying is blocked.
        ''' </summary>
        Private Sub _initToolbarAfterPosting()
            Me.Retur_btnAddNewRow.Enabled = False
            Me.gridRetur.Columns(0).Visible = False
            Me.gridRetur.Columns(1).Visible = False
            CommonFunction.ShowPanel(Me.pnlPosting, True)

            With Me.CSSToolbar
                .VisibleButton(CSSToolbarItem.tidApprove) = False
                .VisibleButton(CSSToolbarItem.tidSave) = False
                .VisibleButton(CSSToolbarItem.tidDelete) = False
            End With

            Me.btnSalinRetur.Enabled = False
        End Sub
#End Region

#Region "Transaksi Pembelian"
        ''' <summary>
        ''' Loads a header by the number in the box, or by Max when one is given, and moves by
        ''' recStatus for navigation. _save passes Max because a newly generated number is not yet
        ''' in the text box.
        ''' </summary>
        Private Sub _Open(ByVal recStatus As DRAVANIXRecStatus, Optional ByVal Max As String = "")

            Dim objMaster As New returPembCashHD

            With objMaster
                If Len(Trim(Max)) = 0 Then
                    .noRetur = Me.txtNoRetur.Text
                Else
                    .noRetur = Trim(Max)
                End If

                If .SelectOne(recStatus).Rows.Count > 0 Then

                    Me.txtNoRetur.Text = .noRetur.Value
                    Me.txtTanggal.Text = Format(.tglRetur.Value.Date, "dd-MM-yyyy")
                    Me.txtNoBPB.Text = .noBPB.Value
                    ' _OpenPembelian runs before the header's own warehouse, supplier and PPn
                    ' values are applied. Those later assignments win over whatever the purchase
                    ' lookup filled in or cleared.
                    _OpenPembelian(DRAVANIXRecStatus.CurrentRecord)

                    Me.txtKodeGudang.Text = .kdGudang.Value.Trim
                    ' Calls the handler directly to refresh the warehouse name, rebuild the
                    ' location list and read stock before the saved location is selected in that
                    ' list.
                    txtKodeGudang_TextChanged(Nothing, Nothing)
                    CommonFunction.SelectListItem(Me.ddlLokasi, .kdLokasi.Value.Trim)
                    CommonFunction.SelectListItem(Me.ddlCatatan, .Catatan.Value.Trim)

                    Me.txtKodeSupplier.Text = .kdSupplier.Value.Trim
                    Me._openSupplier(DRAVANIXRecStatus.CurrentRecord)

                    ' lblPPn keeps the rate stored on the header. UpdateViewGridRetur applies that
                    ' rate, so a header saved without PPn shows no tax.
                    If .Ppn.Value = True Then
                        Me.chkPPn.Checked = True
                        Me.lblPPn.Text = .FPpn.Value.ToString
                    Else
                        Me.chkPPn.Checked = False
                        Me.lblPPn.Text = "0.00"
                    End If
                    Me.chkPosting.Checked = .Posting.Value

                    If Me.chkPosting.Checked = True Then
                        Me.Retur_btnAddNewRow.Enabled = False
                        Me.gridRetur.Columns(0).Visible = False
                        Me.gridRetur.Columns(1).Visible = False
                        CommonFunction.ShowPanel(Me.pnlPosting, True)

                        With Me.CSSToolbar
                            .VisibleButton(CSSToolbarItem.tidApprove) = False
                            .VisibleButton(CSSToolbarItem.tidSave) = False
                            .VisibleButton(CSSToolbarItem.tidDelete) = False
                        End With

                        Me.btnSalinRetur.Enabled = False
                    Else
                        Me.Retur_btnAddNewRow.Enabled = True
                        Me.gridRetur.Columns(0).Visible = True
                        Me.gridRetur.Columns(1).Visible = True
                        CommonFunction.ShowPanel(Me.pnlPosting, False)

                        setToolbarVisibleButton()
                        Me.btnSalinRetur.Enabled = True
                    End If

                Else

                    ' When navigation finds no further record, the screen keeps the current
                    ' return. Only a CurrentRecord miss clears the form.
                    If Not recStatus = DRAVANIXRecStatus.CurrentRecord Then
                        objMaster.Dispose()
                        Exit Sub
                    End If

                    Me.txtNoRetur.Text = String.Empty
                    Me.txtTanggal.Text = Format(Now, "dd-MM-yyyy")
                    Me.txtKodeGudang.Text = String.Empty
                    Me.ddlLokasi.Items.Clear()
                    Me.ddlCatatan.Items.Clear()

                    Me.txtKodeSupplier.Text = String.Empty
                    Me.lblNamaSupplier.Text = String.Empty
                    Me.lblAlamat.Text = String.Empty
                    Me.lblKota.Text = String.Empty
                    Me.lblTelepon.Text = String.Empty
                    Me.lblFax.Text = String.Empty
                    Me.lblKodePos.Text = String.Empty
                    Me.lblContact.Text = String.Empty
                    Me.txtHdDiskonPc.Text = "0.00"
                    Me.txtHdDiskonRp.Text = "0.00"
                    Me.txtMaterai.Text = "0.00"
                    Me.lblPPn.Text = "0.00"
                    Me.txtPPn.Text = "0.00"
                    Me.lblTotalAkhir.Text = "0.00"
                    Me.initField()
                    UpdateViewGridRetur()
                    Me.gridRetur.Columns(0).Visible = True
                    Me.gridRetur.Columns(1).Visible = True
                    CommonFunction.ShowPanel(Me.pnlPosting, False)
                    setToolbarVisibleButton()

                    Me.btnSalinRetur.Enabled = True

                End If
            End With

            objMaster.Dispose()

            ' Both branches end here, so the grid and its totals are always rebuilt for whatever
            ' number the text box now holds.
            Me.Page.DataBind()
            UpdateViewGridRetur()
        End Sub
        ''' <summary>
        ''' The detail rows are removed before the header. The form resets only when the header
        ''' delete reports success.
        ''' </summary>
        Private Sub _deleteNoRetur()
            If Len(Me.txtNoRetur.Text.Trim) = 0 Then
                Exit Sub
            End If

            _deleteAllRetur()

            Dim objMaster As New returPembCashHD

            With objMaster
                .noRetur = Trim(Me.txtNoRetur.Text)
                If .Delete() Then
                    prepareScreen()
                End If
            End With

            objMaster.Dispose()
        End Sub
        Private Sub _save(Optional ByVal fposting As Boolean = False, Optional ByVal opvalidasi As Boolean = False, Optional ByVal opbayar As Boolean = False)
            Me.Page.Validate()
            If Not Me.Page.IsValid Then Exit Sub

            ' When the "ceklokasi" setting is "1", the warehouse and location are passed to
            ' cekStatusLokasi with the code "1038" before anything is written.
            If Methods.GetSettingParameter("ceklokasi", "FM_") = "1" Then
                Dim FLoc As String = "1038" : CommonFunction.cekStatusLokasi(Trim(Me.txtKodeGudang.Text), Trim(Me.ddlLokasi.SelectedItem.Value), Trim(FLoc))
            End If

            Dim newRetur As String = ""
            Dim i As Integer = 1
            Dim objMaster As New returPembCashHD
            Dim IsExist As Boolean = False

            With objMaster

                .noRetur = Me.txtNoRetur.Text
                ' Existence is decided from the number as typed. A new return with an empty number
                ' finds no row and is inserted below.
                IsExist = (.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0)

                ' An approve request on a header that is already posted stops here with an
                ' exception, and nothing is written.
                If fposting Then
                    If .Posting.Value Then
                        Throw New Exception("Transaksi sudah di Approval..")
                    End If
                End If

                If Len(Trim(Me.txtNoRetur.Text)) = 0 Then
                    Dim objDetail As New returPembCashHD
                    ' A blank number is replaced by one generated for the current date. That
                    ' number is later handed to _Open so the text box picks it up.
                    newRetur = Trim(.GenerateRetur(Date.Now).Value)
                    .noRetur = Trim(newRetur)
                Else
                    .noRetur = Trim(Me.txtNoRetur.Text)
                End If

                .tglRetur = CommonFunction.CDate(Me.txtTanggal.Text, "dd-MM-yyyy")
                .noBPB = Trim(Me.txtNoBPB.Text)
                .kdGudang = Trim(Me.txtKodeGudang.Text)
                .kdLokasi = Me.ddlLokasi.SelectedItem.Value
                .kdSupplier = Trim(Me.txtKodeSupplier.Text)

                .Ppn = Me.chkPPn.Checked

                ' The tax rate is stored from the current setting whether or not PPn is ticked.
                ' The Ppn flag decides whether it is used when the return is reopened.
                .FPpn = CDbl(Methods.GetSettingParameter("ppn", HisConfiguration.AppId))
                ' Every save writes Posting as False. Posting is then set only through
                ' History.DoPosting in the approve path below.
                .Posting = False
                .PostingTrm = False

                .usrInsert = LoggedOnUserID
                .usrUpdate = LoggedOnUserID

                .Catatan = Trim(Me.ddlCatatan.SelectedItem.Value)

                .Deal = String.Empty

                If IsExist Then
                    .Update()
                Else
                    .Insert()
                End If

                If fposting Then
                    Dim objHist As New History
                    objHist.updater = LoggedOnUserID
                    objHist.DoPosting(transType.farReturPembelian, .noRetur.Value)
                End If
            End With

            objMaster.Dispose()

            ' Reopening refreshes every control from the stored header. An empty newRetur makes
            ' _Open use the number already in the text box.
            _Open(DRAVANIXRecStatus.CurrentRecord, newRetur)

        End Sub

        ''' <summary>
        ''' _save runs first so the header exists and txtNoRetur holds its number before the detail
        ''' row is written against it.
        ''' </summary>
        Private Sub AddNewRetur(Optional ByVal fpostingdt As Boolean = False, Optional ByVal opnobatch As String = "")
            _save()

            Dim objDetail As New returPembCashDT
            Dim IsExist As Boolean = False
            Dim Proses As Boolean = False

            Dim stbDiskonPc, stbHarga, stbQty As Double

            With objDetail
                .noRetur = Trim(Me.txtNoRetur.Text)

                ' An empty counter always means a new row. With a counter, the stored row is
                ' looked up to choose between update and insert.
                If Len(Trim(Retur_AddNewRow_txtCounter.Text)) = 0 Then
                    IsExist = False
                Else
                    .noRetur = Trim(Me.txtNoRetur.Text)
                    .Counter = New SqlGuid(Trim(Retur_AddNewRow_txtCounter.Text))
                    IsExist = (.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0)
                End If

                .noRetur = Trim(Me.txtNoRetur.Text)
                If Len(Retur_AddNewRow_txtCounter.Text.ToString.Trim) > 0 Then
                    .Counter = New SqlGuid(Trim(Retur_AddNewRow_txtCounter.Text))
                End If
                .kdBarang = Trim(Retur_AddNewRow_txtKodeItem.Text.ToUpper)
                .nmBarang = Retur_AddNewRow_txtNamaItem.Text.Trim
                .Satuan = Trim(Retur_AddNewRow_ddlSatuan.SelectedItem.Value)
                .Faktor = CDbl(Trim(Retur_AddNewRow_txtFaktor.Text))
                stbHarga = CDbl(Trim(Retur_AddNewRow_txtharga.Text))
                stbQty = CDbl(Trim(Retur_AddNewRow_txtKuantitas.Text))
                stbDiskonPc = CDbl(Trim(Retur_AddNewRow_txtDiskonPc.Text))
                .Harga = New SqlMoney(stbHarga)
                .Qty = stbQty
                .Diskon = stbDiskonPc
                .noBatch = Trim(Retur_AddnewRow_txtNoBatch.Text)
                ' A blank expiry date is stored as the current date and time.
                If Len(Trim(Retur_AddNewRow_txtExpired.Text)) > 0 Then
                    .Expired = CommonFunction.CDate(Trim(Retur_AddNewRow_txtExpired.Text), "dd-MM-yyyy")
                Else
                    .Expired = Date.Now
                End If
                .CNote = String.Empty

                .Ganti = False

                .nonMaster = Retur_AddNewRow_chkNonMaster.Checked

                .usrInsert = LoggedOnUserID
                .usrUpdate = LoggedOnUserID

                ' An update hides the panel, since editing one row is done. An insert leaves the
                ' panel open for the next row.
                If IsExist Then
                    .Counter = New SqlGuid(Retur_AddNewRow_txtCounter.Text)
                    Proses = .Update()
                    CommonFunction.ShowPanel(panelReturAddNewRow, False)
                Else
                    Proses = .Insert()
                End If

                ' The grid and the form are refreshed only when the write reports success, so a
                ' failed write keeps the typed values.
                If Proses = True Then
                    Call UpdateViewGridRetur()
                    Me.clearAddNewRow()
                End If

            End With

            objDetail.Dispose()

        End Sub
        ''' <summary>
        ''' Rebuilds the grid and all totals from the stored rows. Each row subtotal is qty times
        ''' price minus the row discount percentage; qty 3 at 10,000 with 5 percent gives 30,000
        ''' minus 1,500, or 28,500. The header percentage and the stored tax rate in lblPPn are then
        ''' applied to the sum of the row subtotals.
        ''' </summary>
        Private Sub UpdateViewGridRetur()
            Dim stbTotal As Double = 0
            Dim stbDiskonPc As Double = 0
            Dim stbDiskonDT As Double = 0
            Dim stbDDPc As Double = 0
            Dim stbSubTotal As Double = 0
            Dim stbDiskonRp As Double = 0
            Dim stbMaterai As Double = 0
            Dim stbPajak As Double = 0
            Dim stbGrandTotal As Double = 0

            Dim objDetail As New returPembCashDT
            Dim objDataDT As DataTable

            With objDetail
                .noRetur = Trim(Me.txtNoRetur.Text)
                objDataDT = .SelectByNoRetur
            End With

            objDetail.Dispose()

            ' The subtotal columns are added to the fetched table only for display and sorting.
            ' Nothing is written back.
            objDataDT.Columns.Add("subtotal", GetType(Decimal))
            objDataDT.Columns.Add("subtotalRp", GetType(Decimal))

            Dim rowsData As DataRow() = objDataDT.Select

            If rowsData.Length > 0 Then
                Dim idx As Integer = 1
                Dim subTotal As Double = 0
                Dim stbHarga2 As Double = 0
                Dim stbQty3 As Double = 0
                Dim stbDiskonPc2 As Double = 0
                Dim stbDiskonDT2 As Double = 0
                Dim stbDiskonDT3 As Double = 0
                Dim stbTotal2 As Double = 0
                lblTotal.Text = String.Empty

                While (idx <= rowsData.Length)
                    subTotal = CDbl(rowsData(idx - 1).Item("qty"))
                    stbHarga2 = CDbl(rowsData(idx - 1).Item("harga"))
                    stbDiskonPc2 = CDbl(rowsData(idx - 1).Item("diskon"))
                    stbDiskonDT3 = (stbHarga2 * subTotal) * stbDiskonPc2 / 100
                    stbSubTotal = (stbHarga2 * subTotal) - stbDiskonDT3

                    stbTotal += stbSubTotal
                    stbDDPc += stbDiskonDT3 + stbDiskonDT2

                    ' DataTable column lookup falls back to a case-insensitive match, so
                    ' "subTotal" writes into the "subtotal" column added above.
                    rowsData(idx - 1).Item("subTotal") = stbSubTotal

                    idx = idx + 1
                End While
            End If

            gridRetur.DataSource = objDataDT.DefaultView
            gridRetur.DataBind()

            ' The bound view is kept in session so BindDataGrid can re-sort it without another
            ' database read.
            Session("DictatedDV") = objDataDT.DefaultView

            stbPajak = CDbl(lblPPn.Text)
            stbDiskonPc = CDbl(txtHdDiskonPc.Text)
            stbMaterai = CDbl(txtMaterai.Text)
            stbDiskonRp = (stbTotal) * stbDiskonPc / 100
            ' With a row total of 28,500, no header discount and a stored rate of 10, the tax is
            ' 2,850 and the final total is 31,350.
            stbGrandTotal = (stbTotal - stbDiskonRp) * (1 + stbPajak / 100)

            txtHdDiskonRp.Text = Format(stbDiskonRp, "#,##0.00")

            txtPPn.Text = Format(((stbTotal - stbDiskonRp) * stbPajak / 100), "#,##0.00")

            lblTotal.Text = Format(stbTotal, "#,##0.00")

            lblTotalAkhir.Text = Format(stbGrandTotal, "#,##0.00")
        End Sub
        ''' <summary>
        ''' Removes the single row identified by number and the counter set from the grid, then
        ''' clears the panel and recomputes the totals.
        ''' </summary>
        Private Sub _deleteRetur()
            Dim objDetail As New returPembCashDT

            With objDetail
                .noRetur = Trim(Me.txtNoRetur.Text)
                .Counter = New SqlGuid(Trim(Me.Retur_AddNewRow_txtCounter.Text))
                .Delete()
            End With

            objDetail.Dispose()
            clearAddNewRow()
            UpdateViewGridRetur()
        End Sub
        ''' <summary>
        ''' Removes every row under the current number. It is used only before the header itself is
        ''' deleted.
        ''' </summary>
        Private Sub _deleteAllRetur()
            Dim objDetail As New returPembCashDT

            With objDetail
                .noRetur = Trim(Me.txtNoRetur.Text)
                .DeleteByNoRetur()
            End With

            objDetail.Dispose()
        End Sub
        ''' <summary>
        ''' The unit list is rebuilt for the item before the stored unit is selected, otherwise that
        ''' unit might not be in the list. Non-master rows keep their stored unit, so the list is
        ''' locked for them.
        ''' </summary>
        Private Sub OpenDetil()
            Dim objDetail As New returPembCashDT

            With objDetail
                .noRetur = Me.txtNoRetur.Text.Trim
                .Counter = New SqlGuid(Retur_AddNewRow_txtCounter.Text.Trim)
                If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then

                    Me.Retur_AddNewRow_chkNonMaster.Checked = .nonMaster.Value
                    Me.Retur_AddNewRow_txtKodeItem.Text = .kdBarang.Value.Trim
                    Me.loadSatuanItem()
                    Me.Retur_AddNewRow_txtNamaItem.Text = .nmBarang.Value.Trim
                    Me.Retur_AddNewRow_txtKuantitas.Text = Format(.Qty.Value, "#,##0.00")
                    Me.Retur_AddNewRow_txtharga.Text = Format(.Harga.Value, "#,##0.00")
                    Me.Retur_AddNewRow_txtDiskonPc.Text = Format(.Diskon.Value, "#,##0.00")
                    CommonFunction.SelectListItem(Me.Retur_AddNewRow_ddlSatuan, .Satuan.Value.Trim)
                    Me.Retur_AddNewRow_txtFaktor.Text = CStr(.Faktor.Value)
                    Me.Retur_AddNewRow_txtExpired.Text = Format(.Expired.Value, "dd-MM-yyyy")
                    Me.Retur_AddnewRow_txtNoBatch.Text = .noBatch.Value.Trim

                    If Retur_AddNewRow_chkNonMaster.Checked Then
                        Retur_AddNewRow_ddlSatuan.Enabled = False
                    Else
                        Retur_AddNewRow_ddlSatuan.Enabled = True
                    End If
                End If
            End With

            objDetail.Dispose()
        End Sub
        ''' <summary>
        ''' Fills the add-row panel from the purchase line returned for the number in txtNoBPB,
        ''' including its counter, unit, factor, price and expiry.
        ''' </summary>
        Private Sub _OpenRetur(ByVal recStatus As DRAVANIXRecStatus)
            Dim objDetailData As New cashDt

            With objDetailData
                .Nobukti = txtNoBPB.Text.Trim
                .Posting = False
                If .SelectByNoBukti(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    Me.Retur_AddNewRow_txtCounter.Text = .Counter.Value.ToString
                    Me.Retur_AddNewRow_txtKodeItem.Text = .Kdbarang.Value.Trim
                    Me.loadSatuanItem()
                    Dim objMaster As New inventoryItem
                    With objMaster
                        If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                            Me.Retur_AddNewRow_txtNamaItem.Text = .Nmdesc1.Value.Trim
                            Me.chkNonStock.Checked = .NonStock.Value
                        Else
                            Me.Retur_AddNewRow_txtNamaItem.Text = String.Empty
                            Me.chkNonStock.Checked = False
                        End If
                    End With

                    Me.Retur_AddNewRow_txtKuantitas.Text = .Qty.Value.ToString
                    CommonFunction.SelectListItem(Me.Retur_AddNewRow_ddlSatuan, Trim(.Satuan.Value))
                    Me.Retur_AddNewRow_txtFaktor.Text = .Faktor.Value.ToString
                    Me.Retur_AddNewRow_txtharga.Text = .Harga.Value.ToString
                    Me.Retur_AddNewRow_txtExpired.Text = Format(.Expired.Value, "dd-MM-yyyy")
                End If
            End With

            objDetailData.Dispose()
        End Sub
        ''' <summary>
        ''' Loads the purchase by number and takes its supplier and PPn flag. The tax figures are
        ''' reset to zero so they are recomputed for the return. A CurrentRecord miss clears the
        ''' warehouse, location, supplier and discount fields.
        ''' </summary>
        Private Sub _OpenPembelian(ByVal recStatus As DRAVANIXRecStatus)
            Dim objMaster As New cashHd

            With objMaster
                .Nobukti = Me.txtNoBPB.Text
                If .SelectOne(recStatus).Rows.Count > 0 Then

                    Me.txtNoBPB.Text = .Nobukti.Value
                    Me.txtKodeSupplier.Text = .Kdsupplier.Value.Trim

                    Me._openSupplier(DRAVANIXRecStatus.CurrentRecord)

                    Me.chkPPn.Checked = .Ppn.Value
                    Me.lblPPn.Text = "0.00"
                    Me.txtPPn.Text = "0.00"
                Else
                    If Not recStatus = DRAVANIXRecStatus.CurrentRecord Then
                        Exit Sub
                    End If

                    Me.txtKodeGudang.Text = String.Empty
                    Me.ddlLokasi.Items.Clear()

                    Me.txtKodeSupplier.Text = String.Empty
                    Me.lblNamaSupplier.Text = String.Empty
                    Me.lblAlamat.Text = String.Empty
                    Me.lblKota.Text = String.Empty
                    Me.lblTelepon.Text = String.Empty
                    Me.lblFax.Text = String.Empty
                    Me.lblKodePos.Text = String.Empty
                    Me.lblContact.Text = String.Empty
                    Me.txtHdDiskonPc.Text = "0.00"
                    Me.txtHdDiskonRp.Text = "0.00"
                    Me.chkPPn.Checked = False
                    Me.lblPPn.Text = "0.00"
                    Me.txtPPn.Text = "0.00"

                End If
            End With

            objMaster.Dispose()

        End Sub
        ''' <summary>
        ''' Shows the warehouse name, or an empty name when the code is unknown or blank.
        ''' </summary>
        Private Sub _OpenGudang()
            Dim objMaster As New gudang
            With objMaster
                .KdGudang = Trim(Me.txtKodeGudang.Text)
                If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    Me.txtNamaGudang.Text = Trim(.NmGudang.Value)
                Else
                    Me.txtNamaGudang.Text = String.Empty
                End If
            End With

            objMaster.Dispose()
        End Sub
        ''' <summary>
        ''' Fills the supplier labels from the code in the box, or resets them to the "undefined"
        ''' caption when no supplier matches.
        ''' </summary>
        Private Sub _openSupplier(ByVal recStatus As DRAVANIXRecStatus)
            Dim objMaster As New supplier

            With objMaster
                .KdSupplier = Me.txtKodeSupplier.Text
                If objMaster.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    Me.lblNamaSupplier.Text = .NamaSupplier.Value.Trim
                    Me.lblInformasiSupplier.Text = "Informasi supplier : " & .NamaSupplier.Value.Trim
                    Me.lblAlamat.Text = .Alamat.Value.Trim
                    Me.lblKota.Text = .Kota.Value.Trim
                    Me.lblTelepon.Text = .Telepon.Value.Trim
                    Me.lblFax.Text = .Faximili.Value.Trim
                    Me.lblKodePos.Text = .Kodepos.Value.Trim
                    Me.lblContact.Text = .Cperson.Value.Trim
                Else
                    Me.lblNamaSupplier.Text = String.Empty
                    Me.lblInformasiSupplier.Text = "Informasi supplier : undefined"
                    Me.lblAlamat.Text = String.Empty
                    Me.lblKota.Text = String.Empty
                    Me.lblTelepon.Text = String.Empty
                    Me.lblFax.Text = String.Empty
                    Me.lblKodePos.Text = String.Empty
                    Me.lblContact.Text = String.Empty
                End If
            End With

            objMaster.Dispose()
        End Sub


        ''' <summary>
        ''' A known item gets its own unit list. An unknown code, such as a non-master row, gets the
        ''' standard "SATUAN" list instead.
        ''' </summary>
        Private Sub loadSatuanItem()
            Dim objItem As New inventoryItem

            With objItem
                .KdBarang = Me.Retur_AddNewRow_txtKodeItem.Text
                If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    If Me.Retur_AddNewRow_ddlSatuan.Items.Count > 0 Then
                        Me.Retur_AddNewRow_ddlSatuan.Items.Clear()
                    End If
                    CommonFunction.SetDropDownLisToSatuan(Me.Retur_AddNewRow_ddlSatuan, Trim(Retur_AddNewRow_txtKodeItem.Text), False)
                Else
                    Me.Retur_AddNewRow_ddlSatuan.Items.Clear()
                    CommonFunction.SetDropDownLisToStdData(Me.Retur_AddNewRow_ddlSatuan, "SATUAN", False)
                End If
            End With

            objItem.Dispose()
        End Sub
        ''' <summary>
        ''' For a known item, the unit list holds the small unit and, when it differs, the large
        ''' unit. The price follows the selected unit, the quantity starts at 1, and the stock is
        ''' read for the current warehouse and location.
        ''' </summary>
        Private Sub _OpenItem(ByVal recStatus As DRAVANIXRecStatus)
            If Len(Me.Retur_AddNewRow_txtKodeItem.Text.Trim) = 0 Then
                Me.Retur_AddNewRow_txtNamaItem.Text = String.Empty
                Me.Retur_AddNewRow_ddlSatuan.Items.Clear()
                Me.Retur_AddnewRow_txtNoBatch.Text = String.Empty
                Me.Retur_AddNewRow_txtExpired.Text = String.Empty
                Me.Retur_AddNewRow_txtFaktor.Text = String.Empty
                Me.Retur_AddNewRow_txtKuantitas.Text = "0.00"
                Me.Retur_AddNewRow_txtharga.Text = "0.00"
            Else

                Dim objItem As New inventoryItem

                With objItem
                    .KdBarang = Me.Retur_AddNewRow_txtKodeItem.Text
                    If .SelectOne(recStatus).Rows.Count > 0 Then
                        If Not recStatus = DRAVANIXRecStatus.CurrentRecord Then
                            Me.Retur_AddNewRow_txtKodeItem.Text = .KdBarang.Value
                        End If
                        Me.Retur_AddNewRow_txtNamaItem.Text = .Nmdesc1.Value.Trim
                        If Me.Retur_AddNewRow_ddlSatuan.Items.Count > 0 Then
                            Me.Retur_AddNewRow_ddlSatuan.Items.Clear()
                        End If

                        If .Satuanbs.Value.Trim = .Satuankc.Value.Trim Then
                            Me.Retur_AddNewRow_ddlSatuan.Items.Add(.Satuankc.Value.Trim)
                        Else
                            Me.Retur_AddNewRow_ddlSatuan.Items.Add(.Satuankc.Value.Trim)
                            Me.Retur_AddNewRow_ddlSatuan.Items.Add(.Satuanbs.Value.Trim)
                        End If

                        ' With no explicit selection a DropDownList reports its first item as
                        ' selected, which here is the small unit added first.
                        If Me.Retur_AddNewRow_ddlSatuan.SelectedItem.Value = .Satuankc.Value.Trim Then
                            Me.Retur_AddNewRow_txtharga.Text = Format(.Hargadsr.Value, "#,##0.00")
                        ElseIf Me.Retur_AddNewRow_ddlSatuan.SelectedItem.Value = .Satuanbs.Value.Trim Then
                            Me.Retur_AddNewRow_txtharga.Text = Format(.Hargadsrb.Value, "#,##0.00")
                        End If

                        Me.Retur_AddNewRow_txtKuantitas.Text = "1"
                        Me.chkNonStock.Checked = .NonStock.Value
                    Else
                        If Not recStatus = DRAVANIXRecStatus.CurrentRecord Then
                            Exit Sub
                        End If

                        Me.Retur_AddNewRow_txtNamaItem.Text = String.Empty
                        Me.chkNonStock.Checked = False
                        Me.Retur_AddNewRow_ddlSatuan.Items.Clear()
                        Me.Retur_AddNewRow_txtKuantitas.Text = "0.00"
                        Me.Retur_AddNewRow_txtharga.Text = "0.00"
                    End If
                End With

                objItem.Dispose()

                _cekStock()
            End If
        End Sub
        ''' <summary>
        ''' Sets the price for the chosen unit. Without a purchase number it uses the item's list
        ''' prices. With one, it converts the price of the purchase line found by number and
        ''' counter. A line priced at 500 per small unit with a factor of 10 gives 5,000 for the
        ''' large unit, and the reverse direction divides by the factor.
        ''' </summary>
        Private Sub _PilihSatuan(ByVal recStatus As DRAVANIXRecStatus)
            If Len(Me.txtNoBPB.Text.Trim) = 0 Then
                If Len(Me.Retur_AddNewRow_txtKodeItem.Text.Trim) = 0 Then
                    Exit Sub
                End If

                Dim objMaster As New inventoryItem

                With objMaster
                    .KdBarang = Me.Retur_AddNewRow_txtKodeItem.Text.Trim
                    If .SelectOne(recStatus).Rows.Count > 0 Then
                        If Not recStatus = DRAVANIXRecStatus.CurrentRecord Then
                            Me.Retur_AddNewRow_txtKodeItem.Text = .KdBarang.Value
                        End If

                        If Me.Retur_AddNewRow_ddlSatuan.SelectedItem.Value = .Satuanbs.Value.Trim Then
                            Me.Retur_AddNewRow_txtharga.Text = Format(.Hargadsrb.Value, "#,##0.00")
                        ElseIf Me.Retur_AddNewRow_ddlSatuan.SelectedItem.Value = .Satuankc.Value.Trim Then
                            Me.Retur_AddNewRow_txtharga.Text = Format(.Hargadsr.Value, "#,##0.00")
                        End If
                    Else
                        If Not recStatus = DRAVANIXRecStatus.CurrentRecord Then
                            Exit Sub
                        End If

                        Me.Retur_AddNewRow_ddlSatuan.Items.Clear()
                        Me.Retur_AddNewRow_txtharga.Text = String.Empty
                    End If
                End With

                objMaster.Dispose()
            Else
                If Len(Me.Retur_AddNewRow_txtKodeItem.Text.Trim) = 0 Then
                    Exit Sub
                End If

                Dim objMaster As New cashHd
                With objMaster
                    .Nobukti = Trim(Me.txtNoBPB.Text)
                    .CounterDt = New SqlGuid(Trim(Me.Retur_AddNewRow_txtCounter.Text))
                    If .SelectByCounter(recStatus).Rows.Count > 0 Then
                        If Not recStatus = DRAVANIXRecStatus.CurrentRecord Then
                            Me.Retur_AddNewRow_txtKodeItem.Text = .kdBarangDt.Value
                        End If
                        If Me.Retur_AddNewRow_ddlSatuan.SelectedItem.Value = .SatuanBs.Value.Trim Then
                            If .SatuanDt.Value = .SatuanBs.Value Then
                                Me.Retur_AddNewRow_txtharga.Text = Format(.HargaDt.Value, "#,##0.00")
                            Else
                                Me.Retur_AddNewRow_txtharga.Text = Format(.HargaDt.Value * .FaktorDt.Value, "#,##0.00")
                            End If
                        ElseIf Me.Retur_AddNewRow_ddlSatuan.SelectedItem.Value = .SatuanKc.Value.Trim Then
                            If .SatuanDt.Value = .SatuanKc.Value Then
                                Me.Retur_AddNewRow_txtharga.Text = Format(.HargaDt.Value, "#,##0.00")
                            Else
                                Me.Retur_AddNewRow_txtharga.Text = Format(.HargaDt.Value / .FaktorDt.Value, "#,##0.00")
                            End If
                        End If

                    Else
                        If Not recStatus = DRAVANIXRecStatus.CurrentRecord Then
                            Exit Sub
                        End If

                        Me.Retur_AddNewRow_ddlSatuan.Items.Clear()

                        Me.Retur_AddNewRow_txtharga.Text = String.Empty
                    End If
                End With

                objMaster.Dispose()
            End If
        End Sub

        ''' <summary>
        ''' Looks up the conversion factor for this item and unit. When no factor row exists it
        ''' falls back to opfaktor, which is 1 unless the caller passes a different value.
        ''' </summary>
        Private Sub _OpenFaktor(ByVal recStatus As DRAVANIXRecStatus, Optional ByVal opfaktor As Double = 1)
            If Len(Me.Retur_AddNewRow_txtKodeItem.Text.Trim) = 0 Then
                Exit Sub
            End If

            If Me.Retur_AddNewRow_ddlSatuan.SelectedItem Is Nothing OrElse Len(Me.Retur_AddNewRow_ddlSatuan.SelectedItem.Value) = 0 Then
                Exit Sub
            End If

            Dim objMaster As New faktor

            With objMaster
                .KdBarang = Me.Retur_AddNewRow_txtKodeItem.Text.Trim
                .Satuanalt = Me.Retur_AddNewRow_ddlSatuan.SelectedItem.Value.Trim
                If .SelectOne(recStatus).Rows.Count > 0 Then
                    ' A found factor is shown with grouping and two decimals, for example
                    ' 1,000.00. AddNewRetur later parses it back with CDbl.
                    Me.Retur_AddNewRow_txtFaktor.Text = Format(.Faktor.Value, "#,##0.00")
                Else
                    Me.Retur_AddNewRow_txtFaktor.Text = CStr(opfaktor)
                End If
            End With

            objMaster.Dispose()
        End Sub
        ''' <summary>
        ''' Shows the balance for the item in the chosen warehouse and location. The box shows 0.00
        ''' when any of the three is missing or the balance query returns no row.
        ''' </summary>
        Private Sub _cekStock()
            Dim DtData As DataTable
            If Len(Trim(Me.Retur_AddNewRow_txtKodeItem.Text)) = 0 Or _
                Len(Trim(Me.txtKodeGudang.Text)) = 0 Or IsNothing(Me.ddlLokasi.SelectedItem) Then
                Me.AddNewRow_QtyStock.Text = "0.00"
                Exit Sub
            End If
            Dim ObjStock As New inventoryItem : With ObjStock
                If .CountSaldoByGdLokasi(Trim(Retur_AddNewRow_txtKodeItem.Text), Trim(txtKodeGudang.Text), Trim(ddlLokasi.SelectedItem.Value)).Rows.Count > 0 Then
                    Me.AddNewRow_QtyStock.Text = .Saldo.Value.ToString
                Else
                    Me.AddNewRow_QtyStock.Text = "0.00"
                End If
            End With
            ObjStock.Dispose()
            ObjStock = Nothing
        End Sub
#End Region

#Region "Temp"
        ''' <summary>
        ''' Builds the row shape handed to InsertSalinPembelian, with one row per copied purchase
        ''' line. ByRef lets the caller receive the new table.
        ''' </summary>
        Private Sub createTmpTable(ByRef tbl As DataTable)
            tbl = New DataTable

            With tbl
                .Columns.Add("noretur", Type.GetType("System.String"))
                .Columns.Add("counter", Type.GetType("System.String"))
                .Columns.Add("kdbarang", Type.GetType("System.String"))
                .Columns.Add("nmbarang", Type.GetType("System.String"))
                .Columns.Add("satuan", Type.GetType("System.String"))
                .Columns.Add("qty", Type.GetType("System.Double"))
                .Columns.Add("faktor", Type.GetType("System.Double"))
                .Columns.Add("harga", Type.GetType("System.Double"))
                .Columns.Add("diskon", Type.GetType("System.Double"))
                .Columns.Add("nobatch", Type.GetType("System.String"))
                .Columns.Add("ganti", Type.GetType("System.Boolean"))
                .Columns.Add("cnote", Type.GetType("System.String"))
                .Columns.Add("expired", Type.GetType("System.String"))
                .Columns.Add("nonmaster", Type.GetType("System.Boolean"))
            End With
        End Sub
        ''' <summary>
        ''' Each ticked purchase line is reread by number and counter, checked against the quantity
        ''' entered and the remaining quantity, and added to the temporary table. The header is
        ''' saved and the rows inserted only after the whole loop passes, so an exception leaves
        ''' nothing written.
        ''' </summary>
        Private Sub SalinPembelian()
            Dim _tbl As DataTable
            Dim countItem As Integer = 0
            Dim sb As New System.Text.StringBuilder
            Dim objDetail As returPembCashDT

            createTmpTable(_tbl)

            For Each itm As DataGridItem In gridSalinPembelian.Items
                Dim chkKlm As CheckBox = CType(itm.FindControl("_chkPesan"), CheckBox)
                Dim stbCounter As Label = CType(itm.FindControl("_lblCounter"), Label)
                Dim stbNoBPB As Label = CType(itm.FindControl("_lblTerima"), Label)
                Dim txtQty As TextBox = CType(itm.FindControl("txtQtyRetur"), TextBox)
                Dim txtQtySisa As TextBox = CType(itm.FindControl("txtQtySisa"), TextBox)

                Dim objItem As inventoryItem

                'Jika dichecklist
                If chkKlm.Checked = True Then
                    countItem = countItem + 1
                    Dim objData As New cashDt
                    Try

                    With objData
                        .Nobukti = stbNoBPB.Text.Trim
                        .Counter = New SqlGuid(stbCounter.Text.Trim)
                        If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                            Dim r As DataRow = _tbl.NewRow
                            r("noretur") = Trim(Me.txtNoRetur.Text)
                            r("counter") = Trim(stbCounter.Text)

                            r("kdbarang") = .Kdbarang.Value.Trim

                            objItem = New inventoryItem
                            objItem.KdBarang = .Kdbarang
                            If objItem.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                                r("nmbarang") = objItem.Nmdesc1.Value.Trim
                            Else
                                r("nmbarang") = String.Empty
                            End If

                            r("satuan") = .Satuan.Value.Trim

                            ' A zero quantity or one above the remaining quantity aborts the whole
                            ' copy with an exception.
                            If CDbl(Trim(txtQty.Text)) = 0 Then
                                Throw New Exception("Qty Retur harus lebih dari 0 !")
                            End If

                            If CDbl(Trim(txtQty.Text)) > CDbl(txtQtySisa.Text.Trim) Then
                                Throw New Exception("Qty Retur tidak boleh lebih dari Qty Sisa !")
                            End If

                            r("faktor") = .Faktor.Value
                            Dim Qty As Double = CDbl(Trim(txtQty.Text))

                            ' A negative quantity passes the checks above and is stopped here. It
                            ' is reported through ExceptionManager and the copy ends without
                            ' saving.
                            If Qty <= 0 Then
                                DRAVANIX.Common.ExceptionManager.Publish(New Exception("Qty Retur tidak valid !"))
                                Exit Sub
                            End If

                            Dim stbHarga2 As Double = CDbl(.Harga.Value)
                            Dim stbDiskonPc2 As Double = CDbl(.Diskon.Value)
                            Dim stbDiskonDT2 As Double = 0
                            stbDiskonDT2 = stbHarga2 * Qty * stbDiskonPc2 / 100

                            r("qty") = Qty
                            r("harga") = stbHarga2
                            r("diskon") = stbDiskonPc2
                            r("nobatch") = String.Empty
                            r("expired") = .Expired.Value
                            r("ganti") = False
                            r("cnote") = String.Empty
                            r("nonmaster") = False
                            _tbl.Rows.Add(r)
                        End If
                    End With
                    Finally
                        objData.Dispose()
                        ' Resetting to Nothing matters because Visual Basic keeps the value of a
                        ' variable declared inside a loop body across iterations. Without it, the
                        ' next ticked line could dispose the same object a second time.
                        If Not objItem Is Nothing Then objItem.Dispose()
                        objItem = Nothing
                    End Try
                End If
            Next
            ' Submitting with no line ticked is refused before the header is saved.
            If countItem = 0 Then
                Throw New Exception("Anda belum memilih barang yang akan diretur !")
            End If
            CommonFunction.ShowPanel(panelHeader, True)
            CommonFunction.ShowPanel(panelReturAddNewRow, False)
            CommonFunction.ShowPanel(panelSalinRetur, False)

            _save() '-- save header terlebih dahulu utk mendapatkan nomor transaksi BPB

            objDetail = New returPembCashDT
            ' All copied rows are inserted in one call with the return date, the user and the
            ' number that _save has just placed in txtNoRetur.
            objDetail.InsertSalinPembelian(_tbl, CommonFunction.CDate(txtTanggal.Text, "dd-MM-yyyy"), LoggedOnUserID, Trim(Me.txtNoRetur.Text))
            objDetail.Dispose()
            objDetail = Nothing
            UpdateViewGridRetur()
        End Sub
        ''' <summary>
        ''' Highlights a row on the client when its checkbox is clicked.
        ''' </summary>
        Private Sub gridSalinPembelian_ItemCreated(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridSalinPembelian.ItemCreated
            If e.Item.ItemType = ListItemType.Item Or _
                e.Item.ItemType = ListItemType.AlternatingItem Then

                Dim ChkPesan As CheckBox = CType(e.Item.FindControl("_chkPesan"), CheckBox)
                ChkPesan.Attributes.Add("OnClick", "javascript:colorRow(this);")
            End If
        End Sub
        ''' <summary>
        ''' Lists the lines of the purchase whose number is in txtNoBPB, as the rows the user can
        ''' tick for copying.
        ''' </summary>
        Private Sub UpdateViewGridSalinPembelian()
            Dim objDetailData As New cashDt
            Dim objDataDT As DataTable

            With objDetailData
                .Nobukti = Trim(Me.txtNoBPB.Text)
                objDataDT = .SelectForSalinPembelian()
            End With

            objDetailData.Dispose()

            Me.gridSalinPembelian.DataSource = objDataDT.DefaultView
            Me.gridSalinPembelian.DataBind()
        End Sub
#End Region

        ''' <summary>
        ''' Clicking the same column again flips the direction, and clicking a new column starts
        ''' ascending. For example, qty gives "qty asc", qty again gives "qty desc", and harga then
        ''' gives "harga asc". The choice is kept in session between postbacks.
        ''' </summary>
        Private Sub gridRetur_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridRetur.SortCommand
            Dim GridSortExpression As String = CType(Session("SortExp"), String)
            Dim GridSortDirection As String = CType(Session("SortDir"), String)

            If Not GridSortExpression = e.SortExpression Then
                GridSortExpression = e.SortExpression
                GridSortDirection = "asc"
            Else
                If GridSortDirection = "asc" Then
                    GridSortDirection = "desc"
                Else
                    GridSortDirection = "asc"
                End If
            End If

            Session("SortExp") = GridSortExpression
            Session("SortDir") = GridSortDirection

            Me.BindDataGrid(GridSortExpression & " " & GridSortDirection)
        End Sub

        ''' <summary>
        ''' Sorts the view saved by the last UpdateViewGridRetur and saves it back. An empty
        ''' expression rebinds the view in its current order.
        ''' </summary>
        Private Sub BindDataGrid(ByVal sortExpression As String)
            Dim dv As DataView = CType(Session("DictatedDV"), DataView)

            If sortExpression.Length > 0 Then
                dv.Sort = sortExpression
                Session("DictatedDV") = dv
            End If
            gridRetur.DataSource = dv
            gridRetur.DataBind()
        End Sub

        ''' <summary>
        ''' The selected radio value picks one of two report codes for the current return number.
        ''' The string returned by UrlPrintPreview is written directly into the response.
        ''' </summary>
        Private Sub btnRightPanelPrint_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnRightPanelPrint.Click
            Select Case rdbCetakan.SelectedValue
                Case "ctkReturPTDenganHarga"
                    Dim ObjRawatJalan As New MyReport
                    With ObjRawatJalan
                        .ReportCode = "89009"
                        .AddParameters(txtNoRetur.Text.Trim, False)
                        Response.Write(.UrlPrintPreview(Context.Request.Url.Host, "medicalrecord"))
                    End With
                    ObjRawatJalan.Dispose()
                    ObjRawatJalan = Nothing
                Case "ctkReturPTTanpaHarga"
                    Dim ObjRawatJalan As New MyReport
                    With ObjRawatJalan
                        .ReportCode = "89008"
                        .AddParameters(txtNoRetur.Text.Trim, False)
                        Response.Write(.UrlPrintPreview(Context.Request.Url.Host, "medicalrecord"))
                    End With
                    ObjRawatJalan.Dispose()
                    ObjRawatJalan = Nothing
            End Select
        End Sub
    End Class
End Namespace
