Imports DRAVANIX.Common.Framework
Imports DRAVANIX.BussinessRules
Imports DRAVANIX.Common.BussinessRules
Imports System.Data.SqlTypes
Imports System.Web.UI.WebControls

Namespace Web.secure.transaksi.Farmasi.Pembelian.ReturPembelian

    ''' <summary>
    ''' Code-behind for one return document raised against a goods receipt. The page has a header
    ''' (return number, receipt, warehouse, location, supplier, discounts, tax) and a grid of lines,
    ''' each taken from a receipt line. Header writes go through _save, and line writes go through
    ''' AddNewRetur, which saves the header first. Almost every change ends in UpdateViewGridRetur,
    ''' which recomputes the totals. Before any edit, IsPosting re-reads the stored approval flag so
    ''' that an approved return stays read-only.
    ''' </summary>
    Public Class returPemb
        Inherits PageBase

        ''' <summary>
        ''' Module key used in three places: the access check in Page_Load (through the page's
        ''' default indexer), the toolbar's MenuID, and the AllowEdit/AllowDelete checks that decide
        ''' which toolbar buttons appear. Changing it moves every one of those checks to a different
        ''' permission entry at once.
        ''' </summary>
        Private MODULE_ID As String = "83002"
        Private _post As Boolean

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

#Region "Page Event"

        ''' <summary>
        ''' Runs on every request, but only the access check repeats on postbacks; a user without
        ''' the module permission gets an exception instead of the page. Everything inside the
        ''' IsPostBack block runs once, because the toolbar, panels, client-side onclick attributes
        ''' and dropdown contents are carried by view state on later postbacks.
        ''' </summary>
        Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
            ' Put user code to initialize the page here
            ' Limitasi akses
            If Not Me(MODULE_ID) Then Throw New Exception("ACCESS DENIED<br/>You might not have permission to view this directory or page.<br/>If you believe you should be able to view this directory or page, please contact your System Administrator.")
            If Not Page.IsPostBack Then

                'Toolbar
                Me.CSSToolbar.UserGroupID = LoggedOnUserGroupID.Trim()
                Me.CSSToolbar.MenuID = MODULE_ID.Trim()

                setToolbarVisibleButton()

                ' Both side panels start hidden. The add-row panel is opened only by the grid's
                ' "_AddNewRow" or "Edit" commands. It is closed by Done, by record navigation, or
                ' by a successful line update.
                CommonFunction.ShowPanel(Me.panelReturAddNewRow, False)
                CommonFunction.ShowPanel(Me.panelSalinRetur, False)

                ' When ReadQueryString reports true the method returns here, so prepareScreen, the
                ' lookup wiring below and the final DataBind are all skipped for that request.
                Dim hasQueryString As Boolean = ReadQueryString()
                If hasQueryString = True Then
                    Exit Sub
                Else
                    Call prepareScreen()
                End If

                'lookup referensi Header
                lBtnNoRetur.Attributes.Add("OnClick", "ShowDialogReturPemb('" & txtNoRetur.ClientID & "');")
                ' Clicking the supplier lookup opens two dialogs in turn: the supplier picker,
                ' then the posted-receipt picker filtered by the supplier code in the box at that
                ' moment. The code passes through JavaScript replace('#','!~'), which with a
                ' string pattern changes only the first '#'.
                lbtnKodeSupplier.Attributes.Add("OnClick", "ShowDialogSupplierRPemb('" & txtKodeSupplier.ClientID & "');" & _
                                                "ShowDialogPenerimaanPosting('" & txtNoBPB.ClientID & "',document.getElementById('" & txtKodeSupplier.ClientID & "').value.replace('#','!~'));")

                'lookup referensi AddNewRow
                lBtnKodeItem.Attributes.Add("OnClick", "ShowDialogCounterTerima('" & Retur_AddNewRow_txtCounter.ClientID & "',document.getElementById('" & txtNoBPB.ClientID & "').value);")

                lbtnGudang.Attributes.Add("OnClick", "ShowDialogGudang('" & txtGudang.ClientID & "');")
                lbtnNoBPB.Attributes.Add("OnClick", "ShowDialogPenerimaanPosting('" & txtNoBPB.ClientID & "',document.getElementById('" & txtKodeSupplier.ClientID & "').value.replace('#','!~'));")

                'tambahan confirmasi save
                btnSaveRetur.Attributes.Add("onclick", "return konfirmasi()")
                ' Binds the whole page once, so binding expressions in the markup are evaluated
                ' after the fields above are set.
                Me.DataBind()
            End If
        End Sub

#End Region

#Region "control event"

        ''' <summary>
        ''' Fires when the receipt-line lookup writes a counter. The "nilai" validation group must
        ''' pass before anything loads, so an invalid form leaves the add-row fields as they are.
        ''' </summary>
        Private Sub Retur_AddNewRow_txtCounter_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Retur_AddNewRow_txtCounter.TextChanged
            Page.Validate("nilai")
            If Not Page.IsValid Then
                Exit Sub
            End If
            _OpenCounter(BussinessRules.DRAVANIXRecStatus.CurrentRecord)
        End Sub
        ''' <summary>
        ''' Typing or looking up a return number reloads the whole header and its lines for that
        ''' number.
        ''' </summary>
        Private Sub txtNoRetur_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNoRetur.TextChanged
            _Open(BussinessRules.DRAVANIXRecStatus.CurrentRecord)
        End Sub
        ''' <summary>
        ''' Order matters here. The warehouse name is refreshed first, then the location list is
        ''' rebuilt for the new warehouse, and only then is the balance read, because _cekStock
        ''' needs a selected location and shows 0.00 without one.
        ''' </summary>
        Private Sub txtGudang_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtGudang.TextChanged
            _OpenGudang()
            CommonFunction.SetDropDownLisToLokasi(ddlLokasi, txtGudang.Text, False)
            _cekStock()
        End Sub
        Private Sub ddlLokasi_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlLokasi.SelectedIndexChanged
            _cekStock()
        End Sub
        ''' <summary>
        ''' Loading a receipt copies its supplier and tax flag onto the return header.
        ''' </summary>
        Private Sub txtNoBPB_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNoBPB.TextChanged
            _OpenPenerimaan(BussinessRules.DRAVANIXRecStatus.CurrentRecord)
        End Sub
        ''' <summary>
        ''' A non-empty code loads the item (name, unit list, list price, quantity 1) and then the
        ''' factor for whichever unit the rebuilt list selects. _OpenFaktor must run second because
        ''' it reads the dropdown that _OpenItem fills.
        ''' </summary>
        Private Sub Retur_AddNewRow_txtKodeItem_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Retur_AddNewRow_txtKodeItem.TextChanged
            If Len(Retur_AddNewRow_txtKodeItem.Text) > 0 Then
                _OpenItem(BussinessRules.DRAVANIXRecStatus.CurrentRecord)
                _OpenFaktor(BussinessRules.DRAVANIXRecStatus.CurrentRecord)
            Else
                Retur_AddNewRow_lblNamaItem.Text = String.Empty
                Retur_AddNewRow_ddlSatuan.Items.Clear()
                Retur_AddNewRow_txtFaktor.Text = String.Empty
                Retur_AddNewRow_txtKuantitas.Text = "0.00"
                Retur_AddNewRow_txtharga.Text = "0.00"
            End If
        End Sub

        ''' <summary>
        ''' The price is recalculated for the newly chosen unit before the factor is looked up, so
        ''' price and factor always describe the same unit.
        ''' </summary>
        Private Sub Retur_AddNewRow_ddlSatuan_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Retur_AddNewRow_ddlSatuan.SelectedIndexChanged
            _PilihSatuan(BussinessRules.DRAVANIXRecStatus.CurrentRecord)
            _OpenFaktor(BussinessRules.DRAVANIXRecStatus.CurrentRecord)
        End Sub
        Private Sub Retur_btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Retur_btnDone.Click
            CommonFunction.ShowPanel(Me.panelReturAddNewRow, False)
        End Sub


        ''' <summary>
        ''' Adding or updating a line passes three gates in order: page validation, the user group's
        ''' authorisation for the chosen warehouse and location, and, for stock items only, a stock
        ''' check on the quantity in base units. Example: 2 in a unit with factor 12 checks 24 units
        ''' against the balance. CDbl throws on empty or non-numeric text, so quantity, factor and
        ''' stock boxes must hold numbers before this runs.
        ''' </summary>
        Private Sub Retur_btnAddNewRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Retur_btnAddNewRow.Click
            Page.Validate()
            If Not Page.IsValid Then
                Exit Sub
            End If
            If Not DRAVANIX.Common.Methods.OtorisasiUserGroupGudangLokasi(LoggedOnUserGroupID.Trim(), txtGudang.Text.Trim, ddlLokasi.SelectedItem.Value.Trim, "FM_") Then
                CommonFunction.MsgBox(Me, "Anda Tidak Memiliki Otorisasi Untuk Melakukan Transaksi Di Gudang " & lblNamaGudang.Text.Trim & " dan Lokasi " & ddlLokasi.SelectedItem.Text.Trim)
            Else
                Dim intQty As Double = CDbl(Retur_AddNewRow_txtKuantitas.Text)
                Dim intFaktor As Double = CDbl(Retur_AddNewRow_txtFaktor.Text)
                Dim intQtyStock As Double = CDbl(AddNewRow_QtyStock.Text)

                ' Items flagged non-stock skip the stock check entirely. The flag comes from the
                ' item master via _OpenItem or _OpenCounter, and clearAddNewRow resets it to
                ' unchecked.
                If chkNonStock.Checked = False Then
                    'Cek Stock
                    Call CommonFunction.cekStock(Trim(Retur_AddNewRow_txtKodeItem.Text), Trim(txtGudang.Text), Trim(ddlLokasi.SelectedItem.Value), intQty * intFaktor)
                End If
                AddNewRetur()
            End If
        End Sub

        ''' <summary>
        ''' Each command first re-reads the stored header through IsPosting. An approved return
        ''' therefore cannot be changed even if the page still shows an editable state; in that case
        ''' the record is reopened to refresh the screen and nothing else happens.
        ''' </summary>
        Private Sub gridRetur_ItemCommand(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles gridRetur.ItemCommand
            Dim lbl As System.Web.UI.WebControls.Label
            Dim lblDiskonPc As System.Web.UI.WebControls.Label
            Dim lblDiskonPc2 As System.Web.UI.WebControls.Label
            Dim lblExpired As System.Web.UI.WebControls.Label
            Dim lblNoBatch As System.Web.UI.WebControls.Label
            Dim lblFaktor As System.Web.UI.WebControls.Label
            Dim lblKodeItem As System.Web.UI.WebControls.Label
            Dim lblHarga As System.Web.UI.WebControls.Label
            Dim lblSubTotal As System.Web.UI.WebControls.Label
            Dim lblNamaItem As System.Web.UI.WebControls.Label
            Dim lblSatuan As System.Web.UI.WebControls.Label
            Dim lblTarif As System.Web.UI.WebControls.Label

            Dim strCommandName As String = e.CommandName
            Debug.WriteLine(e.CommandName)
            Select Case strCommandName
                Case "_AddNewRow"
                    If IsPosting() Then
                        CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa ditambah lagi.")
                        _Open(BussinessRules.DRAVANIXRecStatus.CurrentRecord)
                        Exit Sub
                    End If

                    ' Opens the add-row panel with a blank line: quantity starts at 1 and the
                    ' counter is cleared, which AddNewRetur treats as a new line rather than an
                    ' edit.
                    CommonFunction.ShowPanel(Me.panelReturAddNewRow, True)
                    Retur_AddNewRow_txtKodeItem.Text = String.Empty
                    Retur_AddNewRow_lblNamaItem.Text = String.Empty
                    Retur_AddNewRow_txtKuantitas.Text = "1"
                    Retur_AddNewRow_ddlSatuan.Items.Clear()
                    Retur_AddNewRow_txtFaktor.Text = "0.00"
                    Retur_AddNewRow_txtharga.Text = String.Empty
                    Retur_AddNewRow_txtCounter.Text = String.Empty
                    Retur_AddNewRow_txtExpired.Text = String.Empty
                    Retur_AddnewRow_txtNoBatch.Text = String.Empty

                ' Deletes a single line after the same approval check as the other commands.
                Case "__delete"
                    If IsPosting() Then
                        CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa dihapus.")
                        _Open(BussinessRules.DRAVANIXRecStatus.CurrentRecord)
                        Exit Sub
                    End If

                    lblKodeItem = e.Item.FindControl("_lblKodeItem")
                    lblNoBatch = e.Item.FindControl("_lblNoBatch")
                    ' The row's grid key is copied into the counter box before deleting, because
                    ' _deleteRetur reads the counter from that box and not from its arguments.
                    Retur_AddNewRow_txtCounter.Text = CType(gridRetur.DataKeys(e.Item.ItemIndex), Guid).ToString()
                    If Not lblKodeItem Is Nothing Then
                        _deleteRetur(lblKodeItem.Text, lblNoBatch.Text)
                    End If

                ' Loads the chosen grid row into the add-row panel for editing. Putting the row's
                ' key into the counter box is what makes AddNewRetur later update this line
                ' instead of inserting a new one.
                Case "Edit"
                    If IsPosting() Then
                        CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa diubah.")
                        _Open(BussinessRules.DRAVANIXRecStatus.CurrentRecord)
                        Exit Sub
                    End If

                    CommonFunction.ShowPanel(Me.panelReturAddNewRow, True)
                    'Load data Salin Retur ke texbox 
                    lblKodeItem = e.Item.FindControl("_lblKodeItem")
                    lblNamaItem = e.Item.FindControl("_lblNamaItem")
                    lblTarif = e.Item.FindControl("_lblKuantitas")
                    lblSatuan = e.Item.FindControl("_lblSatuan")
                    lblDiskonPc = e.Item.FindControl("_lblDiskonPc")
                    lblDiskonPc2 = e.Item.FindControl("_lblDiskonPc2")
                    lblHarga = e.Item.FindControl("_lblHarga")
                    lblSubTotal = e.Item.FindControl("_lblSubTotal")
                    lblExpired = e.Item.FindControl("_lblExpired")
                    lblNoBatch = e.Item.FindControl("_lblNoBatch")
                    lblFaktor = e.Item.FindControl("_lblFaktor")

                    Retur_AddNewRow_txtCounter.Text = CType(gridRetur.DataKeys(e.Item.ItemIndex), Guid).ToString()

                    Retur_AddNewRow_txtKodeItem.Text = Trim(lblKodeItem.Text)
                    ' The unit list is rebuilt for the item before SelectListItem picks the row's
                    ' unit. Reversing these steps would select a unit in the old list and then
                    ' lose the choice.
                    loadSatuanItem()
                    Retur_AddNewRow_lblNamaItem.Text = Trim(lblNamaItem.Text)
                    Retur_AddNewRow_txtKuantitas.Text = Trim(lblTarif.Text)
                    Retur_AddNewRow_txtharga.Text = Trim(lblHarga.Text)
                    Retur_AddNewRow_txtDiskonPc.Text = Trim(lblDiskonPc.Text)
                    Retur_AddNewRow_txtDiskonPc2.Text = Trim(lblDiskonPc2.Text)
                    CommonFunction.SelectListItem(Me.Retur_AddNewRow_ddlSatuan, Trim(lblSatuan.Text))
                    Retur_AddNewRow_txtFaktor.Text = Trim(lblFaktor.Text)
                    Retur_AddNewRow_txtExpired.Text = Trim(lblExpired.Text)
                    Retur_AddnewRow_txtNoBatch.Text = Trim(lblNoBatch.Text)

                    ' Refreshes the stock figure for the loaded item at the current warehouse and
                    ' location.
                    _cekStock()
            End Select
        End Sub

        Private Sub gridRetur_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridRetur.ItemCreated
            Select Case e.Item.ItemType
                Case ListItemType.Item, ListItemType.AlternatingItem
                    ' Attaches a client-side delete confirmation to each data row's delete button;
                    ' a false result from dlgDeleteRecordInGrid stops the "__delete" postback.
                    Dim ibtnDelete As ImageButton = e.Item.FindControl("__ibtnDelete")
                    If Not ibtnDelete Is Nothing Then
                        ibtnDelete.Attributes.Add("OnClick", "javascript:return dlgDeleteRecordInGrid();")
                    End If
            End Select
        End Sub
        Private Sub btnSalinRetur_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSalinRetur.Click
        End Sub

        Private Sub btnSaveRetur_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveRetur.Click
        End Sub

        Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        End Sub

        Private Sub gridSalinRetur_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridSalinRetur.ItemCreated
        End Sub
        Private Sub txtHdDiskonPc_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHdDiskonPc.TextChanged
            hitungTotalAll()
        End Sub
        ''' <summary>
        ''' Works backwards from a rupiah header discount typed by the user: the percentage is
        ''' derived from the invoice total, then tax and grand total are recomputed. Example: total
        ''' 1,000,000 and discount 50,000 give 50,000 / 1,000,000 × 100 = 5.00%. With a tax rate of
        ''' 10, tax is (1,000,000 − 50,000) × 10 / 100 = 95,000 and the grand total is 1,045,000. A
        ''' zero total sets the percentage to 0.00 instead of dividing, and tax is zero while the
        ''' tax box is unchecked.
        ''' </summary>
        Private Sub txtHdDiskonRp_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHdDiskonRp.TextChanged
            Dim totalDT As Double = 0
            Dim diskon As Double = 0
            Dim PPn As Double
            Dim ddlPPn As CheckBox = chkPPn
            If ddlPPn.Checked = False Then
                PPn = 0
            Else
                PPn = DRAVANIX.Common.HisConfiguration.SetVar_PPn
            End If

            Dim totAkhir As Double = 0
            Dim hdDiskonrp As Double = 0
            Dim Hd_ppn As Double = 0


            ' These are implicit String-to-Double conversions of text formatted with thousands
            ' separators. The text must parse under the current culture; non-numeric text throws.
            hdDiskonrp = txtHdDiskonRp.Text
            totalDT = lblTotal.Text 'total faktur

            If totalDT <> 0 Then
                txtHdDiskonPc.Text = Format(hdDiskonrp / totalDT * 100, "#,##0.00")
            Else
                txtHdDiskonPc.Text = "0.00"
            End If
            diskon = hdDiskonrp
            Hd_ppn = ((totalDT) - diskon) + ((totalDT - diskon) * PPn / 100)
            txtHdDiskonRp.Text = Format(diskon, "#,##0.00")
            txtPPn.Text = Format((totalDT - diskon) * PPn / 100, "#,##0.00")
            lblTotalAkhir.Text = Format(Hd_ppn, "#,##0.00")
        End Sub
        ''' <summary>
        ''' Toggling tax recomputes from the percentage discount, so the rupiah discount is
        ''' re-derived from txtHdDiskonPc rather than kept as typed.
        ''' </summary>
        Private Sub chkPPn_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPPn.CheckedChanged
            hitungTotalAll()
        End Sub

#End Region

#Region "Toolbar Function"
        ''' <summary>
        ''' Sets the button set for an editable return: Void and Print hidden, Save and Approve
        ''' shown when the user may edit the module, Delete shown when the user may delete. For
        ''' approved returns, _Open's posted branch and _initToolbarAfterPosting override this.
        ''' </summary>
        Private Sub setToolbarVisibleButton()
            With Me.CSSToolbar
                .VisibleButton(CSSToolbarItem.tidVoid) = False
                .VisibleButton(CSSToolbarItem.tidPrint) = False
                .VisibleButton(CSSToolbarItem.tidSave) = Me.AllowEdit(MODULE_ID.Trim)
                .VisibleButton(CSSToolbarItem.tidApprove) = Me.AllowEdit(MODULE_ID.Trim)
                .VisibleButton(CSSToolbarItem.tidDelete) = Me.AllowDelete(MODULE_ID.Trim)
            End With

        End Sub

        ''' <summary>
        ''' Approve and Save both refuse an approved return and an empty grid, then call _save;
        ''' Approve passes true so the posting step runs after the header is written. Next and
        ''' Previous close and clear the add-row panel before navigating, so a half-entered line is
        ''' not carried onto another return.
        ''' </summary>
        Private Sub mdlToolbar_commandBarClick(ByVal sender As Object, ByVal e As CSSToolbarItem) Handles CSSToolbar.CSSToolbarItemClick
            Select Case e
                Case CSSToolbarItem.tidApprove
                    If IsPosting() Then
                        CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa diposting lagi.")
                        _initToolbarAfterPosting()
                        Exit Sub
                    Else
                        ' Counts the rows rendered in the grid, so it reflects the last
                        ' UpdateViewGridRetur and not a fresh read of the stored lines.
                        If gridRetur.Items.Count <= 0 Then
                            CommonFunction.MsgBox(Me, "Belum ada item yang dipilih")
                            Exit Sub
                        End If

                        _save(True, False, False)
                    End If
                Case CSSToolbarItem.tidDelete
                    If IsPosting() Then
                        CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa dihapus.")
                        _initToolbarAfterPosting()
                        Exit Sub
                    Else
                        _deleteNoRetur()
                    End If
                Case CSSToolbarItem.tidNew
                    Call prepareScreen()
                Case CSSToolbarItem.tidNext
                    CommonFunction.ShowPanel(Me.panelReturAddNewRow, False)
                    clearAddNewRow()
                    _Open(BussinessRules.DRAVANIXRecStatus.NextRecord)
                Case CSSToolbarItem.tidPrevious
                    CommonFunction.ShowPanel(Me.panelReturAddNewRow, False)
                    clearAddNewRow()
                    _Open(BussinessRules.DRAVANIXRecStatus.PreviousRecord)
                Case CSSToolbarItem.tidSave
                    If IsPosting() Then
                        CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa disimpan lagi.")
                        _Open(BussinessRules.DRAVANIXRecStatus.CurrentRecord)
                        Exit Sub
                    Else
                        If gridRetur.Items.Count <= 0 Then
                            CommonFunction.MsgBox(Me, "Belum ada item yang dipilih")
                            Exit Sub
                        End If

                        _save(False, False, False)
                    End If
            End Select
        End Sub
#End Region

#Region "Other Function"

        Private Function ReadQueryString() As Boolean
        End Function

        ''' <summary>
        ''' Resets the page to a blank new return. Date is today, warehouse and location come from
        ''' the "gdretur" and "lkretur" settings, the supplier is empty, totals are zero, and the
        ''' reference dropdowns are reloaded. The location list must be built from the warehouse
        ''' before the default location is selected. UpdateViewGridRetur then runs with an empty
        ''' return number, so the grid is bound with no lines.
        ''' </summary>
        Private Sub prepareScreen()

            'init Header Retur
            txtNoRetur.Text = String.Empty
            txtTglRetur.Text = Format(Now(), "dd-MM-yyyy")
            txtNoBPB.Text = String.Empty
            txtGudang.Text = DRAVANIX.Common.Methods.GetSettingParameter("gdretur", DRAVANIX.Common.HisConfiguration.AppId)
            lblNamaGudang.Text = String.Empty
            _OpenGudang()
            ddlLokasi.Items.Clear()
            CommonFunction.SetDropDownLisToLokasi(Me.ddlLokasi, txtGudang.Text.Trim, False)
            CommonFunction.SelectListItem(Me.ddlLokasi, DRAVANIX.Common.Methods.GetSettingParameter("lkretur", DRAVANIX.Common.HisConfiguration.AppId))
            ddlCatatan.Items.Clear()
            ddlPenggantian.Items.Clear()
            chkPosting.Checked = False
            chkPPn.Checked = False
            txtKodeSupplier.Text = String.Empty
            lblNamaSupplier.Text = String.Empty
            lblInformasiSupplier.Text = "Informasi supplier : undefined"
            lblAlamat.Text = String.Empty
            lblKota.Text = String.Empty
            lblTelepon.Text = String.Empty
            lblFax.Text = String.Empty
            lblKodePos.Text = String.Empty
            lblContact.Text = String.Empty

            lblTotal.Text = "0.00"
            lblTotalDiskonDT.Text = "0.00"
            txtHdDiskonPc.Text = "0.00"
            txtHdDiskonRp.Text = "0.00"
            txtMaterai.Text = "0.00"
            lblPPn.Text = "0.00"
            txtPPn.Text = "0.00"
            lblTotalAkhir.Text = "0.00"

            initField()
            clearAddNewRow()
            UpdateViewGridRetur()

            ' The first two grid columns are hidden for approved returns by _Open and
            ' _initToolbarAfterPosting, so they must be shown again for a new return.
            gridRetur.Columns(0).Visible = True
            gridRetur.Columns(1).Visible = True

            CommonFunction.ShowPanel(pnlPosting, False)

            'set button
            setToolbarVisibleButton()

            btnSalinRetur.Enabled = True

        End Sub

        ''' <summary>
        ''' Blanks the add-row panel. An empty counter is what marks the next AddNewRetur call as an
        ''' insert. The add button stays enabled only while chkPosting on the page is unchecked.
        ''' </summary>
        Private Sub clearAddNewRow()
            Retur_AddNewRow_txtCounter.Text = String.Empty
            Retur_AddNewRow_txtKodeItem.Text = String.Empty
            chkNonStock.Checked = False
            Retur_AddNewRow_lblNamaItem.Text = String.Empty
            Retur_AddNewRow_txtKuantitas.Text = "0.00"
            AddNewRow_QtyStock.Text = "0.00"
            lblError.Text = String.Empty
            Retur_AddNewRow_ddlSatuan.Items.Clear()
            Retur_AddNewRow_txtFaktor.Text = "0.00"
            Retur_AddNewRow_txtExpired.Text = String.Empty
            Retur_AddnewRow_txtNoBatch.Text = String.Empty
            Retur_AddNewRow_txtharga.Text = "0.00"
            Retur_AddNewRow_txtDiskonPc.Text = "0.00"
            Retur_AddNewRow_txtDiskonPc2.Text = "0.00"

            If chkPosting.Checked = True Then
                Retur_btnAddNewRow.Enabled = False
            Else
                Retur_btnAddNewRow.Enabled = True
            End If
        End Sub

        ''' <summary>
        ''' Fills ddlCatatan and ddlPenggantian from the standard-data groups "CTTRET" and
        ''' "DEALRET". Callers clear both lists first, so reloading does not duplicate entries.
        ''' </summary>
        Private Sub initField()
            CommonFunction.SetDropDownLisToStdData(ddlCatatan, "CTTRET", False)
            CommonFunction.SetDropDownLisToStdData(ddlPenggantian, "DEALRET", False)
        End Sub

        Private Sub hitungDiskon()

        End Sub
        ''' <summary>
        ''' Recomputes header discount, tax and grand total from the percentage discount. The base
        ''' is the invoice total minus the item discount total; the rupiah discount is base ×
        ''' percent / 100; tax applies to the base after that discount. Example: total 1,000,000
        ''' with no item discount and 5% gives a 50,000 discount; with a rate of 10, tax is 95,000
        ''' and the grand total 1,045,000. The configured rate applies only while the tax box is
        ''' checked.
        ''' </summary>
        Private Sub hitungTotalAll()
            Dim totalDT As Double = 0
            Dim diskon As Double = 0
            Dim hdDiskon As Double = 0
            Dim totAkhir As Double = 0
            Dim hdDiskonPc As Double = 0
            Dim hdDiskonrp As Double = 0
            Dim PPn As Double
            Dim cppn As Boolean = chkPPn.Checked

            hdDiskonrp = 0
            Dim Hd_ppn As Double = 0

            If Not cppn Then
                PPn = 0
            Else
                PPn = DRAVANIX.Common.HisConfiguration.SetVar_PPn
            End If

            totalDT = lblTotal.Text 'total faktur
            diskon = lblTotalDiskonDT.Text 'total diskon dari item

            cppn = chkPPn.Checked

            hdDiskonPc = txtHdDiskonPc.Text

            hdDiskonrp = ((totalDT) - diskon) * hdDiskonPc / 100
            Hd_ppn = ((totalDT) - diskon - hdDiskonrp) + ((totalDT - diskon - hdDiskonrp) * PPn / 100)
            txtHdDiskonRp.Text = Format(hdDiskonrp, "#,##0.00")
            txtPPn.Text = Format((totalDT - diskon - hdDiskonrp) * PPn / 100, "#,##0.00")
            lblTotalAkhir.Text = Format(Hd_ppn, "#,##0.00")
        End Sub

        ''' <summary>
        ''' Reads the approval flag from the stored header, not from chkPosting, so the check holds
        ''' even when the page state is stale. A number with no stored header, including an empty
        ''' number, counts as not posted.
        ''' </summary>
        Private Function IsPosting() As Boolean
            Dim oRetur As returPembHD = New returPembHD
            With oRetur
                .NoRetur = txtNoRetur.Text.Trim
                If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    IsPosting = .Posting.Value
                Else
                    IsPosting = False
                End If
            End With
            oRetur.Dispose()
            oRetur = Nothing
        End Function

        ''' <summary>
        ''' Locks the screen for an approved return: no new lines, first two grid columns hidden,
        ''' posting panel shown, and Approve, Save and Delete hidden. Unlike _Open's posted branch,
        ''' it leaves the Void button's visibility as it was.
        ''' </summary>
        Private Sub _initToolbarAfterPosting()
            Retur_btnAddNewRow.Enabled = False
            gridRetur.Columns(0).Visible = False
            gridRetur.Columns(1).Visible = False

            CommonFunction.ShowPanel(pnlPosting, True)

            'set button
            With Me.CSSToolbar
                .VisibleButton(CSSToolbarItem.tidApprove) = False
                .VisibleButton(CSSToolbarItem.tidSave) = False
                .VisibleButton(CSSToolbarItem.tidDelete) = False
            End With
            btnSalinRetur.Enabled = False
        End Sub
        ''' <summary>
        ''' Loads a return header and updates the whole screen from it. When Max is non-empty it
        ''' overrides the number in the box; _save uses this to open a freshly created number. With
        ''' Next or Previous and no record found, the screen is left as it was. With CurrentRecord
        ''' and no record found, the header is cleared to a blank return.
        ''' </summary>
        Private Sub _Open(ByVal recStatus As DRAVANIX.BussinessRules.DRAVANIXRecStatus, Optional ByVal Max As String = "")
            Dim oRetur As returPembHD = New returPembHD
            With oRetur

                If Len(Trim(Max)) = 0 Then
                    .NoRetur = txtNoRetur.Text
                Else
                    .NoRetur = Trim(Max)
                End If

                If .SelectOne(recStatus).Rows.Count > 0 Then
                    txtNoRetur.Text = .NoRetur.Value

                    txtTglRetur.Text = Format(.TgRetur.Value, "dd-MM-yyyy")
                    txtNoBPB.Text = .NoBPB.Value
                    txtGudang.Text = .KdGudang.Value.Trim
                    ' Called directly so the warehouse name and location list are rebuilt before
                    ' the stored location is selected; selecting first would target the old list.
                    txtGudang_TextChanged(Nothing, Nothing)
                    CommonFunction.SelectListItem(Me.ddlLokasi, .KdLokasi.Value.Trim)
                    CommonFunction.SelectListItem(Me.ddlCatatan, .Catatan.Value.Trim)
                    CommonFunction.SelectListItem(Me.ddlPenggantian, .Deal.Value.Trim)
                    txtKodeSupplier.Text = .KdSupplier.Value.Trim
                    _openSupplier(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)

                    ' The stored rupiah discount is shown here, but UpdateViewGridRetur at the end
                    ' of this method recomputes it from the percentage and the line totals.
                    txtHdDiskonPc.Text = .Diskonpc.Value.ToString
                    txtHdDiskonRp.Text = Format(CType(.Diskonrp.Value, Decimal), "#,##0.00")
                    If .Ppn.Value = True Then
                        chkPPn.Checked = True
                        ' lblPPn holds the stored tax rate, not an amount; UpdateViewGridRetur
                        ' uses it as the rate when computing the grand total.
                        lblPPn.Text = .Fppn.Value.ToString
                    Else
                        chkPPn.Checked = False
                        lblPPn.Text = "0.00"
                    End If

                    chkPosting.Checked = .Posting.Value
                    If chkPosting.Checked Then
                        Retur_btnAddNewRow.Enabled = False
                        gridRetur.Columns(0).Visible = False
                        gridRetur.Columns(1).Visible = False

                        CommonFunction.ShowPanel(pnlPosting, True)

                        'set button
                        With Me.CSSToolbar
                            .VisibleButton(CSSToolbarItem.tidApprove) = False
                            .VisibleButton(CSSToolbarItem.tidSave) = False
                            .VisibleButton(CSSToolbarItem.tidDelete) = False
                            .VisibleButton(CSSToolbarItem.tidVoid) = Me.AllowEdit(MODULE_ID.Trim)
                        End With
                        btnSalinRetur.Enabled = False
                    Else
                        Retur_btnAddNewRow.Enabled = True
                        gridRetur.Columns(0).Visible = True
                        gridRetur.Columns(1).Visible = True

                        CommonFunction.ShowPanel(pnlPosting, False)
                        'set button
                        setToolbarVisibleButton()
                        btnSalinRetur.Enabled = True
                    End If
                Else
                    ' Navigating past the first or last record finds nothing. Leaving here keeps
                    ' the current return on screen and skips the DataBind and grid refresh below.
                    If recStatus <> BussinessRules.DRAVANIXRecStatus.CurrentRecord Then
                        oRetur.Dispose()
                        Exit Sub
                    End If

                    txtTglRetur.Text = Format(Now(), "dd-MM-yyyy")
                    txtNoRetur.Text = String.Empty
                    txtGudang.Text = String.Empty
                    ddlLokasi.Items.Clear()
                    ddlCatatan.Items.Clear()
                    ddlPenggantian.Items.Clear()
                    txtKodeSupplier.Text = String.Empty
                    lblNamaSupplier.Text = String.Empty
                    lblAlamat.Text = String.Empty
                    lblKota.Text = String.Empty
                    lblTelepon.Text = String.Empty
                    lblFax.Text = String.Empty
                    lblKodePos.Text = String.Empty
                    lblContact.Text = String.Empty

                    txtHdDiskonPc.Text = "0.00"
                    txtHdDiskonRp.Text = "0.00"
                    txtMaterai.Text = "0.00"
                    lblPPn.Text = "0.00"
                    txtPPn.Text = "0.00"
                    lblTotalAkhir.Text = "0.00"

                    initField()
                    UpdateViewGridRetur()

                    gridRetur.Columns(0).Visible = True
                    gridRetur.Columns(1).Visible = True

                    CommonFunction.ShowPanel(pnlPosting, False)

                    'set button
                    setToolbarVisibleButton()
                    btnSalinRetur.Enabled = True

                End If
            End With
            oRetur.Dispose()
            oRetur = Nothing
            ' The grid refresh comes after the header fields are set because it reads txtNoRetur,
            ' txtHdDiskonPc, lblPPn and txtMaterai.
            Page.DataBind()

            UpdateViewGridRetur()
        End Sub

        ''' <summary>
        ''' Removes the detail lines before the header; an empty number does nothing. The screen is
        ''' reset only when the header delete reports success.
        ''' </summary>
        Private Sub _deleteNoRetur()
            If Len(txtNoRetur.Text.Trim) = 0 Then
                Exit Sub
            Else
                'delete detail retur
                _deleteAllRetur()
                Dim oRetur As returPembHD = New returPembHD
                With oRetur
                    .NoRetur = Trim(txtNoRetur.Text)
                    If .Delete Then
                        prepareScreen()
                    End If
                End With
                oRetur.Dispose()
                oRetur = Nothing
            End If
        End Sub
        ''' <summary>
        ''' Writes the header from the form, inserting or updating depending on whether the number
        ''' already exists. If the "nilai" validation group fails, nothing is written and the number
        ''' box is left unchanged, which AddNewRetur relies on. When the "stlokasi" setting is "1",
        ''' the location status is checked first with transaction code "1011".
        ''' </summary>
        Private Sub _save(Optional ByVal fposting As Boolean = False, Optional ByVal opvalidasi As Boolean = False, Optional ByVal opbayar As Boolean = False)
            Page.Validate("nilai")
            If Not Page.IsValid Then
                Exit Sub
            End If

            'cek lokasi
            If DRAVANIX.Common.Methods.GetSettingParameter("stlokasi", DRAVANIX.Common.HisConfiguration.AppId) = "1" Then
                Dim optransno As String = "1011"
                CommonFunction.cekStatusLokasi(Trim(txtGudang.Text), Trim(ddlLokasi.SelectedItem.Value), Trim(optransno))
            End If

            Dim NewID As String = ""
            Dim iDy As Integer = 1

            Dim oretur As returPembHD = New returPembHD
            Dim UpdateOK As Boolean = False
            With oretur
                .NoRetur = txtNoRetur.Text
                ' Existence is decided before a new ID is generated, so an empty number always
                ' leads to an insert.
                UpdateOK = .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0
                If Len(Trim(txtNoRetur.Text)) = 0 Then
                    Dim orTerima As returPembHD = New returPembHD
                    ' A blank number gets a new ID from CreateID for the current time. NewID is
                    ' passed to _Open at the end so the screen switches to the saved number.
                    NewID = .CreateID(Date.Now).Value.Trim
                    .NoRetur = Trim(NewID)
                Else
                    .NoRetur = Trim(txtNoRetur.Text)
                End If
                .TgRetur = CommonFunction.CDate(txtTglRetur.Text, "dd-MM-yyyy")
                .NoBPB = Trim(txtNoBPB.Text)
                .KdGudang = Trim(txtGudang.Text)
                .KdLokasi = ddlLokasi.SelectedItem.Value
                .KdSupplier = Trim(txtKodeSupplier.Text)
                .Diskonpc = CDbl(txtHdDiskonPc.Text)
                .Diskonrp = CType(Me.txtHdDiskonRp.Text, Decimal)
                .Ppn = chkPPn.Checked
                .Fppn = DRAVANIX.Common.HisConfiguration.SetVar_PPn
                ' Every save writes Posting and PostingTrm as False. Approval comes only through
                ' the DoPosting call below, which runs after the header write so it works on the
                ' saved record.
                .Posting = False
                .PostingTrm = False
                .Updater = LoggedOnUserID
                .Lupdate1 = Date.Now
                .Catatan = Trim(ddlCatatan.SelectedItem.Value)
                .Deal = Trim(ddlPenggantian.SelectedItem.Value)
                If UpdateOK Then
                    .Update()
                Else
                    .Insert()
                End If
                If fposting Then
                    Dim oHistory As History = New History
                    With oHistory
                        .DoPosting(BussinessRules.transType.returPemb, oretur.NoRetur.Value)
                    End With
                End If
            End With
            oretur.Dispose()
            oretur = Nothing
            ' Reopens the header, which also refreshes the grid and totals, so the page shows what
            ' was stored, including any generated number.
            _Open(BussinessRules.DRAVANIXRecStatus.CurrentRecord, NewID)

        End Sub

        ''' <summary>
        ''' Saves the header first so a new return gets its number and the line has a parent. If the
        ''' number is still empty afterwards, for example because validation failed, no line is
        ''' written. An empty counter means insert; a counter that matches a stored line means
        ''' update. fpostingdt is overwritten with the result of Insert or Update, and only success
        ''' refreshes the grid and clears the form.
        ''' </summary>
        Private Sub AddNewRetur(Optional ByVal fpostingdt As Boolean = False, Optional ByVal opnobatch As String = "")
            'cek batch dan saldo
            _save(False, False, False)
            If Len(Trim(txtNoRetur.Text)) = 0 Then
                Exit Sub
            End If

            Dim oRetur As returPembDT = New returPembDT
            Dim doUpdate As Boolean = False
            Dim qtyLama As Double = 0
            With oRetur
                .NoRetur = Trim(txtNoRetur.Text)
                If Len(Trim(Retur_AddNewRow_txtCounter.Text)) = 0 Then
                    doUpdate = False
                Else
                    .NoRetur = Trim(txtNoRetur.Text)
                    .Counter = New SqlGuid(Trim(Retur_AddNewRow_txtCounter.Text))
                    .KdBarang = Trim(Retur_AddNewRow_txtKodeItem.Text)
                    .NoBatch = Trim(Retur_AddnewRow_txtNoBatch.Text)
                    doUpdate = .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0
                    ' The existing line's quantity in base units is kept so the receipt-limit
                    ' check below does not count this line twice.
                    If doUpdate Then qtyLama = .Qty.Value * .Faktor.Value
                End If

                .NoRetur = Trim(txtNoRetur.Text)
                If Len(Retur_AddNewRow_txtCounter.Text.ToString.Trim) > 0 Then
                    ' A new line takes the counter chosen from the receipt-line lookup, so the
                    ' return line carries the same key as the receipt line it came from.
                    .Counter = New SqlGuid(Trim(Retur_AddNewRow_txtCounter.Text))
                End If

                .KdBarang = Trim(Retur_AddNewRow_txtKodeItem.Text)
                .Satuan = Trim(Retur_AddNewRow_ddlSatuan.SelectedItem.Value)
                .Faktor = CDbl(Trim(Retur_AddNewRow_txtFaktor.Text))


                'Validasi jumlah qty retur tidak boleh lebih dari qty penerimaan 

                Dim oRetur2 As New returPembDT
                ' The line being changed is still stored, so its old quantity is left out of the returned quantity
                Dim qtyRetur As Double = oRetur2.SelectQtyRetur(txtNoBPB.Text, Retur_AddNewRow_txtKodeItem.Text, BussinessRules.DRAVANIXRecStatus.CurrentRecord) - qtyLama
                oRetur2.Dispose()
                Dim oterima As penerimaanDT = New penerimaanDT()
                oterima.Noterima = txtNoBPB.Text
                oterima.Kdbarang = Retur_AddNewRow_txtKodeItem.Text
                oterima.SelectQtyForReturByKdBarang()
                Dim qtyTerima As Double = oterima.Qtyterima.Value * oterima.Faktor.Value
                oterima.Dispose()
                ' Quantities are compared in base units (quantity × factor), and SelectQtyRetur's
                ' result is added to them directly. Example: the receipt holds 10 × factor 10 =
                ' 100; stored returns are 60, including this line's old 2 × 10, leaving 40.
                ' Entering 5 × 10 gives 50 + 40 = 90 and passes. Entering 7 × 10 gives 110 and
                ' throws, leaving the stored line unchanged.
                If ((CDbl(Trim(Retur_AddNewRow_txtKuantitas.Text)) * CDbl(Trim(Retur_AddNewRow_txtFaktor.Text))) + qtyRetur) > qtyTerima Then
                    oRetur.Dispose()
                    Throw New Exception("Jumlah Qty Retur tidak boleh lebih dari Qty Penerimaan !")
                End If

                Dim totDTrp As Double
                Dim voldHarga As Double = CDbl(Trim(Retur_AddNewRow_txtharga.Text))
                Dim voldKuantitas As Double = CDbl(Trim(Retur_AddNewRow_txtKuantitas.Text))
                Dim voldpc1 As Double = CDbl(Trim(Retur_AddNewRow_txtDiskonPc.Text))
                Dim voldpc2 As Double = CDbl(Trim(Retur_AddNewRow_txtDiskonPc2.Text))
                Dim voldrp1 As Double = 0.0
                Dim voldrp2 As Double = 0.0

                ' The two line discounts cascade: the second applies to what is left after the
                ' first. Example: price 10,000 × 3 = 30,000; 10% gives 3,000; 5% of 27,000 gives
                ' 1,350; the line nets 25,650. UpdateViewGridRetur repeats the same formula from
                ' the stored percentages.
                voldrp1 = voldHarga * voldKuantitas * voldpc1 / 100
                voldrp2 = (voldHarga * voldKuantitas - voldrp1) * voldpc2 / 100

                .Harga = CType(voldHarga, Decimal)
                .Qty = voldKuantitas
                .Diskonpc = voldpc1
                .Diskonrp = CType(voldrp1, Decimal)
                .Diskonpc2 = voldpc2
                .Diskonrp2 = CType(voldrp2, Decimal)
                .NoBatch = Trim(Retur_AddnewRow_txtNoBatch.Text)
                ' Expiry is optional. A typed dd-MM-yyyy date is converted through DStr for
                ' storage; a blank box stores an empty string.
                If Len(Trim(Retur_AddNewRow_txtExpired.Text)) > 0 Then
                    .Expired = CommonFunction.DStr(CommonFunction.CDate(Trim(Retur_AddNewRow_txtExpired.Text), "dd-MM-yyyy"))
                Else
                    .Expired = String.Empty
                End If
                .CNote = String.Empty
                .Ganti = False

                If doUpdate Then
                    .Counter = New SqlGuid(Retur_AddNewRow_txtCounter.Text)
                    fpostingdt = .Update()
                    ' Only an update closes the panel. After an insert the panel stays open and is
                    ' cleared for the next line.
                    CommonFunction.ShowPanel(panelReturAddNewRow, False)
                Else
                    fpostingdt = .Insert()
                End If
                If fpostingdt Then
                    UpdateViewGridRetur()
                    clearAddNewRow()
                End If
            End With
            oRetur.Dispose()
            oRetur = Nothing
        End Sub

        ''' <summary>
        ''' Reloads every line of the current return, adds a computed subtotal column, binds the
        ''' grid and rewrites the totals. Each line's subtotal uses the same cascaded discounts as
        ''' AddNewRetur, and the header discount and tax then apply to the sum. Example: lines
        ''' totalling 1,000,000, a 5% header discount and a rate of 10 in lblPPn give discount
        ''' 50,000, tax 95,000 and grand total (1,000,000 − 50,000) × 1.10 = 1,045,000. With no
        ''' lines the grid is empty and the totals are 0.00.
        ''' </summary>
        Private Sub UpdateViewGridRetur()

            Dim oretur As New returPembDT
            Dim subtotal As Double = 0.0
            Dim totalDT As Double = 0.0
            Dim total_pajak As Double = 0.0 'pajak
            Dim total_diskonDT As Double = 0.0
            Dim totAkhir As Double = 0.0
            Dim hdDiskonRp As Double = 0.0
            Dim hdDiskonPc As Double = 0.0
            Dim totMaterai As Double = 0.0

            Dim ods As DataTable
            With oretur
                .NoRetur = Trim(txtNoRetur.Text)
                ods = .SelectByNoRetur(BussinessRules.DRAVANIXRecStatus.CurrentRecord)
            End With
            oretur.Dispose()
            oretur = Nothing
            'kolom penyesuaian
            ods.Columns.Add("subtotal", GetType(Decimal))
            Dim row() As DataRow = ods.Select()
            If (row.Length > 0) Then
                Dim loopBar As Integer = 1
                Dim qty As Double = 0
                Dim harga As Double = 0
                Dim diskonPc As Double = 0
                Dim diskonPc2 As Double = 0
                Dim diskonRp As Double = 0
                Dim diskonRp2 As Double = 0

                lblTotal.Text = String.Empty
                While loopBar <= row.Length
                    'detailgrid
                    qty = row(loopBar - 1).Item("qty")
                    harga = row(loopBar - 1).Item("harga")
                    diskonPc = row(loopBar - 1).Item("diskonpc")
                    diskonPc2 = row(loopBar - 1).Item("diskonpc2")
                    diskonRp = harga * qty * diskonPc / 100
                    diskonRp2 = (harga * qty - diskonRp) * diskonPc2 / 100
                    subtotal = (harga * qty) - diskonRp - diskonRp2
                    totalDT = totalDT + (harga * qty) - diskonRp - diskonRp2
                    total_diskonDT = total_diskonDT + diskonRp + diskonRp2
                    row(loopBar - 1).Item("subTotal") = subtotal
                    loopBar = loopBar + 1
                End While

            End If

            'input gridn
            gridRetur.DataSource = ods.DefaultView
            gridRetur.DataBind()

            'session biar bisa disortir
            Session("DictatedDV") = ods.DefaultView

            'total faktur
            total_pajak = lblPPn.Text() 'pajak
            hdDiskonPc = txtHdDiskonPc.Text()
            totMaterai = txtMaterai.Text()

            hdDiskonRp = totalDT * hdDiskonPc / 100
            totAkhir = (totalDT - hdDiskonRp) * (1 + total_pajak / 100)

            txtHdDiskonRp.Text = Format(hdDiskonRp, "#,##0.00")
            txtPPn.Text = Format((totalDT - hdDiskonRp) * total_pajak / 100, "#,##0.00")
            lblTotal.Text = Format(totalDT, "#,##0.00")
            lblTotalAkhir.Text = Format(totAkhir, "#,##0.00")

        End Sub
        ''' <summary>
        ''' Deletes one line, identified by return number, the counter taken from the counter box,
        ''' item code and batch. It then clears the add-row form and refreshes the grid and totals.
        ''' </summary>
        Private Sub _deleteRetur(ByVal ItemID As String, ByVal NoBatch As String)
            Dim oRetur As returPembDT = New returPembDT
            With oRetur
                .NoRetur = Trim(txtNoRetur.Text)
                .Counter = New SqlGuid(Trim(Retur_AddNewRow_txtCounter.Text))
                .KdBarang = Trim(ItemID)
                .NoBatch = Trim(NoBatch)
                .Delete()
            End With
            oRetur.Dispose()
            oRetur = Nothing

            clearAddNewRow()
            UpdateViewGridRetur()
        End Sub

        ''' <summary>
        ''' Removes every line of the return in one call; _deleteNoRetur runs this before deleting
        ''' the header.
        ''' </summary>
        Private Sub _deleteAllRetur()
            Dim oRetur As returPembDT = New returPembDT
            With oRetur
                .NoRetur = Trim(txtNoRetur.Text)
                .DeleteByNoRetur()
            End With
            oRetur.Dispose()
            oRetur = Nothing
        End Sub

        ''' <summary>
        ''' Fills the add-row panel from a receipt detail record for the number in txtNoBPB, with
        ''' Posting set to False in the selection. It copies counter, item, quantity, unit, factor,
        ''' price, batch and expiry. The unit list is loaded before the unit is selected so the
        ''' selection has items to match.
        ''' </summary>
        Private Sub _OpenRetur(ByVal recStatus As DRAVANIX.BussinessRules.DRAVANIXRecStatus)
            Dim oTerima As penerimaanDT = New penerimaanDT()
            With oTerima
                .Noterima = txtNoBPB.Text.Trim()
                .Posting = False

                If .SelectByNoTerima(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    Retur_AddNewRow_txtCounter.Text = .Counter.Value.ToString()

                    Retur_AddNewRow_txtKodeItem.Text = .Kdbarang.Value.Trim()
                    Call loadSatuanItem()

                    Dim oItem As inventoryItem
                    oItem = New inventoryItem
                    With oItem
                        If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                            Retur_AddNewRow_lblNamaItem.Text = .Nmdesc1.Value.Trim()
                            chkNonStock.Checked = .NonStock.Value
                        Else
                            Retur_AddNewRow_lblNamaItem.Text = String.Empty
                            chkNonStock.Checked = False
                        End If
                    End With


                    Retur_AddNewRow_txtKuantitas.Text = .Qtyterima.Value.ToString()
                    CommonFunction.SelectListItem(Me.Retur_AddNewRow_ddlSatuan, Trim(.Satuan.Value))
                    Retur_AddNewRow_txtFaktor.Text = .Faktor.Value.ToString()
                    Retur_AddNewRow_txtharga.Text = .Harga.Value.ToString()
                    Retur_AddnewRow_txtNoBatch.Text = Trim(.Nobatch.Value)
                    Retur_AddNewRow_txtExpired.Text = Format((.Expired.Value), "dd-MM-yyyy")
                Else
                End If

            End With
            oTerima.Dispose()
            oTerima = Nothing
        End Sub

        ''' <summary>
        ''' Loads the receipt header typed in txtNoBPB and copies its supplier and tax flag onto the
        ''' return. The rate labels are reset to 0.00, so totals carry no tax until a saved return
        ''' is reopened and _Open restores the stored rate. With CurrentRecord and no receipt found,
        ''' warehouse, location, supplier, discounts and tax are all cleared.
        ''' </summary>
        Private Sub _OpenPenerimaan(ByVal recStatus As DRAVANIX.BussinessRules.DRAVANIXRecStatus)
            Dim oTerimaHD As PenerimaanHD = New PenerimaanHD
            With oTerimaHD
                .Noterima = txtNoBPB.Text

                If .SelectOne(recStatus).Rows.Count > 0 Then
                    txtNoBPB.Text = .Noterima.Value

                    txtKodeSupplier.Text = .Kdsupplier.Value.Trim()
                    _openSupplier(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
                    chkPPn.Checked = .Ppn.Value
                    lblPPn.Text = "0.00"
                    txtPPn.Text = "0.00"

                Else
                    If recStatus <> BussinessRules.DRAVANIXRecStatus.CurrentRecord Then
                        Exit Sub
                    End If
                    txtGudang.Text = String.Empty
                    ddlLokasi.Items.Clear()

                    txtKodeSupplier.Text = String.Empty
                    lblNamaSupplier.Text = String.Empty
                    lblAlamat.Text = String.Empty
                    lblKota.Text = String.Empty
                    lblTelepon.Text = String.Empty
                    lblFax.Text = String.Empty
                    lblKodePos.Text = String.Empty
                    lblContact.Text = String.Empty

                    txtHdDiskonPc.Text = "0.00"
                    txtHdDiskonRp.Text = "0.00"
                    chkPPn.Checked = False
                    lblPPn.Text = "0.00"
                    txtPPn.Text = "0.00"
                End If
            End With
            oTerimaHD.Dispose()
            oTerimaHD = Nothing
        End Sub
        ''' <summary>
        ''' Loads one receipt line into the add-row panel, found by receipt number and the counter
        ''' in Retur_AddNewRow_txtCounter. Text that is not a GUID counts as not found, which with
        ''' CurrentRecord clears the panel. Quantity is not taken from the receipt line. The method
        ''' ends by refreshing the stock balance.
        ''' </summary>
        Private Sub _OpenCounter(ByVal recStatus As DRAVANIX.BussinessRules.DRAVANIXRecStatus)
            Dim oTerimaHD As PenerimaanHD = New PenerimaanHD
            With oTerimaHD
                .Noterima = Trim(txtNoBPB.Text)
                Dim gCounter As Guid
                Dim bCounterOk As Boolean = Guid.TryParse(Trim(Retur_AddNewRow_txtCounter.Text), gCounter)
                If bCounterOk Then .Counterdt = New SqlGuid(gCounter)
                If bCounterOk AndAlso .SelectByCounter(recStatus).Rows.Count > 0 Then
                    Retur_AddNewRow_txtCounter.Text = .Counterdt.Value.ToString()
                    Retur_AddNewRow_txtKodeItem.Text = .Kdbarangdt.Value.Trim()
                    Call loadSatuanItem()

                    Retur_AddNewRow_lblNamaItem.Text = .Nmdesc1.Value.Trim()
                    Dim oItem As inventoryItem
                    oItem = New inventoryItem
                    oItem.KdBarang = Retur_AddNewRow_txtKodeItem.Text
                    oItem.SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord)

                    'satuan dt
                    Dim oterima2 As penerimaanDT = New penerimaanDT()
                    oterima2.Noterima = txtNoBPB.Text
                    oterima2.Kdbarang = Retur_AddNewRow_txtKodeItem.Text
                    ' When the receipt line's unit equals the item's small unit, the dropdown is
                    ' locked to that unit; otherwise it stays selectable and a list price for the
                    ' selected unit is set. That price is then replaced by the receipt line's own
                    ' price further down, so the form shows the receipt price.
                    If oterima2.SelectByKdBarang().Rows.Count > 0 Then
                        Retur_AddNewRow_ddlSatuan.SelectedValue = oterima2.Satuan.Value.Trim()
                        If oterima2.Satuan.Value.Trim = oItem.Satuankc.Value.Trim() Then
                            Retur_AddNewRow_ddlSatuan.SelectedItem.Value = oItem.Satuankc.Value.Trim()
                            Retur_AddNewRow_ddlSatuan.Enabled = False
                        Else
                            Retur_AddNewRow_ddlSatuan.Enabled = True
                            If oterima2.Satuan.Value.Trim = oItem.Satuanbs.Value.Trim() Then
                                If Retur_AddNewRow_ddlSatuan.SelectedItem.Value.Trim = oItem.Satuanbs.Value.Trim() Then
                                    Retur_AddNewRow_txtharga.Text = Format((oItem.Hargadsrb.Value), "#,##0.00")
                                ElseIf Retur_AddNewRow_ddlSatuan.SelectedItem.Value.Trim = oItem.Satuankc.Value.Trim() Then
                                    Retur_AddNewRow_txtharga.Text = Format((oItem.Hargadsr.Value), "#,##0.00")
                                End If
                            End If
                        End If
                    End If

                    oterima2.Dispose()
                    oItem.Dispose()
                    Retur_AddNewRow_txtFaktor.Text = .Faktordt.Value.ToString
                    Retur_AddNewRow_txtDiskonPc.Text = .Diskonpc.Value.ToString
                    Retur_AddNewRow_txtDiskonPc2.Text = .Diskonpc2.Value.ToString
                    Retur_AddNewRow_txtharga.Text = Format(.Hargadt.Value, "#,##0.00")

                    ' Receipt expiry is stored as yyyyMMdd text. A blank value stays blank;
                    ' otherwise it is shown as dd-MM-yyyy, the format AddNewRetur parses back.
                    If .Expireddt.Value.Trim().Length = 0 Then
                        Retur_AddNewRow_txtExpired.Text = String.Empty
                    Else
                        Retur_AddNewRow_txtExpired.Text = Format(CommonFunction.CDate(.Expireddt.Value, "yyyyMMdd"), "dd-MM-yyyy")
                    End If
                    Retur_AddnewRow_txtNoBatch.Text = .NoBatchdt.Value.Trim()

                    ' The non-stock flag comes from the item master and decides whether
                    ' Retur_btnAddNewRow_Click runs the stock check.
                    Dim oItem2 As inventoryItem = New inventoryItem
                    With oItem2
                        .KdBarang = Trim(Retur_AddNewRow_txtKodeItem.Text)
                        If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                            chkNonStock.Checked = .NonStock.Value
                        Else
                            chkNonStock.Checked = False

                        End If
                    End With
                    oItem2.Dispose()
                    oItem2 = Nothing
                Else
                    If recStatus <> BussinessRules.DRAVANIXRecStatus.CurrentRecord Then
                        Exit Sub
                    End If
                    Retur_AddNewRow_txtCounter.Text = String.Empty
                    Retur_AddNewRow_txtKodeItem.Text = String.Empty
                    chkNonStock.Checked = False
                    Retur_AddNewRow_lblNamaItem.Text = String.Empty
                    Retur_AddNewRow_txtKuantitas.Text = String.Empty
                    Retur_AddNewRow_ddlSatuan.Items.Clear()
                    Retur_AddNewRow_txtFaktor.Text = "0.00"
                    Retur_AddNewRow_txtharga.Text = "0.00"
                    Retur_AddNewRow_txtFaktor.Text = "0.00"
                    Retur_AddNewRow_txtDiskonPc.Text = "0.00"
                    Retur_AddNewRow_txtDiskonPc2.Text = "0.00"
                    Retur_AddNewRow_txtExpired.Text = String.Empty
                    Retur_AddnewRow_txtNoBatch.Text = String.Empty
                End If
            End With
            oTerimaHD.Dispose()
            oTerimaHD = Nothing
            _cekStock()
        End Sub

        Private Sub UpdateViewGridSalinRetur()
        End Sub


        ''' <summary>
        ''' Shows the warehouse name for the code in txtGudang, or a blank when the code is unknown.
        ''' </summary>
        Private Sub _OpenGudang()
            Dim ogudang As gudang = New gudang
            With ogudang
                .KdGudang = Trim(txtGudang.Text)
                If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    lblNamaGudang.Text = Trim(.NmGudang.Value)
                Else
                    lblNamaGudang.Text = String.Empty
                End If
            End With
            ogudang.Dispose()
            ogudang = Nothing
        End Sub

        ''' <summary>
        ''' Fills the supplier labels from the code in txtKodeSupplier; an unknown code gives blanks
        ''' and "undefined". The lookup uses CurrentRecord whatever recStatus is passed.
        ''' </summary>
        Private Sub _openSupplier(ByVal recStatus As DRAVANIX.BussinessRules.DRAVANIXRecStatus)
            Dim osupplier As supplier = New supplier
            With osupplier
                .KdSupplier = txtKodeSupplier.Text
                If osupplier.SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    lblNamaSupplier.Text = .NamaSupplier.Value.Trim()
                    lblInformasiSupplier.Text = "Informasi supplier : " & .NamaSupplier.Value.Trim()
                    lblAlamat.Text = .Alamat.Value.Trim()
                    lblKota.Text = .Kota.Value.Trim()
                    lblTelepon.Text = .Telepon.Value.Trim()
                    lblFax.Text = .Faximili.Value.Trim()
                    lblKodePos.Text = .Kodepos.Value.Trim()
                    lblContact.Text = .Cperson.Value.Trim()
                Else
                    lblNamaSupplier.Text = String.Empty
                    lblInformasiSupplier.Text = "Informasi supplier : undefined"
                    lblAlamat.Text = String.Empty
                    lblKota.Text = String.Empty
                    lblTelepon.Text = String.Empty
                    lblFax.Text = String.Empty
                    lblKodePos.Text = String.Empty
                    lblContact.Text = String.Empty
                End If
            End With
            osupplier.Dispose()
            osupplier = Nothing
        End Sub

        ''' <summary>
        ''' Rebuilds the unit dropdown only when the item code exists; an unknown code leaves the
        ''' previous list in place.
        ''' </summary>
        Private Sub loadSatuanItem()
            Dim Items As inventoryItem = New inventoryItem
            Items.KdBarang = Retur_AddNewRow_txtKodeItem.Text
            If Items.SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                If Retur_AddNewRow_ddlSatuan.Items.Count > 0 Then Retur_AddNewRow_ddlSatuan.Items.Clear()
                Call CommonFunction.SetDropDownLisToSatuan(Me.Retur_AddNewRow_ddlSatuan, Trim(Retur_AddNewRow_txtKodeItem.Text), False)
            End If
            Items.Dispose()
            Items = Nothing
        End Sub

        ''' <summary>
        ''' Loads an item from the master into the add-row panel: name, unit list, quantity 1 and
        ''' the non-stock flag. The price follows the unit the rebuilt list selects: small unit uses
        ''' Hargadsr, big unit uses Hargadsrb, and any other unit leaves the price unchanged.
        ''' Navigation statuses also copy the found code back into the box. A blank code clears the
        ''' panel fields.
        ''' </summary>
        Private Sub _OpenItem(ByVal recStatus As DRAVANIX.BussinessRules.DRAVANIXRecStatus)
            If Len(Retur_AddNewRow_txtKodeItem.Text.Trim()) = 0 Then
                Retur_AddNewRow_lblNamaItem.Text = String.Empty
                Retur_AddNewRow_ddlSatuan.Items.Clear()
                Retur_AddnewRow_txtNoBatch.Text = String.Empty
                Retur_AddNewRow_txtExpired.Text = String.Empty
                Retur_AddNewRow_txtFaktor.Text = String.Empty
                Retur_AddNewRow_txtKuantitas.Text = "0.00"
                Retur_AddNewRow_txtharga.Text = "0.00"
                Exit Sub
            End If
            Dim Items As inventoryItem
            Items = New inventoryItem
            With Items
                .KdBarang = Retur_AddNewRow_txtKodeItem.Text
                If .SelectOne(recStatus).Rows.Count > 0 Then
                    If Not recStatus = BussinessRules.DRAVANIXRecStatus.CurrentRecord Then
                        Retur_AddNewRow_txtKodeItem.Text = .KdBarang.Value
                    End If
                    Retur_AddNewRow_lblNamaItem.Text = .Nmdesc1.Value.Trim()
                    If Retur_AddNewRow_ddlSatuan.Items.Count > 0 Then Retur_AddNewRow_ddlSatuan.Items.Clear()
                    Call CommonFunction.SetDropDownLisToSatuan(Me.Retur_AddNewRow_ddlSatuan, Trim(Retur_AddNewRow_txtKodeItem.Text), False)
                    If Retur_AddNewRow_ddlSatuan.SelectedItem.Value = .Satuankc.Value.Trim() Then
                        Retur_AddNewRow_txtharga.Text = Format(.Hargadsr.Value, "#,##0.00")
                    ElseIf Retur_AddNewRow_ddlSatuan.SelectedItem.Value = .Satuanbs.Value.Trim() Then
                        Retur_AddNewRow_txtharga.Text = Format(.Hargadsrb.Value, "#,##0.00")
                    End If
                    Retur_AddNewRow_txtKuantitas.Text = "1"
                    chkNonStock.Checked = .NonStock.Value

                Else
                    If recStatus <> BussinessRules.DRAVANIXRecStatus.CurrentRecord Then
                        Exit Sub
                    End If
                    Retur_AddNewRow_lblNamaItem.Text = String.Empty
                    chkNonStock.Checked = False
                    Retur_AddNewRow_ddlSatuan.Items.Clear()
                    Retur_AddNewRow_txtKuantitas.Text = "0.00"
                    Retur_AddNewRow_txtharga.Text = "0.00"
                End If
            End With
            Items.Dispose()
            Items = Nothing
            _cekStock()
        End Sub

        ''' <summary>
        ''' Sets the price for the selected unit. Without a receipt number, the item's list price
        ''' for that unit is used. With a receipt, the receipt line's price is converted through its
        ''' factor. Example: a line received in the big unit at 50,000 with factor 10 gives 50,000 /
        ''' 10 = 5,000 for the small unit. A line received in the small unit at 5,000 gives 5,000 ×
        ''' 10 = 50,000 for the big unit. Choosing the line's own unit keeps the price.
        ''' </summary>
        Private Sub _PilihSatuan(ByVal recStatus As DRAVANIX.BussinessRules.DRAVANIXRecStatus)
            If Len(txtNoBPB.Text.Trim()) = 0 Then
                If Len(Retur_AddNewRow_txtKodeItem.Text.Trim()) = 0 Then
                    Exit Sub
                End If
                Dim Items As inventoryItem = New inventoryItem
                With Items
                    .KdBarang = Retur_AddNewRow_txtKodeItem.Text.Trim()
                    If .SelectOne(recStatus).Rows.Count > 0 Then
                        If Not recStatus = BussinessRules.DRAVANIXRecStatus.CurrentRecord Then
                            Retur_AddNewRow_txtKodeItem.Text = .KdBarang.Value
                        End If
                        If Retur_AddNewRow_ddlSatuan.SelectedItem.Value = .Satuanbs.Value.Trim() Then
                            Retur_AddNewRow_txtharga.Text = Format((.Hargadsrb.Value), "#,##0.00")
                        ElseIf Retur_AddNewRow_ddlSatuan.SelectedItem.Value = .Satuankc.Value.Trim() Then
                            Retur_AddNewRow_txtharga.Text = Format((.Hargadsr.Value), "#,##0.00")
                        End If
                    Else
                        If recStatus <> BussinessRules.DRAVANIXRecStatus.CurrentRecord Then
                            Exit Sub
                        End If
                        Retur_AddNewRow_ddlSatuan.Items.Clear()
                        Retur_AddNewRow_txtharga.Text = String.Empty
                    End If
                End With
                Items.Dispose()
                Items = Nothing
            Else
                If Len(Retur_AddNewRow_txtKodeItem.Text.Trim()) = 0 Then
                    Exit Sub
                End If
                Dim itemTerima As PenerimaanHD = New PenerimaanHD
                With itemTerima
                    .Noterima = Trim(txtNoBPB.Text)
                    ' On this path the counter box must hold a GUID, because constructing the
                    ' SqlGuid from other text throws.
                    .Counterdt = New SqlGuid(Trim(Retur_AddNewRow_txtCounter.Text))
                    If .SelectByCounter(recStatus).Rows.Count > 0 Then
                        If Not recStatus = BussinessRules.DRAVANIXRecStatus.CurrentRecord Then
                            Retur_AddNewRow_txtKodeItem.Text = .Kdbarangdt.Value
                        End If

                        If Retur_AddNewRow_ddlSatuan.SelectedItem.Value = .Satuanbs.Value.Trim() Then
                            If .Satuandt.Value = .Satuanbs.Value Then
                                Retur_AddNewRow_txtharga.Text = Format(.Hargadt.Value, "#,##0.00")
                            Else
                                Retur_AddNewRow_txtharga.Text = Format(CDbl(.Hargadt.Value) * .Faktordt.Value, "#,##0.00")
                            End If
                        ElseIf Retur_AddNewRow_ddlSatuan.SelectedItem.Value = .Satuankc.Value.Trim() Then
                            If .Satuandt.Value = .Satuankc.Value Then
                                Retur_AddNewRow_txtharga.Text = Format(.Hargadt.Value, "#,##0.00")
                            Else
                                Retur_AddNewRow_txtharga.Text = Format(CDbl(.Hargadt.Value) / .Faktordt.Value, "#,##0.00")
                            End If
                        End If
                    Else
                        If recStatus <> BussinessRules.DRAVANIXRecStatus.CurrentRecord Then
                            Exit Sub
                        End If
                        Retur_AddNewRow_ddlSatuan.Items.Clear()
                        Retur_AddNewRow_txtharga.Text = String.Empty
                    End If
                End With
                itemTerima.Dispose()
                itemTerima = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Looks up the conversion factor for the item and selected unit; for example, a stored
        ''' factor of 10 shows as "10.00". When no entry exists, opfaktor (1 by default) is shown,
        ''' so the unit counts one to one with the base. Without an item code or a selected unit the
        ''' method does nothing.
        ''' </summary>
        Private Sub _OpenFaktor(ByVal recStatus As DRAVANIX.BussinessRules.DRAVANIXRecStatus, Optional ByVal opfaktor As Double = 1)
            If Len(Retur_AddNewRow_txtKodeItem.Text.Trim()) = 0 Then Exit Sub
            If Retur_AddNewRow_ddlSatuan.SelectedItem Is Nothing OrElse Len(Retur_AddNewRow_ddlSatuan.SelectedItem.Value) = 0 Then Exit Sub

            Dim ofaktor As faktor
            ofaktor = New faktor
            With ofaktor
                .KdBarang = Retur_AddNewRow_txtKodeItem.Text.Trim
                .Satuanalt = Retur_AddNewRow_ddlSatuan.SelectedItem.Value.Trim()
                If .SelectOne(recStatus).Rows.Count > 0 Then
                    Retur_AddNewRow_txtFaktor.Text = Format(.Faktor.Value, "#,##0.00")
                Else
                    Retur_AddNewRow_txtFaktor.Text = opfaktor
                End If
            End With
            ofaktor.Dispose()
            ofaktor = Nothing

        End Sub

        ''' <summary>
        ''' Shows the balance for the item, warehouse and location. The figure is for reference
        ''' only; the blocking check is CommonFunction.cekStock in Retur_btnAddNewRow_Click. If any
        ''' of the three inputs is missing, 0.00 is shown without a query.
        ''' </summary>
        Private Sub _cekStock()
            If (Len(Trim(Retur_AddNewRow_txtKodeItem.Text)) = 0 Or Len(Trim(txtGudang.Text)) = 0 Or IsNothing(ddlLokasi.SelectedItem)) Then
                AddNewRow_QtyStock.Text = "0.00"
                Exit Sub
            Else
                Dim MyInventoryItem As New inventoryItem()
                Dim oData As DataTable = MyInventoryItem.CountSaldoByGdLokasi(Trim(Retur_AddNewRow_txtKodeItem.Text), Trim(txtGudang.Text), Trim(ddlLokasi.SelectedItem.Value))
                If oData.Rows.Count > 0 Then
                    AddNewRow_QtyStock.Text = MyInventoryItem.Saldo.Value.ToString
                Else
                    AddNewRow_QtyStock.Text = "0.00"
                End If
                MyInventoryItem.Dispose()
            End If
        End Sub

        ''' <summary>
        ''' Toggles sort state kept in session. A new column starts ascending, and the same column
        ''' flips between asc and desc; clicking one column three times gives asc, desc, asc. With
        ''' no stored state, the first click always starts ascending.
        ''' </summary>
        Private Sub gridRetur_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridRetur.SortCommand
            Dim strsortexpression As String
            Dim strSortDirection As String

            ' Get the new sort expression (Sort Direction remains the old one).. 
            strsortexpression = CType(Session("SortExp"), String)    ' start with the previous one (a default may be used for first time) 
            strSortDirection = CType(Session("SortDir"), String)     ' start with the previous one (a default may be used for first time) 

            If strsortexpression <> e.SortExpression Then
                ' Different expression. Start with Ascending always.. 
                strsortexpression = e.SortExpression
                strSortDirection = "asc"
            Else
                If strSortDirection = "asc" Then
                    ' Only when it was ascending, change it to descending.. 
                    strSortDirection = "desc"
                Else
                    strSortDirection = "asc"
                End If
            End If

            ' Save the state (in session variables) 
            Session("SortExp") = strsortexpression
            Session("SortDir") = strSortDirection

            ' Finally, call a common function, that does the filtering, sorting, and binding.. 
            BindDataGrid(strsortexpression + " " + strSortDirection)
        End Sub

        ''' <summary>
        ''' Sorts the view stored by UpdateViewGridRetur and stores it back, so the order persists
        ''' into the next sort. An empty expression binds the view in its current order.
        ''' </summary>
        Private Sub BindDataGrid(ByVal sortExpression As String)
            Dim dv As DataView

            '------------------------------------------------------------------- 
            ' FIRST, obtain the data to bind to the datagrid, and put it in a dataview (dv) 
            ' This might be available from session state, or you have to fetch it from the database again.. 
            dv = CType(Session("DictatedDV"), DataView)

            '------------------------------------------------------------------- 
            ' NEXT, do any sorting that is needed first 
            If sortExpression.Length > 0 Then
                dv.Sort = sortExpression
                Session("DictatedDV") = dv
            End If
            '------------------------------------------------------------------- 
            ' FINALLY, bind to the datagrid 

            gridRetur.DataSource = dv
            gridRetur.DataBind()
        End Sub

        ''' <summary>
        ''' The two print choices differ only in report code. Each writes a print-preview URL for
        ''' the current return number into the response.
        ''' </summary>
        Private Sub btnRightPanelPrint_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnRightPanelPrint.Click
            Select Case Me.rdbCetakan.SelectedValue
                Case "ctkRetPenerimaanDenganNilai"
                    Dim myReport As New DRAVANIX.Common.BussinessRules.MyReport
                    With myReport
                        .ReportCode = "89016"
                        .AddParameters(txtNoRetur.Text.Trim(), False)
                        Response.Write(.UrlPrintPreview(Context.Request.Url.Host, "medicalrecord"))
                    End With
                    myReport.Dispose()
                    myReport = Nothing
                Case "ctkRetPenerimaanTanpaNilai"
                    Dim myReport As New DRAVANIX.Common.BussinessRules.MyReport
                    With myReport
                        .ReportCode = "89015"
                        .AddParameters(txtNoRetur.Text.Trim(), False)
                        Response.Write(.UrlPrintPreview(Context.Request.Url.Host, "medicalrecord"))
                    End With
                    myReport.Dispose()
                    myReport = Nothing
            End Select
        End Sub

#End Region

    End Class

End Namespace
