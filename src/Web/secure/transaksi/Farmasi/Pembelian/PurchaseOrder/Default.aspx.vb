#Region " Imports area "
Imports System
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports DRAVANIX.BussinessRules
Imports DRAVANIX.BussinessRules.Helper
Imports DRAVANIX.Common
Imports DRAVANIX.Common.Methods
Imports DRAVANIX.SystemFrameWork.Web
Imports DRAVANIX.Web
Imports Microsoft.VisualBasic.Compatibility
Imports eWorld.UI
#End Region

Namespace Web.secure.transaksi.Farmasi.Pembelian.PurchaseOrder
    ''' <summary>
    ''' Runs the purchase order entry screen: a header (supplier, dates, status, currency and rate,
    ''' header discount, down payment, PPN) and a grid of order lines entered through an add/edit
    ''' panel. _save writes the header to pesananHD. AddNewPemesanan writes each line to pesananDT,
    ''' but saves the header first so the line has an order number to attach to. After each line
    ''' change, UpdateViewGridPemesanan re-reads the lines and recomputes the totals in the header
    ''' boxes. Approving saves with the posting flag, posts through History and raises each item's
    ''' quantity on order; unposting or voiding lowers it again. Between postbacks, state lives in
    ''' the text boxes: the order number, the hidden row counter and the formatted totals are parsed
    ''' back into numbers by later handlers.
    ''' </summary>
    Public Class po
        Inherits PageBase

#Region " Member Variables "
        Protected WithEvents lblStatusPO As Label
        Protected WithEvents ddlStatusPO As DropDownList
        Protected WithEvents lBtnNoBukti As LinkButton
        Protected WithEvents txtNoBukti As TextBox
        Protected WithEvents txtTanggal As System.Web.UI.WebControls.TextBox
        Protected WithEvents rfvTanggal As System.Web.UI.WebControls.RequiredFieldValidator
        Protected WithEvents lblKodePemesan As Label
        Protected WithEvents ddlKodePemesan As DropDownList
        Protected WithEvents lblKodeTOF As Label
        Protected WithEvents ddlKodeTOF As DropDownList
        Protected WithEvents lblKodeFOB As Label
        Protected WithEvents ddlKodeFOB As DropDownList
        Protected WithEvents chkPPn As System.Web.UI.WebControls.CheckBox
        Protected WithEvents chkPosting As System.Web.UI.WebControls.CheckBox
        Protected WithEvents txtcatatan As TextBox
        Protected WithEvents lbtnKodeSupplier As LinkButton
        Protected WithEvents txtKodeSupplier As TextBox
        Protected WithEvents rfvKodeSupplier As RequiredFieldValidator
        Protected WithEvents lblNamaSupplier As Label
        Protected WithEvents lblInformasiSupplier As Label
        Protected WithEvents lblAlamat As Label
        Protected WithEvents lblKota As Label
        Protected WithEvents lblTelepon As Label
        Protected WithEvents lblFax As Label
        Protected WithEvents lblKodePos As Label
        Protected WithEvents lblContact As Label
        Protected WithEvents lblNilaiMinimumPemesanan As Label

        Protected WithEvents lBtnKodeItem As LinkButton
        Protected WithEvents Pemesanan_AddNewRow_txtCounter As TextBox
        Protected WithEvents Pemesanan_AddNewRow_txtKodeItem As TextBox
        Protected WithEvents rfvPemesanan_AddNewRow_txtKodeItem As RequiredFieldValidator

        Protected WithEvents Pemesanan_AddNewRow_lblNamaItem As TextBox
        Protected WithEvents rfvPemesanan_AddNewRow_txtNamaItem As RequiredFieldValidator

        Protected WithEvents Pemesanan_AddNewRow_txtKuantitas As TextBox
        Protected WithEvents rfvPemesanan_AddNewRow_txtKuantitas As RequiredFieldValidator
        Protected WithEvents Pemesanan_AddNewRow_txtFaktor As TextBox

        Protected WithEvents Pemesanan_AddNewRow_ddlSatuan As DropDownList
        Protected WithEvents Pemesanan_AddNewRow_txtharga As TextBox
        Protected WithEvents rfvPemesanan_AddNewRow_txtHarga As RequiredFieldValidator
        Protected WithEvents Pemesanan_AddNewRow_chkPPN As CheckBox

        Protected WithEvents Pemesanan_AddNewRow_txtDiskon As TextBox
        Protected WithEvents Pemesanan_AddNewRow_txtDiskon2 As TextBox
        Protected WithEvents rfvPemesanan_AddNewRow_txtDiskon As RequiredFieldValidator
        Protected WithEvents rfvPemesanan_AddNewRow_txtDiskon2 As RequiredFieldValidator
        Protected WithEvents cvKuantitas As System.Web.UI.WebControls.CompareValidator
        Protected WithEvents cvKuantitas1 As System.Web.UI.WebControls.CompareValidator
        Protected WithEvents cvHarga As System.Web.UI.WebControls.CompareValidator
        Protected WithEvents cvDiskon As System.Web.UI.WebControls.CompareValidator
        Protected WithEvents rvDiskon As System.Web.UI.WebControls.RangeValidator
        Protected WithEvents cvDiskon2 As System.Web.UI.WebControls.CompareValidator
        Protected WithEvents rvDiskon2 As System.Web.UI.WebControls.RangeValidator

        Protected WithEvents Pemesanan_AddNewRow_chkBonus As CheckBox
        Protected WithEvents Pemesanan_AddNewRow_txtCatatan As TextBox
        Protected WithEvents Pemesanan_AddNewRow_txtSpesifikasi As TextBox
        Protected WithEvents Pemesanan_AddNewRow_txtNoMinta As TextBox
        Protected WithEvents Pemesanan_btnAddNewRow As System.Web.UI.WebControls.Button
        Protected WithEvents Pemesanan_btnDone As System.Web.UI.WebControls.Button

        Protected WithEvents panelPemesananAddNewRow As System.Web.UI.WebControls.Panel
        Protected WithEvents gridPemesanan As DataGrid

        Protected WithEvents panelHeader As Panel
        Protected WithEvents CSSToolbar As DRAVANIX.CSSToolbar

        Protected WithEvents lblTotal As TextBox
        Protected WithEvents lblDiskon As TextBox
        Protected WithEvents lblPPn As TextBox
        Protected WithEvents lblKetPPn As Label
        Protected WithEvents lblTotalAftPPn As TextBox

        Protected WithEvents ValidationSummary As ValidationSummary
        Protected WithEvents btnKonversiSatuan As System.Web.UI.WebControls.Button
        Protected WithEvents btnSupplier As System.Web.UI.WebControls.Button
        Protected WithEvents btnUnposting As System.Web.UI.WebControls.Button
        Protected WithEvents btnPermintaanPenawaranHarga As System.Web.UI.WebControls.Button
        Protected WithEvents cal As calendarModule2
        Protected WithEvents calKirim As calendarModule2
        Protected WithEvents pnlTglExpired As Panel
        Protected WithEvents calExpired As calendarModule2
        Protected WithEvents pnlposting As Panel
        Protected WithEvents Pemesanan_AddNewRow_txtOPO As TextBox
        Protected WithEvents lblUangMuka As TextBox
        Protected WithEvents lblHdDiskonPc As Label
        Protected WithEvents txtHdDiskonPc As TextBox
        Protected WithEvents lblHdDiskonRp As Label
        Protected WithEvents txtHdDiskonRp As TextBox
        Protected WithEvents txtSyaratBayar As TextBox

        Protected WithEvents btnCetakPermintaanPenawaranHarga As System.Web.UI.WebControls.Button
        Protected WithEvents lbtnDaftarHargaBeliItem As ImageButton
        ''' <summary>
        ''' Holds a search-key flag for the page. Nothing in this class reads or writes it.
        ''' </summary>
        Private _searchKey As Boolean
        Private _currentBrowseType As String
        ''' <summary>
        ''' Set to True on the approve path just before `_save(_post)`, so the header is stored with
        ''' its posting flag raised.
        ''' </summary>
        Private _post As Boolean
        ''' <summary>
        ''' Captures the selected unit value whenever the unit list or the bonus checkbox changes,
        ''' just before _PilihSatuan re-prices the line.
        ''' </summary>
        Private _satuan As String
        Private _kdbarang As String
        ''' <summary>
        ''' Conversion factor of the item's large unit, from _OpenFaktorSatuanBs. Tender prices are
        ''' divided by it, so 0 (no factor row, or no item) forces a "0.00" price instead of a
        ''' division by zero.
        ''' </summary>
        Private _faktorSatuanbs As Double = 0
        Protected WithEvents ddlMataUang As System.Web.UI.WebControls.DropDownList
        Protected WithEvents txtKurs As System.Web.UI.WebControls.TextBox
        Protected WithEvents cvHarga1 As System.Web.UI.WebControls.CompareValidator
        Protected WithEvents lblCur As System.Web.UI.WebControls.Label
        Protected WithEvents lblCur2 As System.Web.UI.WebControls.Label
        Protected WithEvents lblCur3 As System.Web.UI.WebControls.Label
        Protected WithEvents lblCur4 As System.Web.UI.WebControls.Label
        Protected WithEvents lblCur5 As System.Web.UI.WebControls.Label
        Protected WithEvents lblCur6 As System.Web.UI.WebControls.Label
        ''' <summary>
        ''' Supplier minimum order value, loaded by _openSupplier and reset by EmptySupplier.
        ''' Approval refuses an order whose total after PPN is below it.
        ''' </summary>
        Private _minimumPemesanan As Decimal

        ''' <summary>
        ''' Passed to the permission check, the toolbar's menu id and every AllowEdit call, so all
        ''' edit rights on this page hang on this one value.
        ''' </summary>
        Dim MODULE_ID As String = "82202"

        Protected WithEvents btnRightPanelPrint As System.Web.UI.WebControls.ImageButton
        Protected WithEvents rdbCetakan As System.Web.UI.WebControls.RadioButtonList
        Protected WithEvents txtJmlLabel As System.Web.UI.WebControls.TextBox
#End Region

#Region " Web Form Designer Generated Code "

        'This call is required by the Web Form Designer.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

        End Sub

        ''' <summary>
        ''' Runs before Load. It only calls the empty designer initializer.
        ''' </summary>
        Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
            'CODEGEN: This method call is required by the Web Form Designer
            'Do not modify it using the code editor.
            InitializeComponent()
        End Sub

#End Region

#Region " Control Handlers "
        ''' <summary>
        ''' The expiry-date panel and the access check run on every request, postbacks included. The
        ''' screen setup and the client-side script hooks below run only on the first request.
        ''' </summary>
        Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
            Dim mySetv As New SetVar
            ' The FM_TglExpiredPO setting decides whether the expiry date is shown. _save reads
            ' the same setting to decide whether the user's expiry date is checked or derived from
            ' the delivery date.
            Me.pnlTglExpired.Visible = CBool(mySetv.GetValue("FM_TglExpiredPO", "FM_"))
            ' Any user without rights to MODULE_ID gets an exception instead of the page. The
            ' check runs before the postback return, so postbacks are refused too.
            If Not Me(MODULE_ID) Then Throw New Exception("ACCESS DENIED<br/>You might not have permission to view this directory or page.<br/>If you believe you should be able to view this directory or page, please contact your System Administrator.")
            If IsPostBack Then
                Return
            End If

            CSSToolbar.UserGroupID = Me.LoggedOnUserGroupID
            Me.CSSToolbar.MenuID = MODULE_ID.Trim()
            setToolbarVisibleButton()
            _InitOtorisasiUser()
            CommonFunction.ShowPanel(Me.panelHeader, True)
            CommonFunction.ShowPanel(Me.panelPemesananAddNewRow, False)
            CommonFunction.ShowPanel(Me.pnlposting, False)

            ' An ID in the query string opens that order straight away. Without one, the screen
            ' stays blank for a new order.
            Dim fInvReceive As Boolean = ReadQueryString()
            If fInvReceive Then
                ' prepareScreen runs first even when an order is opened, because it clears
                ' txtNoBukti and fills the drop-down lists. So the number must be written back
                ' after it, before _Open reads it.
                prepareScreen()
                Me.txtNoBukti.Text = Trim(Request.QueryString("ID"))
                _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
            Else
                prepareScreen()
            End If

            ' The lookup dialogs write the chosen code into the text box whose client id is
            ' passed. That write then triggers the TextChanged handlers that load the record.
            Me.lBtnNoBukti.Attributes.Add("OnClick", "ShowDialogPemesanan('" & Me.txtNoBukti.ClientID & "');")
            Me.txtNoBukti.Attributes.Add("OnKeyDown", "HookKeyCode(urlbnopesan,document.getElementById('" + Me.txtNoBukti.ClientID + "').value,'" + Me.txtNoBukti.ClientID + "','Kode');")

            'Kode Supplier
            Me.lbtnKodeSupplier.Attributes.Add("OnClick", "ShowDialogSupplierSome('" & Me.txtKodeSupplier.ClientID & "');")
            Me.txtKodeSupplier.Attributes.Add("OnKeyDown", "HookKeyCode(urlbsuppliersome,document.getElementById('" + Me.txtKodeSupplier.ClientID + "').value,'" + Me.txtKodeSupplier.ClientID + "','Kode');")


            Me.lBtnKodeItem.Attributes.Add("OnClick", "ShowDialogItem('" & Me.Pemesanan_AddNewRow_txtKodeItem.ClientID & "');")
            Me.Pemesanan_AddNewRow_txtKodeItem.Attributes.Add("OnKeyDown", "HookKeyCode(urlbitem,document.getElementById('" + Me.Pemesanan_AddNewRow_txtKodeItem.ClientID + "').value,'" + Me.Pemesanan_AddNewRow_txtKodeItem.ClientID + "','Kode');")

            ' The item code is URL- and script-escaped by ScriptUrlValue before being embedded in
            ' the single-quoted window.open call. At first load the code is empty; later handlers
            ' rebuild this attribute whenever the item code changes.
            Me.lbtnDaftarHargaBeliItem.Attributes.Add("OnClick", "javascript:hwnd=window.open('../../../../InformasiHargaBeliItem.aspx?i=" + ScriptUrlValue(Me.Pemesanan_AddNewRow_txtKodeItem.Text.Trim) + "', '_infohargabeli', 'height=550,width=800, status=no,toolbar=no,menubar=no,location=no,resizable=no,scrollbars=yes');hwnd.focus();window.event.returnValue=false;")

            ' The client confirmation dialog runs first. Returning false from it cancels the
            ' unposting postback.
            btnUnposting.Attributes.Add("OnClick", "return dlgUnpostData();")

            Me.DataBind()
        End Sub

        ''' <summary>
        ''' Typing or picking a different order number hides the line editor, so a half-entered line
        ''' from the previous order is not saved against the new one. It then reloads the header and
        ''' lines for the new number.
        ''' </summary>
        Private Sub txtNoBukti_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtNoBukti.TextChanged
            CommonFunction.ShowPanel(Me.panelPemesananAddNewRow, False)
            _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
        End Sub

        ''' <summary>
        ''' Toggling PPN recomputes only the header figures from the current total. The line rows
        ''' are not re-read.
        ''' </summary>
        Private Sub chkPPn_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPPn.CheckedChanged
            HitungTotal()
        End Sub

        ''' <summary>
        ''' A non-empty code loads the item's units, factor, price and discount. Clearing the code
        ''' resets the whole add-row panel.
        ''' </summary>
        Private Sub Pemesanan_AddNewRow_txtKodeItem_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pemesanan_AddNewRow_txtKodeItem.TextChanged
            If Len(Pemesanan_AddNewRow_txtKodeItem.Text) > 0 Then
                _OpenItem(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
            Else
                clearAddNewRow()

            End If

            ' The price-history popup URL embeds the current item code, so it is rebuilt after
            ' every item change.
            Me.lbtnDaftarHargaBeliItem.Attributes.Add("OnClick", "javascript:hwnd=window.open('../../../../InformasiHargaBeliItem.aspx?i=" + ScriptUrlValue(Me.Pemesanan_AddNewRow_txtKodeItem.Text.Trim) + "', '_infohargabeli', 'height=550,width=800, status=no,toolbar=no,menubar=no,location=no,resizable=no,scrollbars=yes');hwnd.focus();window.event.returnValue=false;")

        End Sub

        ''' <summary>
        ''' Loads the supplier's details, PPN flag and minimum order value into the header as soon
        ''' as the code changes.
        ''' </summary>
        Private Sub Pemesanan_AddNewRow_txtKodeSupplier_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtKodeSupplier.TextChanged
            _openSupplier(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
        End Sub

        ''' <summary>
        ''' Handles the grid's row commands. "_AddNewRow" opens an empty editor, "__delete" removes
        ''' the row, and "Edit" copies the row's labels into the editor. The row's Guid key is kept
        ''' in the hidden counter box, which later tells AddNewPemesanan to update rather than
        ''' insert.
        ''' </summary>
        Private Sub gridPemesanan_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles gridPemesanan.ItemCommand
            Debug.WriteLine(e.CommandName)

            Dim myLabel As Label
            Dim myBooleanBonus As CheckBox
            Dim myBoolean As CheckBox
            Dim lblKodeItemCurrentRow As Label
            Dim lblNamaItemCurrentRow As Label
            Dim lblQtyCurrentRow As Label
            Dim lblSatuanCurrentRow As Label
            Dim lblFaktor As Label
            Dim lblHargaCurrentRow As Label
            Dim lblPPnCurrentRow As Label
            Dim lblDiscountCurrentRow As Label
            Dim lblDiscount2CurrentRow As Label
            Dim lblCatatanCurrentRow As Label
            Dim lblSpesifikasiCurrentRow As Label
            Dim lblNominta As Label
            Dim lblSubtotalCurrentRow As Label

            Select Case e.CommandName
                Case "_AddNewRow"
                    CommonFunction.ShowPanel(Me.panelPemesananAddNewRow, True)
                    clearAddNewRow()
                    ' A new line starts with the same PPN flag as the header. _OpenItem later
                    ' overrides it when the item is looked up.
                    If Me.chkPPn.Checked Then
                        Me.Pemesanan_AddNewRow_chkPPN.Checked = True
                    Else
                        Me.Pemesanan_AddNewRow_chkPPN.Checked = False
                    End If
                    Me.lbtnDaftarHargaBeliItem.Attributes.Add("OnClick", "javascript:hwnd=window.open('../../../../InformasiHargaBeliItem.aspx?i=" + ScriptUrlValue(Me.Pemesanan_AddNewRow_txtKodeItem.Text.Trim) + "', '_infohargabeli', 'height=550,width=800, status=no,toolbar=no,menubar=no,location=no,resizable=no,scrollbars=yes');hwnd.focus();window.event.returnValue=false;")

                Case "__delete"
                    myLabel = CType(e.Item.FindControl("_lblKodeItem"), Label)
                    ' The grid's DataKeys hold each line's Guid counter. _deletePemesanan reads it
                    ' back from this text box, not from the ItemID argument, to pick the row to
                    ' delete.
                    Me.Pemesanan_AddNewRow_txtCounter.Text = CType(Me.gridPemesanan.DataKeys(e.Item.ItemIndex), Guid).ToString()
                    If Not myLabel Is Nothing Then
                        _deletePemesanan(myLabel.Text)
                    End If

                Case "Edit" 'Once the user decides to edit the row, bring up appropriate template
                    CommonFunction.ShowPanel(Me.panelPemesananAddNewRow, True)


                    lblKodeItemCurrentRow = CType(e.Item.FindControl("_lblKodeItem"), Label)
                    lblNamaItemCurrentRow = CType(e.Item.FindControl("_lblNamaItem"), Label)
                    lblQtyCurrentRow = CType(e.Item.FindControl("_lblKuantitas"), Label)
                    lblSatuanCurrentRow = CType(e.Item.FindControl("_lblSatuan"), Label)
                    lblFaktor = CType(e.Item.FindControl("_lblFaktor"), Label)
                    lblHargaCurrentRow = CType(e.Item.FindControl("_lblHarga"), Label)
                    myBoolean = CType(e.Item.FindControl("_chkPPN"), CheckBox)
                    lblDiscountCurrentRow = CType(e.Item.FindControl("_lblDiskon"), Label)
                    lblDiscount2CurrentRow = CType(e.Item.FindControl("_lblDiskon2"), Label)
                    lblSubtotalCurrentRow = CType(e.Item.FindControl("_lblSubTotal"), Label)
                    myBooleanBonus = CType(e.Item.FindControl("_chkBonus"), CheckBox)
                    lblCatatanCurrentRow = CType(e.Item.FindControl("_lblCatatan"), Label)
                    lblSpesifikasiCurrentRow = CType(e.Item.FindControl("_lblSpesifikasi"), Label)
                    lblNominta = CType(e.Item.FindControl("_lblnominta"), Label)


                    ' Storing the counter makes the next Add click an update of this row:
                    ' AddNewPemesanan finds it by counter and calls Update.
                    Me.Pemesanan_AddNewRow_txtCounter.Text = CType(Me.gridPemesanan.DataKeys(e.Item.ItemIndex), Guid).ToString()
                    Me.Pemesanan_AddNewRow_txtKodeItem.Text = Trim(lblKodeItemCurrentRow.Text)
                    'Call Sub Load Satuan
                    Me.loadSatuanItem(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
                    ' The item code is locked while editing, so an existing line cannot be
                    ' switched to another item. clearAddNewRow re-enables it.
                    Me.Pemesanan_AddNewRow_txtKodeItem.Enabled = False
                    Me.Pemesanan_AddNewRow_lblNamaItem.Text = Trim(lblNamaItemCurrentRow.Text)
                    Me.Pemesanan_AddNewRow_txtKuantitas.Text = Trim(lblQtyCurrentRow.Text)
                    Me.Pemesanan_AddNewRow_txtharga.Text = Trim(lblHargaCurrentRow.Text)
                    Me.Pemesanan_AddNewRow_txtFaktor.Text = Trim(lblFaktor.Text)
                    Me.Pemesanan_AddNewRow_chkPPN.Checked = myBoolean.Checked
                    Me.Pemesanan_AddNewRow_txtDiskon.Text = Trim(lblDiscountCurrentRow.Text)
                    Me.Pemesanan_AddNewRow_txtDiskon2.Text = Trim(lblDiscount2CurrentRow.Text)
                    Me.Pemesanan_AddNewRow_txtNoMinta.Text = Trim(lblNominta.Text)
                    Me.Pemesanan_AddNewRow_chkBonus.Checked = myBooleanBonus.Checked
                    ' Bonus lines carry no price or discount, so those inputs stay locked,
                    ' matching what the bonus checkbox handler does.
                    If Me.Pemesanan_AddNewRow_chkBonus.Checked Then
                        Me.Pemesanan_AddNewRow_txtharga.Enabled = False
                        Me.Pemesanan_AddNewRow_txtDiskon.Enabled = False
                        Me.Pemesanan_AddNewRow_txtDiskon2.Enabled = False

                    Else
                        Me.Pemesanan_AddNewRow_txtharga.Enabled = True
                        Me.Pemesanan_AddNewRow_txtDiskon.Enabled = True
                        Me.Pemesanan_AddNewRow_txtDiskon2.Enabled = True

                    End If
                    Me.Pemesanan_AddNewRow_txtCatatan.Text = Trim(lblCatatanCurrentRow.Text)
                    Me.Pemesanan_AddNewRow_txtSpesifikasi.Text = Trim(lblSpesifikasiCurrentRow.Text)

                    CommonFunction.SelectListItem(Me.Pemesanan_AddNewRow_ddlSatuan, Trim(lblSatuanCurrentRow.Text))

                    ' The on-order quantity shown for reference comes from the item master, not
                    ' from the grid row.
                    Dim oItem As inventoryItem = New inventoryItem
                    With oItem
                        .KdBarang = Trim(Me.Pemesanan_AddNewRow_txtKodeItem.Text)
                        If (.SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0) Then
                            Me.Pemesanan_AddNewRow_txtOPO.Text = Format(.Qtyoo.Value, "#,##0.00")
                        End If
                    End With


            End Select

        End Sub

        Private Sub Pemesanan_btnDone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pemesanan_btnDone.Click
            CommonFunction.ShowPanel(Me.panelPemesananAddNewRow, False)
            ' Closing the editor also clears the counter, so the next add starts as an insert.
            clearAddNewRow()
        End Sub

        Private Sub Pemesanan_btnAddNewRow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pemesanan_btnAddNewRow.Click
            ' Server-side validation runs here because client validation can be bypassed.
            ' AddNewPemesanan repeats the same check before saving.
            Me.Page.Validate()
            If Not Me.Page.IsValid Then
                Exit Sub
            End If

            AddNewPemesanan()
            ' AddNewPemesanan already refreshed the grid and header totals through
            ' UpdateViewGridPemesanan. HitungTotal then recomputes the PPN and net figures from
            ' the header discount percentage.
            HitungTotal()

        End Sub

        ''' <summary>
        ''' Runs as each row is created. It attaches a client confirmation to the row's delete
        ''' button, so a cancelled dialog never posts the delete command.
        ''' </summary>
        Private Sub gridPemesanan_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridPemesanan.ItemCreated
            Select Case e.Item.ItemType
                Case ListItemType.Item, ListItemType.AlternatingItem
                    Dim btnDelete As ImageButton = CType(e.Item.FindControl("__ibtnDelete"), ImageButton)
                    If Not btnDelete Is Nothing Then
                        btnDelete.Attributes.Add("OnClick", "javascript:return dlgDeleteRecordInGrid();")
                    End If

            End Select
        End Sub

        ''' <summary>
        ''' A bonus line is free: price and both discounts are set to 0 and locked. cvHarga1 is
        ''' disabled so the zero price passes validation.
        ''' </summary>
        Private Sub Pemesanan_AddNewRow_chkBonus_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pemesanan_AddNewRow_chkBonus.CheckedChanged
            If Me.Pemesanan_AddNewRow_chkBonus.Checked Then
                Me.Pemesanan_AddNewRow_txtharga.Text = "0"
                Me.Pemesanan_AddNewRow_txtharga.Enabled = False
                Me.Pemesanan_AddNewRow_txtDiskon.Text = "0"
                Me.Pemesanan_AddNewRow_txtDiskon2.Text = "0"
                Me.Pemesanan_AddNewRow_txtDiskon.Enabled = False
                Me.Pemesanan_AddNewRow_txtDiskon2.Enabled = False
                Me.cvHarga1.Enabled = False
            Else
                ' Unchecking bonus re-prices the line for the currently selected unit, restoring
                ' the price that was zeroed.
                _satuan = Me.Pemesanan_AddNewRow_ddlSatuan.SelectedItem.Value.Trim
                _kdbarang = Me.Pemesanan_AddNewRow_txtKodeItem.Text.ToString
                _PilihSatuan(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
                Me.Pemesanan_AddNewRow_txtharga.Enabled = True
                Me.Pemesanan_AddNewRow_txtDiskon.Enabled = True
                Me.Pemesanan_AddNewRow_txtDiskon2.Enabled = True
                Me.cvHarga1.Enabled = True
            End If
        End Sub

        ''' <summary>
        ''' Changing the unit reloads the factor and re-prices the line. For a non-stock unit the
        ''' price is the small-unit price times the factor, so 5000 per piece with factor 12 gives
        ''' 60,000.
        ''' </summary>
        Private Sub Pemesanan_AddNewRow_ddlSatuan_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pemesanan_AddNewRow_ddlSatuan.SelectedIndexChanged
            _satuan = Me.Pemesanan_AddNewRow_ddlSatuan.SelectedItem.Value.Trim
            _kdbarang = Me.Pemesanan_AddNewRow_txtKodeItem.Text.ToString
            _PilihSatuan(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
        End Sub

        ''' <summary>
        ''' Nothing happens without an order number.
        ''' </summary>
        Private Sub btnUnposting_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnUnposting.Click
            If Len(Trim(Me.txtNoBukti.Text)) = 0 Then Exit Sub
            Dim oHst As New History
            ' The quantities on order are lowered only when History reports the unposting
            ' succeeded. Either way the order is reloaded, so the screen shows the real posting
            ' state.
            If oHst.DoUnposting(transType.purchaseOrder, Trim(Me.txtNoBukti.Text)) = True Then

                ' update qtyOnOrder pada item
                _UpdateQtyOrder(Me.txtNoBukti.Text.Trim, False)
            End If
            _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
        End Sub

        Private Sub lblUangMuka_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblUangMuka.TextChanged
            HitungTotal()
        End Sub

        ''' <summary>
        ''' Converts the header discount percentage into an amount and recomputes PPN and the net
        ''' total. Example: total 17,100, 10% gives 1,710 discount; with PPN 10 the PPN is (17,100 −
        ''' 1,710) × 10 / 100 = 1,539; with no down payment the net is 15,390 + 1,539 = 16,929.
        ''' </summary>
        Private Sub txtHdDiskonPc_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtHdDiskonPc.TextChanged
            Dim total As Double = 0
            Dim hdTotalAftDisc As Double = 0
            Dim hdDiskonPc As Double = 0
            Dim hdDiskonPpn As Double
            Dim hdTotalAftPPn As Double
            Dim fPPn As DOuble
            Dim uangMuka As Decimal = 0
            Dim hdDiscToRp As Decimal = 0

            total = CDbl(Me.lblTotal.Text)
            ' The down payment is parsed back from its formatted text and written back
            ' re-formatted below. So the box always leaves this method as a "#,##0.00" string.
            uangMuka = CType(Me.lblUangMuka.Text, Decimal)
            hdDiskonPc = CDbl(Me.txtHdDiskonPc.Text)
            hdDiscToRp = total * hdDiskonPc / 100

            Dim ppn As Boolean = False
            fPPn = 0
            hdDiskonPpn = 0
            hdTotalAftPPn = 0

            ppn = Me.chkPPn.Checked

            If ppn = False Then
                fPPn = 0
            Else
                fPPn = CDbl(Me.lblKetPPn.Text)
            End If

            ' PPN is charged on the total after the header discount, not on the gross total.
            hdDiskonPpn = (total - (hdDiscToRp)) * fPPn / 100

            ' The down payment is subtracted after PPN is added, so it reduces the amount due but
            ' not the tax base.
            hdTotalAftPPn = (total - (hdDiscToRp)) + (hdDiskonPpn) - uangMuka

            Me.lblPPn.Text = Format(hdDiskonPpn, "#,##0.00")
            Me.lblTotalAftPPn.Text = Format(hdTotalAftPPn, "#,##0.00")
            Me.lblUangMuka.Text = Format(uangMuka, "#,##0.00")
            Me.txtHdDiskonRp.Text = Format(hdDiscToRp, "#,##0.00")

        End Sub

        ''' <summary>
        ''' The reverse of the percentage handler: an entered discount amount is turned into a
        ''' percentage of the total, then PPN and the net total are recomputed the same way.
        ''' Example: 1,710 on a total of 17,100 gives 10.00%.
        ''' </summary>
        Private Sub txtHdDiskonRp_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtHdDiskonRp.TextChanged
            Dim total As Double = 0
            Dim hdTotalAftDisc As Double = 0
            Dim hdDiskonPc As Double = 0
            Dim hdDiskonPpn As Double
            Dim hdTotalAftPPn As Double
            Dim fPPn As DOuble
            Dim uangMuka As Decimal = 0
            Dim hdDiscToRp As Decimal = 0

            total = CDbl(Me.lblTotal.Text)
            uangMuka = CType(Me.lblUangMuka.Text, Decimal)
            hdDiscToRp = CType(Me.txtHdDiskonRp.Text, Decimal)
            ' With a zero total the percentage is set to 0 instead of dividing by zero.
            hdDiskonPc = If(total = 0, 0, CDbl(hdDiscToRp / total * 100))

            Dim ppn As Boolean = False
            fPPn = 0
            hdDiskonPpn = 0
            hdTotalAftPPn = 0

            ppn = Me.chkPPn.Checked

            If ppn = False Then
                fPPn = 0
            Else
                fPPn = CDbl(Me.lblKetPPn.Text)
            End If

            hdDiskonPpn = (total - (hdDiscToRp)) * fPPn / 100

            hdTotalAftPPn = (total - (hdDiscToRp)) + (hdDiskonPpn) - uangMuka

            Me.lblPPn.Text = Format(hdDiskonPpn, "#,##0.00")
            Me.lblTotalAftPPn.Text = Format(hdTotalAftPPn, "#,##0.00")
            Me.lblUangMuka.Text = Format(uangMuka, "#,##0.00")
            Me.txtHdDiskonPc.Text = Format(hdDiskonPc, "#,##0.00")

        End Sub

        ''' <summary>
        ''' Looks up the selected currency in the MATAUANG standard data and shows its description
        ''' on six currency labels. An unknown code blanks them all. _Open calls this directly
        ''' because selecting a list item in code does not raise the change event.
        ''' </summary>
        Private Sub ddlMataUang_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlMataUang.SelectedIndexChanged
            Dim oStandarField As New StdfieldDT
            With oStandarField
                .KdField = "MATAUANG"
                .KdUser = Me.ddlMataUang.SelectedItem.Value.Trim
                If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    Me.lblCur.Text = .Keterangan.Value.Trim
                    Me.lblCur2.Text = .Keterangan.Value.Trim
                    Me.lblCur3.Text = .Keterangan.Value.Trim
                    Me.lblCur4.Text = .Keterangan.Value.Trim
                    Me.lblCur5.Text = .Keterangan.Value.Trim
                    Me.lblCur6.Text = .Keterangan.Value.Trim
                Else
                    Me.lblCur.Text = String.Empty
                    Me.lblCur2.Text = String.Empty
                    Me.lblCur3.Text = String.Empty
                    Me.lblCur4.Text = String.Empty
                    Me.lblCur5.Text = String.Empty
                    Me.lblCur6.Text = String.Empty
                End If
            End With
            ' The data object is disposed right after the lookup, since only its description was
            ' needed.
            oStandarField.Dispose()
            oStandarField = Nothing
        End Sub

#End Region

#Region " Toolbar "
        ''' <summary>
        ''' Void and Print are hidden for every user. Save, Approve and Delete follow the user's
        ''' edit right on this module. _Open changes these again for posted orders.
        ''' </summary>
        Private Sub setToolbarVisibleButton()
            With Me.CSSToolbar
                .VisibleButton(CSSToolbarItem.tidVoid) = False
                .VisibleButton(CSSToolbarItem.tidPrint) = False
                .VisibleButton(CSSToolbarItem.tidSave) = Me.AllowEdit(MODULE_ID.Trim())
                .VisibleButton(CSSToolbarItem.tidApprove) = Me.AllowEdit(MODULE_ID.Trim())
                .VisibleButton(CSSToolbarItem.tidDelete) = Me.AllowEdit(MODULE_ID.Trim())
            End With
        End Sub
        ''' <summary>
        ''' Dispatches the toolbar buttons. Approve checks the supplier minimum and saves with
        ''' posting. Save stores the header without posting. Next/Previous close the editor and move
        ''' through orders. Void reverses a posting the same way btnUnposting does.
        ''' </summary>
        Private Sub mdlToolbar_commandBarClick(ByVal sender As Object, ByVal e As CSSToolbarItem) Handles CSSToolbar.CSSToolbarItemClick
            Dim oSupplier As supplier
            Select Case e

                Case CSSToolbarItem.tidApprove
                    oSupplier = New supplier
                    With oSupplier
                        .KdSupplier = Me.txtKodeSupplier.Text.Trim
                        ' The minimum is re-read from the supplier master at approval time. If the
                        ' supplier is not found, the value left by _openSupplier or EmptySupplier
                        ' is used.
                        If (.SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0) Then Me._minimumPemesanan = .minimumPemesanan.Value
                    End With
                    oSupplier.Dispose()
                    oSupplier = Nothing

                    ' The net total is parsed from its formatted text. Example: a net total of
                    ' 450,000.00 against a minimum of 500,000 blocks approval with a message, and
                    ' nothing is saved.
                    If CType(Me.lblTotalAftPPn.Text.Trim, Decimal) < _minimumPemesanan Then
                        CommonFunction.MsgBox(Me, "Saldo Nilai Pemesanan: " + (lblTotalAftPPn.Text.Trim) + " tidak boleh kurang dari Nilai Minimum Pemesanan: " + Format(_minimumPemesanan, "#,##0.00"))
                        Exit Sub
                    End If

                    _post = True
                    _save(_post)

                Case CSSToolbarItem.tidDelete
                    _deleteNoBukti()

                Case CSSToolbarItem.tidNew
                    ' Starting a new order closes the line editor first, then resets every header
                    ' and line field.
                    CommonFunction.ShowPanel(Me.panelPemesananAddNewRow, False)
                    prepareScreen()
                Case CSSToolbarItem.tidNext
                    CommonFunction.ShowPanel(Me.panelPemesananAddNewRow, False)
                    ' The editor is cleared before navigating, so a stale row counter cannot
                    ' attach to the next order.
                    clearAddNewRow()
                    _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.NextRecord)
                Case CSSToolbarItem.tidPrevious
                    CommonFunction.ShowPanel(Me.panelPemesananAddNewRow, False)
                    clearAddNewRow()
                    _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.PreviousRecord)
                Case CSSToolbarItem.tidSave
                    _save()
                Case CSSToolbarItem.tidVoid
                    If Len(Trim(Me.txtNoBukti.Text)) = 0 Then Exit Sub
                    Dim oHst As New History
                    ' Void is only visible on posted orders (see _Open). The item quantities on
                    ' order are lowered only when History confirms the unposting.
                    If oHst.DoUnposting(transType.purchaseOrder, Trim(Me.txtNoBukti.Text)) = True Then

                        ' update qtyOnOrder pada item
                        _UpdateQtyOrder(Me.txtNoBukti.Text.Trim, False)
                    End If
                    _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
            End Select
        End Sub
#End Region

#Region " Preparation "
        ''' <summary>
        ''' True when the query string carries a non-blank ID. A missing ID counts as blank because
        ''' Trim and Len treat Nothing as an empty string.
        ''' </summary>
        Private Function ReadQueryString() As Boolean
            Dim sId As String = Request.QueryString("ID")
            Return (Len(Trim(sId)) > 0)
        End Function

        ''' <summary>
        ''' Makes a value safe to embed in a single-quoted JavaScript string inside a URL. It is
        ''' URL-escaped first, then script-escaped, and Nothing is treated as an empty string.
        ''' </summary>
        Private Shared Function ScriptUrlValue(ByVal value As String) As String
            Return System.Web.HttpUtility.JavaScriptStringEncode(Uri.EscapeDataString(If(value, String.Empty)))
        End Function

        ''' <summary>
        ''' Resets the screen to a blank order. Drop-downs are emptied and refilled from standard
        ''' data, dates reset, the editor cleared, and the grid rebound with an empty number so it
        ''' shows no lines. The currency rate starts at 1.00.
        ''' </summary>
        Private Sub prepareScreen()
            Me.ddlStatusPO.Items.Clear()
            Me.txtNoBukti.Text = String.Empty
            Me.ddlKodePemesan.Items.Clear()
            Me.ddlKodeTOF.Items.Clear()
            Me.ddlKodeFOB.Items.Clear()

            Me.chkPosting.Checked = False
            Me.chkPPn.Checked = False
            chkPPn.Enabled = True

            ' EmptySupplier clears the supplier code and details and zeroes the minimum order
            ' value.
            Me.lblInformasiSupplier.Text = "Informasi supplier: undefined"
            EmptySupplier()
            Me.txtcatatan.Text = String.Empty

            Me.lblTotal.Text = "0.00"
            Me.lblDiskon.Text = "0.00"
            Me.lblUangMuka.Text = "0.00"
            Me.lblPPn.Text = "0.00"
            ' The PPN rate shown for a new order comes from configuration. _Open replaces it with
            ' the rate stored on an existing order.
            Me.lblKetPPn.Text = HisConfiguration.SetVar_PPn
            Me.lblTotalAftPPn.Text = "0.00"

            Me.txtHdDiskonPc.Text = "0.00"
            Me.txtHdDiskonRp.Text = "0.00"

            loadStatusPO()
            loadPemesan()
            loadTOF()
            loadFOB()
            ResetTanggal()

            Me.txtSyaratBayar.Text = String.Empty

            clearAddNewRow()
            ' Run with the just-cleared number, this binds an empty grid and writes zero totals,
            ' also refreshing the DataView kept in session for sorting.
            UpdateViewGridPemesanan()
            setToolbarVisibleButton()

            ' Grid columns 0 and 1 are hidden by _Open for posted orders, so a new order must show
            ' them again.
            Me.gridPemesanan.Columns(0).Visible = True
            Me.gridPemesanan.Columns(1).Visible = True

            CommonFunction.ShowPanel(Me.pnlposting, False)
            CommonFunction.SetDropDownLisToStdData(Me.ddlMataUang, "MATAUANG")
            Me.txtKurs.Text = "1.00"
        End Sub
        ''' <summary>
        ''' Empties the line editor and resets its numbers: factor 1.00, price, discounts, quantity
        ''' and on-order 0.00. The empty counter makes the next save an insert. The add button stays
        ''' disabled while the order is posted.
        ''' </summary>
        Private Sub clearAddNewRow()

            Me.Pemesanan_AddNewRow_txtCounter.Text = String.Empty


            Me.Pemesanan_AddNewRow_txtKodeItem.Text = String.Empty
            Me.Pemesanan_AddNewRow_txtKodeItem.Enabled = True
            Me.Pemesanan_AddNewRow_lblNamaItem.Text = String.Empty
            Me.Pemesanan_AddNewRow_ddlSatuan.Items.Clear()
            Me.Pemesanan_AddNewRow_txtKuantitas.ReadOnly = False
            Me.Pemesanan_AddNewRow_txtKuantitas.Text = "0.00"
            Me.Pemesanan_AddNewRow_txtFaktor.Text = "1.00"
            Me.Pemesanan_AddNewRow_txtharga.Text = "0.00"
            Me.Pemesanan_AddNewRow_txtharga.Enabled = True
            Me.Pemesanan_AddNewRow_txtDiskon.Enabled = True
            Me.Pemesanan_AddNewRow_txtDiskon2.Enabled = True
            Me.Pemesanan_AddNewRow_chkPPN.Checked = False
            Me.Pemesanan_AddNewRow_txtDiskon.Text = "0.00"
            Me.Pemesanan_AddNewRow_txtDiskon2.Text = "0.00"
            Me.Pemesanan_AddNewRow_txtOPO.Text = "0.00"
            Me.Pemesanan_AddNewRow_chkBonus.Checked = False

            Me.Pemesanan_AddNewRow_txtCatatan.Text = String.Empty

            Me.Pemesanan_AddNewRow_txtSpesifikasi.Text = String.Empty
            Me.Pemesanan_AddNewRow_txtNoMinta.Text = String.Empty
            If Me.chkPosting.Checked Then
                Me.Pemesanan_btnAddNewRow.Enabled = False
            Else
                Me.Pemesanan_btnAddNewRow.Enabled = True
            End If

        End Sub
        Private Sub loadStatusPO()
            CommonFunction.SetDropDownLisToStdData(Me.ddlStatusPO, "STATUSPO")

        End Sub
        Private Sub loadPemesan()
            CommonFunction.SetDropDownLisToStdData(Me.ddlKodePemesan, "PESANID")
        End Sub
        Private Sub loadTOF()
            ' The extra True argument is passed for the payment-terms list. The status and orderer
            ' lists call the same helper without it.
            CommonFunction.SetDropDownLisToStdData(Me.ddlKodeTOF, "PAYMENT", True)
        End Sub
        Private Sub loadFOB()
            CommonFunction.SetDropDownLisToStdData(Me.ddlKodeFOB, "FRANKO", True)
        End Sub
        ''' <summary>
        ''' Recomputes the header discount amount, PPN and net total from the current total, the
        ''' header discount percentage, the down payment and the PPN rate. With PPN unchecked the
        ''' rate is 0, so PPN is 0 and the net is total − discount − down payment.
        ''' </summary>
        Private Sub HitungTotal()
            Dim total As Double = 0
            Dim hdTotalAftDisc As Double = 0
            Dim hdDiskonPc As Double = 0
            Dim hdDiskonPpn As Double
            Dim hdTotalAftPPn As Double
            Dim fPPn As DOuble
            Dim uangMuka As Decimal = 0
            Dim hdDiscToRp As Decimal = 0

            total = CDbl(Me.lblTotal.Text)
            ' The formatted down-payment text is converted to Decimal implicitly and written back
            ' formatted at the end.
            uangMuka = (Me.lblUangMuka.Text)
            hdDiskonPc = CDbl(Me.txtHdDiskonPc.Text)
            hdDiscToRp = total * hdDiskonPc / 100

            Dim ppn As Boolean = False
            fPPn = 0
            hdDiskonPpn = 0
            hdTotalAftPPn = 0

            ppn = Me.chkPPn.Checked

            If ppn = False Then
                fPPn = 0
            Else
                fPPn = CDbl(Me.lblKetPPn.Text)
            End If

            hdDiskonPpn = (total - (hdDiscToRp)) * fPPn / 100

            hdTotalAftPPn = (total - (hdDiscToRp)) + (hdDiskonPpn) - uangMuka

            Me.lblPPn.Text = Format(hdDiskonPpn, "#,##0.00")
            Me.lblTotalAftPPn.Text = Format(hdTotalAftPPn, "#,##0.00")
            Me.lblUangMuka.Text = Format(uangMuka, "#,##0.00")
            Me.txtHdDiskonRp.Text = Format(hdDiscToRp, "#,##0.00")

        End Sub
#End Region

#Region " Otorisasi "

        ''' <summary>
        ''' Enables the add-line and unposting buttons only for users with edit rights. _Open and
        ''' clearAddNewRow can still disable the add button later when the order is posted.
        ''' </summary>
        Private Sub _InitOtorisasiUser()

            Me.Pemesanan_btnAddNewRow.Enabled = Me.AllowEdit(MODULE_ID)
            Me.btnUnposting.Enabled = Me.AllowEdit(MODULE_ID)
        End Sub

#End Region

#Region " Open "
        ''' <summary>
        ''' Loads a header into the screen. recStatus picks the current, next or previous record
        ''' relative to the number in txtNoBukti, or to Max when one is given (_save passes a newly
        ''' generated number). It then locks or unlocks the screen by posting state and rebinds the
        ''' line grid.
        ''' </summary>
        Private Sub _Open(ByVal recStatus As DRAVANIX.BussinessRules.DRAVANIXRecStatus, Optional ByVal Max As String = "")
            ' The drop-downs are refilled before selection, so SelectListItem below can find the
            ' stored codes.
            loadStatusPO()
            loadPemesan()
            loadTOF()
            loadFOB()
            Dim oTRS As New pesananHD
            With oTRS
                If Len(Trim(Max)) = 0 Then
                    .Nopesan = Me.txtNoBukti.Text
                Else
                    .Nopesan = Trim(Max)
                End If
                If (.SelectOne(recStatus).Rows.Count > 0) Then
                    Me.txtNoBukti.Text = .Nopesan.Value
                    Me.txtKodeSupplier.Text = .Kdsupplier.Value.Trim
                    ' Loading the supplier also sets chkPPn from the supplier master. The order's
                    ' own PPN flag is applied a few lines later, so the stored value wins.
                    _openSupplier(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)

                    Me.cal.selectedDate = .Tglpesan.Value.Date
                    Me.calKirim.selectedDate = .Tglkirim.Value.Date
                    Me.calExpired.selectedDate = .TglExpired.Value.Date
                    CommonFunction.SelectListItem(Me.ddlStatusPO, Trim(.kdStatusPO.Value))
                    CommonFunction.SelectListItem(Me.ddlKodePemesan, Trim(.Kdpesan.Value))
                    CommonFunction.SelectListItem(Me.ddlKodeTOF, Trim(.Tofpay.Value))
                    CommonFunction.SelectListItem(Me.ddlKodeFOB, Trim(.fob.Value))
                    Me.txtcatatan.Text = .Catatan.Value.Trim
                    Me.chkPosting.Checked = .Posting.Value
                    Me.chkPPn.Checked = .Ppn.Value
                    Me.lblKetPPn.Text = .FPPn.Value.ToString
                    Me.lblUangMuka.Text = Format(.uangmuka.Value, "#,##0.00")
                    Me.txtHdDiskonPc.Text = Format(.DiskonPc.Value, "#,##0.00")
                    Me.txtHdDiskonRp.Text = Format(.DiskonRp.Value, "#,##0.00")
                    Me.txtSyaratBayar.Text = .SyaratBayar.Value

                    ' Selecting the currency in code raises no change event, so the label refresh
                    ' is called by hand.
                    CommonFunction.SelectListItem(Me.ddlMataUang, .mataUang.Value.Trim)
                    ddlMataUang_SelectedIndexChanged(ddlMataUang, Nothing)
                    Me.txtKurs.Text = Format(.kurs.Value, "#,##0.00")

                    ' A posted order is read-only. Adding lines, the grid's first two columns,
                    ' Save, Approve and Delete are hidden or disabled. Void appears only for users
                    ' with edit rights.
                    If Me.chkPosting.Checked Then
                        Me.Pemesanan_btnAddNewRow.Enabled = False
                        Me.gridPemesanan.Columns(0).Visible = False
                        Me.gridPemesanan.Columns(1).Visible = False
                        CommonFunction.ShowPanel(Me.pnlposting, True)
                        With Me.CSSToolbar
                            .VisibleButton(CSSToolbarItem.tidApprove) = False
                            .VisibleButton(CSSToolbarItem.tidSave) = False
                            .VisibleButton(CSSToolbarItem.tidDelete) = False
                            .VisibleButton(CSSToolbarItem.tidVoid) = Me.AllowEdit(MODULE_ID.Trim())
                        End With
                    Else
                        Me.Pemesanan_btnAddNewRow.Enabled = True
                        Me.gridPemesanan.Columns(0).Visible = True
                        Me.gridPemesanan.Columns(1).Visible = True
                        CommonFunction.ShowPanel(Me.pnlposting, False)
                        setToolbarVisibleButton()

                    End If
                Else
                    ' Next or Previous past the last record leaves the screen as it is. Only a
                    ' failed lookup of the current number clears the screen.
                    If recStatus <> DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord Then
                        oTRS.Dispose()
                        Return
                    End If
                    Me.txtNoBukti.Text = String.Empty
                    Me.txtKodeSupplier.Text = String.Empty
                    Me.lblInformasiSupplier.Text = "Informasi supplier: undefined"
                    Me.chkPPn.Checked = False
                    Me.lblKetPPn.Text = HisConfiguration.SetVar_PPn
                    Me.txtcatatan.Text = String.Empty
                    Me.chkPosting.Checked = False

                    ' Clears the current selection before the lists are refilled below.
                    Me.ddlStatusPO.SelectedItem.Selected = False
                    Me.ddlKodePemesan.SelectedItem.Selected = False
                    Me.ddlKodeTOF.SelectedItem.Selected = False
                    Me.ddlKodeFOB.SelectedItem.Selected = False
                    EmptySupplier()
                    Me.txtcatatan.Text = String.Empty

                    Me.lblUangMuka.Text = "0.00"
                    Me.txtHdDiskonPc.Text = "0.00"
                    Me.txtHdDiskonRp.Text = "0.00"
                    Me.txtSyaratBayar.Text = String.Empty
                    loadStatusPO()
                    loadPemesan()
                    loadTOF()
                    loadFOB()
                    ResetTanggal()
                    setToolbarVisibleButton()
                    Me.gridPemesanan.Columns(0).Visible = True
                    Me.gridPemesanan.Columns(1).Visible = True

                    CommonFunction.ShowPanel(Me.pnlposting, False)

                    Me.ddlMataUang.SelectedItem.Selected = False
                    Me.txtKurs.Text = "1.00"
                End If
            End With

            ' The unit-conversion popup URL embeds the editor's item code. Rebuilding it here
            ' keeps it in step after each reload.
            btnKonversiSatuan.Attributes.Add("OnClick", "javascript:hwnd=window.open('" & UrlBase & "/secure/master/InventoryItem/MasterItem/konversi_satuan.aspx?i=" & ScriptUrlValue(Trim(Me.Pemesanan_AddNewRow_txtKodeItem.Text)) & "','_konvsat', 'height=550,width=800, status=no,toolbar=no,menubar=no,location=no,resizable=no,scrollbars=yes');hwnd.focus();window.event.returnValue=false;")

            oTRS.Dispose()
            oTRS = Nothing
            Page.DataBind()
            ' Rebinding last makes the grid and totals reflect the lines of whatever order is now
            ' in txtNoBukti.
            UpdateViewGridPemesanan()

        End Sub

        ''' <summary>
        ''' Order and delivery dates default to now, and the expiry date to one month later.
        ''' Example: opened on the 10th, expiry defaults to the 10th of the next month.
        ''' </summary>
        Private Sub ResetTanggal()
            Me.cal.selectedDate = System.DateTime.Now
            Me.calKirim.selectedDate = System.DateTime.Now
            Me.calExpired.selectedDate = System.DateTime.Now.AddMonths(1)
        End Sub

        ''' <summary>
        ''' Clears the supplier detail labels and the minimum order value. Passing False keeps the
        ''' typed code, so an unknown code stays visible for the user to correct.
        ''' </summary>
        Private Sub EmptySupplier(Optional ByVal _bkode As Boolean = True)
            If _bkode Then Me.txtKodeSupplier.Text = String.Empty
            Me.lblNamaSupplier.Text = String.Empty
            Me.lblAlamat.Text = String.Empty
            Me.lblKota.Text = String.Empty
            Me.lblTelepon.Text = String.Empty
            Me.lblFax.Text = String.Empty
            Me.lblKodePos.Text = String.Empty
            Me.lblContact.Text = String.Empty
            Me.lblNilaiMinimumPemesanan.Text = "0.00"
            _minimumPemesanan = Nothing
        End Sub
#End Region

#Region " Save "
        ''' <summary>
        ''' Deletes all lines first, which also rolls their request quantities back, then the
        ''' header. The screen is reset only when the header delete reports success.
        ''' </summary>
        Private Sub _deleteNoBukti()
            If Len(Me.txtNoBukti.Text.Trim) = 0 Then Exit Sub
            _deleteAllPemesanan()
            Dim oTRS As New pesananHD
            Dim oTRS2 As pesananHD
            With oTRS
                oTRS2 = oTRS
                With oTRS2
                    .Nopesan = Trim(Me.txtNoBukti.Text)
                    If .Delete Then prepareScreen()

                End With
                oTRS2 = Nothing
            End With
            oTRS.Dispose()
            oTRS = Nothing
        End Sub

        ''' <summary>
        ''' Stores the header. It checks or derives the expiry date, validates the page, generates a
        ''' number for a new order, and refuses approval of a foreign-currency order left at rate 1.
        ''' It then inserts or updates, posts and raises quantities on order when fposting is set,
        ''' and finally reloads the order.
        ''' </summary>
        Private Sub _save(Optional ByVal fposting As Boolean = False, Optional ByVal fpostingtrm As Boolean = False)

            Dim setv As New SetVar
            Dim tglExpire As Date
            ' With the expiry-date setting on, the chosen date must be later than now. With it
            ' off, expiry is the delivery date plus one month, e.g. delivery on the 5th gives
            ' expiry on the 5th of the next month.
            If CBool(setv.GetValue("FM_TglExpiredPO", "FM_")) Then
                If Me.calExpired.selectedDate <= System.DateTime.Now Then
                    CommonFunction.MsgBox(Me, "Tanggal Expired Harus Lebih Besar Dari Hari Ini")
                    Exit Sub
                Else
                    tglExpire = Me.calExpired.selectedDate

                End If
            Else
                tglExpire = Me.calKirim.selectedDate.AddMonths(1)
            End If
            Me.Page.Validate()
            If Not Me.Page.IsValid Then
                Exit Sub
            End If

            Dim countForID As String = ""
            Dim tokenCounter As Integer = 1

            Dim obj As New pesananHD
            Dim exist As Boolean = False
            With obj
                .Nopesan = Me.txtNoBukti.Text
                ' Existence is checked against the number as typed. An empty number is not found,
                ' so a new order is inserted.
                exist = (.SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0)

                If Len(Trim(Me.txtNoBukti.Text)) = 0 Then
                    ' The header object produces the next order number from the current time. It
                    ' is written back to txtNoBukti so the lines saved afterwards attach to it.
                    countForID = obj(System.DateTime.Now).Value
                    .Nopesan = Trim(countForID)
                    Me.txtNoBukti.Text = Trim(countForID)
                Else
                    .Nopesan = Trim(Me.txtNoBukti.Text)
                End If

                .Kdsupplier = Me.txtKodeSupplier.Text
                .Tglpesan = Me.cal.selectedDate
                .Tglkirim = Me.calKirim.selectedDate
                .TglExpired = tglExpire
                .Ppn = Me.chkPPn.Checked
                .FPPn = HisConfiguration.SetVar_PPn

                .kdStatusPO = Me.ddlStatusPO.SelectedItem.Value
                .Kdpesan = Me.ddlKodePemesan.SelectedItem.Value
                .Tofpay = Me.ddlKodeTOF.SelectedItem.Value
                .fob = Me.ddlKodeFOB.SelectedItem.Value
                .Catatan = Me.txtcatatan.Text
                .Posting = fposting
                If Not fposting Then
                    .Posting = False
                End If

                .Updater = Me.LoggedOnUserID
                .Lupdate1 = System.DateTime.Now
                ' The formatted text boxes are converted implicitly to the header's numeric
                ' fields. They must therefore hold parsable numbers, which the formatting code
                ' keeps them as.
                .uangmuka = Me.lblUangMuka.Text
                .DiskonPc = Me.txtHdDiskonPc.Text
                .DiskonRp = Me.txtHdDiskonRp.Text
                .SyaratBayar = Me.txtSyaratBayar.Text.Trim
                .mataUang = Me.ddlMataUang.SelectedItem.Value
                .kurs = Me.txtKurs.Text.Trim

                If fposting Then
                    Dim oSetVar As New SetVar
                    ' Approval stops with an exception when the currency differs from the base
                    ' currency in setting murp but the rate is still 1. This keeps a foreign price
                    ' from being stored as if it were in the base currency.
                    If Not ddlMataUang.SelectedItem.Value.Trim = oSetVar.GetValue("murp", "LG_") And CType(txtKurs.Text.Trim, Decimal) = 1 Then
                        Throw New Exception("Maaf, Proses Approval tidak bisa dilanjutkan. Cek kembali nilai Kurs Anda.")
                    End If
                End If

                ' Because the number was generated just above, a new order never takes the Update
                ' path.
                If exist Then .Update() Else .Insert()

                If fposting Then

                    Dim oHst As New History
                    ' Quantities on order are raised only when History confirms the posting. A
                    ' failed posting leaves the stored header but no on-order change.
                    If oHst.DoPosting(transType.purchaseOrder, .Nopesan.Value) = True Then
                        ' update qtyOnOrder pada item
                        _UpdateQtyOrder(Me.txtNoBukti.Text.Trim, True)
                    End If
                End If
            End With

            obj.Dispose()
            obj = Nothing
            ' countForID is empty unless a number was generated here. In that case _Open falls
            ' back to txtNoBukti, which already holds the saved number.
            _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord, countForID)
        End Sub

#End Region

#Region " Data Grid Pemesanan "

        ''' <summary>
        ''' Adds (posting True) or removes (posting False) each line's quantity from its item's
        ''' quantity on order. The quantity is converted to the base unit: 3 boxes with factor 12
        ''' change the on-order quantity by 36.
        ''' </summary>
        Private Sub _UpdateQtyOrder(ByVal _nobukti As String, ByVal _posting As Boolean)
            Dim oPemesananDT As New pesananDT
            Dim dt As DataTable
            Dim dr As DataRow()

            Dim _i As Integer
            With oPemesananDT
                .Nopesan = _nobukti.Trim
                dt = .SelectByNoPesan(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
                dr = dt.Select()
                If dr.Length > 0 Then

                    For _i = 0 To dr.Length - 1
                        Dim kodeBarang As String
                        Dim _qty As Double
                        Dim rows As DataRow = dr(_i)
                        kodeBarang = ProcessNull.GetString(rows("kdbarang"))
                        ' ProcessNull turns null quantity or factor cells into numbers, so a line
                        ' with a null factor contributes 0.
                        _qty = ProcessNull.GetDouble(rows("qtypesan")) * ProcessNull.GetDouble(rows("faktor"))
                        Dim oItem As New inventoryItem
                        With oItem
                            .KdBarang = kodeBarang.Trim
                            .Qtyoo = _qty
                            .UpdateQtyOnOrder(_posting)
                        End With
                        oItem.Dispose()
                        oItem = Nothing
                    Next
                End If
            End With
            oPemesananDT.Dispose()
        End Sub

        ''' <summary>
        ''' For the one line with this counter that references a request number, pushes the line's
        ''' ordered quantity into the request's processed quantity. Lines without a request number
        ''' are skipped.
        ''' </summary>
        Private Sub _UpdateQtyProses(ByVal counter As Guid)
            Dim oPemesananDT As New pesananDT
            Dim dt As DataTable
            Dim dr As DataRow()

            Dim _i As Integer
            Dim _noMinta As String
            Dim kodeBarang As String
            Dim _qty As Double

            With oPemesananDT
                .Counter = counter
                dt = .SelectByNoPesan_Nominta(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
                If dt.Rows.Count > 0 Then

                    For _i = 0 To dt.Rows.Count - 1
                        _noMinta = ProcessNull.GetString(dt.Rows(_i)("nominta"))
                        kodeBarang = ProcessNull.GetString(dt.Rows(_i)("kdbarang"))
                        _qty = ProcessNull.GetDouble(dt.Rows(_i)("qtypesan"))
                        If Len(_noMinta.Trim) > 0 Then
                            Dim oPermintaan As New permintaanDT
                            With oPermintaan
                                .nominta = _noMinta.Trim
                                .Kdbarang = kodeBarang.Trim
                                .qtyproses = _qty
                                .UpdateQtyProses()
                            End With
                            oPermintaan = Nothing
                        End If
                    Next
                End If
            End With
        End Sub

        ''' <summary>
        ''' The request update reads the line by its counter, so it must run before the delete,
        ''' while the row still exists. The editor is cleared afterwards so the deleted counter
        ''' cannot be reused.
        ''' </summary>
        Private Sub _deletePemesanan(ByVal ItemID As String)
            Dim oPemesananDT As New pesananDT
            With oPemesananDT
                .Nopesan = Me.txtNoBukti.Text.Trim
                .Counter = New SqlGuid(Me.Pemesanan_AddNewRow_txtCounter.Text.Trim)
                _UpdateQtyProses(.Counter.Value)
                .Delete()
            End With
            oPemesananDT.Dispose()
            oPemesananDT = Nothing
            clearAddNewRow()
            UpdateViewGridPemesanan()

        End Sub

        ''' <summary>
        ''' Rolls the request quantities back line by line, then deletes every line of the order in
        ''' one call. Used before deleting the header.
        ''' </summary>
        Private Sub _deleteAllPemesanan()

            Dim oPemesananDT As New pesananDT
            With oPemesananDT
                .Nopesan = Trim(Me.txtNoBukti.Text)
                Dim dt As DataTable = .SelectByNoPesan(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
                Dim ItemCounter As Integer
                For ItemCounter = 0 To dt.Rows.Count - 1
                    _UpdateQtyProses(dt.Rows(ItemCounter)("counter"))
                Next
                .DeleteByNoPesan()
            End With
            oPemesananDT.Dispose()
            oPemesananDT = Nothing
        End Sub


        ''' <summary>
        ''' Validates, saves the header (generating a number when needed), then inserts or updates
        ''' one line. An empty hidden counter means insert. A counter that still matches a stored
        ''' row means update; a counter with no stored row is inserted.
        ''' </summary>
        Private Sub AddNewPemesanan(Optional ByVal fpostingdt As Boolean = False)
            Me.Page.Validate()
            If Not Me.Page.IsValid Then
                Exit Sub
            End If

            'save header pesanan, untuk memberi kode pesanan pada header
            _save()

            Dim obj As New pesananDT
            Dim oPemesananDT As pesananDT
            Dim exist As Boolean = False
            Dim rowEffected As Boolean = False
            With obj
                oPemesananDT = obj
                With oPemesananDT
                    .Nopesan = Trim(Me.txtNoBukti.Text)
                    If Len(Trim(Me.Pemesanan_AddNewRow_txtCounter.Text)) = 0 Then
                        exist = False
                    Else
                        .Counter = New SqlGuid(Trim(Me.Pemesanan_AddNewRow_txtCounter.Text))
                        exist = (.SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0)
                    End If

                    .Nopesan = Trim(Me.txtNoBukti.Text)
                    .nominta = Trim(Me.Pemesanan_AddNewRow_txtNoMinta.Text)
                    .Kdbarang = Trim(Me.Pemesanan_AddNewRow_txtKodeItem.Text)
                    .Satuan = Trim(Me.Pemesanan_AddNewRow_ddlSatuan.SelectedItem.Value)
                    .Faktor = CDbl(Me.Pemesanan_AddNewRow_txtFaktor.Text)
                    ' Harga is converted to the base currency with the rate, while Harga2 keeps
                    ' the entered price; the grid totals use Harga2. Example: price 10 at rate
                    ' 15,000 stores Harga 150,000 and Harga2 10.
                    .Harga = CDec(Me.Pemesanan_AddNewRow_txtharga.Text) * CDec(Me.txtKurs.Text)
                    .Harga2 = CDec(Me.Pemesanan_AddNewRow_txtharga.Text)
                    .Qtypesan = CDbl(Me.Pemesanan_AddNewRow_txtKuantitas.Text)
                    .Catatan = Trim(Me.Pemesanan_AddNewRow_txtCatatan.Text)
                    .Spesifikasi = Trim(Me.Pemesanan_AddNewRow_txtSpesifikasi.Text)
                    .Diskonpc = CDbl(Me.Pemesanan_AddNewRow_txtDiskon.Text)
                    .Diskonpc2 = CDbl(Me.Pemesanan_AddNewRow_txtDiskon2.Text)

                    .Ppn = Me.Pemesanan_AddNewRow_chkPPN.Checked
                    .Bonus = Me.Pemesanan_AddNewRow_chkBonus.Checked
                    'untuk keperluan edit pada grid

                    .Hargaawal = CDec(Me.Pemesanan_AddNewRow_txtharga.Text)
                    .Qtyawal = CDbl(Me.Pemesanan_AddNewRow_txtKuantitas.Text)
                    .diskonpc1awal = New SqlMoney(CDbl(Me.Pemesanan_AddNewRow_txtDiskon.Text))
                    .diskonpc2awal = New SqlMoney(CDbl(Me.Pemesanan_AddNewRow_txtDiskon2.Text))

                    Dim setv As New SetVar
                    ' With the UsingPODraft setting on, new or edited lines are stored as not
                    ' approved; otherwise they are approved at once.
                    If CBool(setv.GetValue("UsingPODraft", "FM_")) Then
                        .IsApprove = False
                    Else
                        .IsApprove = True
                    End If

                    If exist Then
                        .Counter = New SqlGuid(Me.Pemesanan_AddNewRow_txtCounter.Text)
                        rowEffected = .Update
                    Else
                        rowEffected = .Insert
                    End If
                    ' The editor is cleared only after a successful write, so a failed save leaves
                    ' the user's input in place.
                    If rowEffected Then
                        UpdateViewGridPemesanan()
                        clearAddNewRow()
                    End If
                End With
                oPemesananDT = Nothing
            End With
            obj.Dispose()
            obj = Nothing
        End Sub


        ''' <summary>
        ''' Re-reads all lines of the current order, adds a computed subtotal column, totals them
        ''' and recomputes the header figures, then binds the grid. The DataView is kept in session
        ''' so sorting can reuse it without another query.
        ''' </summary>
        Private Sub UpdateViewGridPemesanan()
            Dim oTRSdt As pesananDT
            oTRSdt = New pesananDT

            Dim dt As DataTable

            Dim subTotal As Double = 0
            Dim total As Double = 0
            Dim hdDiscToPc As DOuble = 0
            Dim hdDiscToRp As Decimal

            ' The header discount amount is taken from its box as entered, not recomputed from the
            ' percentage.
            hdDiscToRp = Me.txtHdDiskonRp.Text

            Dim uangMuka As Decimal = 0

            With oTRSdt
                .Nopesan = Trim(Me.txtNoBukti.Text)
                dt = .SelectByNoPesan(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
            End With
            oTRSdt.Dispose()
            oTRSdt = Nothing

            dt.Columns.Add("subtotal", GetType(Decimal))
            Dim dr As DataRow() = dt.Select()

            If dr.Length > 0 Then

                Dim _i As Integer = 1

                Me.lblTotal.Text = "0.00"
                Me.lblDiskon.Text = "0.00"
                Me.lblPPn.Text = "0.00"
                Me.lblTotalAftPPn.Text = "0.00"


                Dim Quantity As Double = 0
                Dim Price As Double = 0
                Dim Discount As Double = 0
                Dim Discount2 As Double = 0
                Dim totalDisc As Double = 0
                Dim totalDisc2 As Double = 0

                For _i = 1 To dr.Length
                    Quantity = dr(_i - 1)("qtypesan")
                    Price = dr(_i - 1)("harga2")
                    Discount = dr(_i - 1)("diskonpc")
                    Discount2 = dr(_i - 1)("diskonpc2")

                    ' The second discount applies to the amount left after the first. Example: 2 ×
                    ' 10,000 = 20,000; 10% gives 2,000; 5% of the remaining 18,000 gives 900;
                    ' subtotal 17,100.
                    totalDisc = Price * Quantity * Discount / 100
                    totalDisc2 = ((Price * Quantity) - (Price * Quantity * Discount / 100)) * Discount2 / 100

                    total = total + (Price * Quantity) - totalDisc - totalDisc2
                    ' lblDiskon shows the sum of both line discounts across all lines. The header
                    ' discount is kept separately in txtHdDiskonRp.
                    hdDiscToPc = hdDiscToPc + totalDisc + totalDisc2

                    subTotal = (Price * Quantity) - totalDisc - totalDisc2
                    dr(_i - 1)("subTotal") = subTotal
                Next

            End If

            Dim ppn As Boolean = False
            Dim fPPn As Double = 0
            Dim hdDiskonPpn As Double = 0
            Dim hdTotalAftPPn As DOuble = 0

            ppn = Me.chkPPn.Checked

            If ppn = False Then
                fPPn = 0
            Else
                fPPn = CDbl(Me.lblKetPPn.Text)
            End If

            uangMuka = Me.lblUangMuka.Text
            ' PPN is taken on the lines' net total minus the header discount amount. Example:
            ' 17,100 − 100 at 10% gives 1,700; with no down payment the net is 17,000 + 1,700 =
            ' 18,700.
            hdDiskonPpn = (total - (hdDiscToRp)) * fPPn / 100
            hdTotalAftPPn = total - (hdDiscToRp) + (hdDiskonPpn) - uangMuka


            Me.lblTotal.Text = Format(total, "#,##0.00")
            Me.lblDiskon.Text = Format(hdDiscToPc, "#,##0.00")
            Me.lblPPn.Text = Format(hdDiskonPpn, "#,##0.00")
            Me.lblTotalAftPPn.Text = Format(hdTotalAftPPn, "#,##0.00")
            Me.lblUangMuka.Text = Format(uangMuka, "#,##0.00")

            Me.gridPemesanan.DataSource = dt.DefaultView
            Me.gridPemesanan.DataBind()
            ' BindDataGrid sorts this stored view. Any later grid rebuild must refresh it, or
            ' sorting would show stale lines.
            Session("DictatedDV") = dt.DefaultView
        End Sub
#End Region

#Region " Item Handler "

        ''' <summary>
        ''' Fills the editor for the typed item: name, units (selecting the large unit), factor,
        ''' quantity 1, discounts and on-order quantity. For non-bonus lines it also fills the
        ''' price, PPN and first discount. A missing item clears these fields only when the current
        ''' record was asked for.
        ''' </summary>
        Private Sub _OpenItem(ByVal recStatus As DRAVANIX.BussinessRules.DRAVANIXRecStatus)

            ' Reset first so a previous item's large-unit factor is never reused if the lookup
            ' below fails.
            _faktorSatuanbs = 0
            If Len(Me.Pemesanan_AddNewRow_txtKodeItem.Text.Trim) = 0 Then
                Call clearAddNewRow()
                Exit Sub
            End If

            ' Every matrix and list price below is divided by this rate to show it in the order's
            ' currency. The box must hold a non-zero number.
            Dim curVal As Decimal = txtKurs.Text
            Dim oItem As New inventoryItem
            With oItem
                .KdBarang = Trim(Me.Pemesanan_AddNewRow_txtKodeItem.Text)
                If (.SelectOne(recStatus).Rows.Count > 0) Then
                    If recStatus <> DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord Then
                        Me.Pemesanan_AddNewRow_txtKodeItem.Text = .KdBarang.Value
                    End If
                    Me.Pemesanan_AddNewRow_lblNamaItem.Text = .Nmdesc1.Value.Trim()


                    If Me.Pemesanan_AddNewRow_ddlSatuan.Items.Count > 0 Then
                        Me.Pemesanan_AddNewRow_ddlSatuan.Items.Clear()
                    End If

                    _faktorSatuanbs = _OpenFaktorSatuanBs()

                    ' The unit list is filled before the large unit is selected and before
                    ' _OpenFaktor reads the selected unit.
                    CommonFunction.SetDropDownLisToSatuan(Me.Pemesanan_AddNewRow_ddlSatuan, Trim(Me.Pemesanan_AddNewRow_txtKodeItem.Text))
                    CommonFunction.SelectListItem(Me.Pemesanan_AddNewRow_ddlSatuan, Trim(.Satuanbs.Value))

                    _OpenFaktor(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)

                    If Not Me.Pemesanan_AddNewRow_chkBonus.Checked Then

                        Dim oSetVar As New SetVar
                        Dim hargaFromMatriks As Boolean = False
                        ' With IsHargaFromMatriks on, a supplier/item/unit matrix row supplies the
                        ' price, PPN flag and discount. If no row exists they are zeroed, and
                        ' since hargaFromMatriks stays False the list-price path below then fills
                        ' them again.
                        If CBool(oSetVar.GetValue("IsHargaFromMatriks", "FM_")) Then
                            Dim oHrgMatriks As New MatriksSupplierItem
                            With oHrgMatriks
                                .KdBarang = Me.Pemesanan_AddNewRow_txtKodeItem.Text.Trim
                                .SatuanAlt = Me.Pemesanan_AddNewRow_ddlSatuan.SelectedItem.Value.Trim
                                .KdSupplier = Me.txtKodeSupplier.Text.Trim
                                If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                                    Me.Pemesanan_AddNewRow_txtharga.Text = Format(oHrgMatriks.Harga / curVal, "#,##0.00")
                                    Me.Pemesanan_AddNewRow_chkPPN.Checked = oHrgMatriks.fPPN
                                    Me.Pemesanan_AddNewRow_txtDiskon.Text = Format(oHrgMatriks.Diskon, "#,##0.00")
                                    hargaFromMatriks = True
                                Else
                                    Me.Pemesanan_AddNewRow_txtharga.Text = "0.00"
                                    Me.Pemesanan_AddNewRow_chkPPN.Checked = False
                                    Me.Pemesanan_AddNewRow_txtDiskon.Text = "0.00"
                                End If
                            End With
                            oHrgMatriks.Dispose()
                            oHrgMatriks = Nothing
                        End If

                        If Not hargaFromMatriks Then
                            ' Items whose tender value differs from setting fldtender are priced
                            ' from the list prices by unit. Small unit uses Hargadsr, large unit
                            ' uses Hargadsrb, any other unit uses Hargadsr × factor.
                            If Not Trim(.tender.Value) = Methods.GetSettingParameter("fldtender", HisConfiguration.AppId) Then
                                Dim satuan As String = Me.Pemesanan_AddNewRow_ddlSatuan.SelectedItem.Value.ToString
                                If satuan = .Satuankc.Value.Trim Then
                                    Me.Pemesanan_AddNewRow_txtharga.Text = Format(.Hargadsr.Value / curVal, "#,##0.00")
                                ElseIf satuan = .Satuanbs.Value.Trim Then
                                    Me.Pemesanan_AddNewRow_txtharga.Text = Format(.Hargadsrb.Value / curVal, "#,##0.00")
                                Else
                                    Me.Pemesanan_AddNewRow_txtharga.Text = Format((.Hargadsr.Value / curVal * Me.Pemesanan_AddNewRow_txtFaktor.Text), "#,##0.00")
                                End If
                            Else
                                If Trim(.Kdsupplier3.Value) = Trim(Me.txtKodeSupplier.Text) Then
                                    ' For the supplier in Kdsupplier3 the tender price is scaled
                                    ' from the large unit to the chosen unit. Example: 120,000 per
                                    ' large unit with large factor 12 and chosen factor 6 gives
                                    ' 60,000.
                                    Me.Pemesanan_AddNewRow_txtharga.Text = If(_faktorSatuanbs = 0, "0.00", Format((.hrgTender.Value / _faktorSatuanbs * Me.Pemesanan_AddNewRow_txtFaktor.Text), "#,##0.00"))
                                Else
                                    Dim satuan As String = Me.Pemesanan_AddNewRow_ddlSatuan.SelectedItem.Value.Trim
                                    If satuan = .Satuankc.Value.Trim Then
                                        Me.Pemesanan_AddNewRow_txtharga.Text = Format(.Hargadsr.Value / curVal, "#,##0.00")
                                    ElseIf satuan = .Satuanbs.Value.Trim Then
                                        Me.Pemesanan_AddNewRow_txtharga.Text = Format(.Hargadsrb.Value / curVal, "#,##0.00")
                                    Else
                                        Me.Pemesanan_AddNewRow_txtharga.Text = Format((.Hargadsr.Value / curVal * Me.Pemesanan_AddNewRow_txtFaktor.Text), "#,##0.00")
                                    End If
                                End If
                            End If


                            ' On the list-price path the line's PPN follows the header checkbox.
                            If chkPPn.Checked Then
                                Me.Pemesanan_AddNewRow_chkPPN.Checked = True
                            Else
                                Me.Pemesanan_AddNewRow_chkPPN.Checked = False
                            End If
                            Dim ndiskon As Double = 0
                            ' The item's own discount is the default. A diskonSupplier row for
                            ' this supplier and item overrides it, and for the supplier in
                            ' Kdsupplier3 the tender discount is used instead.
                            ndiskon = .Discount.Value
                            If Not Trim(.tender.Value) = Methods.GetSettingParameter("fldtender", HisConfiguration.AppId) Then

                                Dim discSupp As New diskonSupplier
                                With discSupp
                                    .KdSupplier = Trim(Me.txtKodeSupplier.Text)
                                    .KdBarang = Trim(Me.Pemesanan_AddNewRow_txtKodeItem.Text)
                                    If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                                        ndiskon = .Diskon.Value
                                    End If
                                End With
                                discSupp.Dispose()
                                discSupp = Nothing
                            Else
                                If Trim(.Kdsupplier3.Value) = Trim(Me.txtKodeSupplier.Text) Then
                                    ndiskon = .discTender.Value
                                Else
                                    Dim discSupp As New diskonSupplier
                                    With discSupp
                                        .KdSupplier = Trim(Me.txtKodeSupplier.Text)
                                        .KdBarang = Trim(Me.Pemesanan_AddNewRow_txtKodeItem.Text)
                                        If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                                            ndiskon = .Diskon.Value
                                        End If
                                    End With
                                    discSupp.Dispose()
                                    discSupp = Nothing

                                End If
                            End If
                            Me.Pemesanan_AddNewRow_txtDiskon.Text = Format(ndiskon, "#,##0.00")

                        End If


                    End If
                    ' The second discount and the notes are reset even for bonus lines, and the
                    ' quantity starts at 1.
                    Me.Pemesanan_AddNewRow_txtDiskon2.Text = Format(0, "#,##0.00")
                    Me.Pemesanan_AddNewRow_txtKuantitas.Text = "1"
                    Me.Pemesanan_AddNewRow_txtCatatan.Text = String.Empty
                    Me.Pemesanan_AddNewRow_txtSpesifikasi.Text = String.Empty
                    Me.Pemesanan_AddNewRow_txtOPO.Text = Format(.Qtyoo.Value, "#,##0.00")


                Else
                    ' For next/previous browsing a missed lookup leaves the editor untouched.
                    If recStatus <> DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord Then Return
                    Me.Pemesanan_AddNewRow_lblNamaItem.Text = String.Empty
                    Me.Pemesanan_AddNewRow_ddlSatuan.Items.Clear()
                    Me.Pemesanan_AddNewRow_txtKuantitas.Text = "0.00"
                    Me.Pemesanan_AddNewRow_txtharga.Text = "0.00"
                    Me.Pemesanan_AddNewRow_chkPPN.Checked = False
                    Me.Pemesanan_AddNewRow_txtDiskon.Text = "0.00"
                    Me.Pemesanan_AddNewRow_txtDiskon2.Text = "0.00"
                    Me.Pemesanan_AddNewRow_chkBonus.Checked = False
                    Me.Pemesanan_AddNewRow_txtCatatan.Text = String.Empty
                    Me.Pemesanan_AddNewRow_txtSpesifikasi.Text = String.Empty
                    Me.Pemesanan_AddNewRow_txtOPO.Text = "0.00"
                End If

            End With
            oItem.Dispose()
            oItem = Nothing

            btnKonversiSatuan.Attributes.Add("OnClick", "javascript:hwnd=window.open('" & UrlBase & "/secure/master/InventoryItem/MasterItem/konversi_satuan.aspx?i=" & ScriptUrlValue(Trim(Me.Pemesanan_AddNewRow_txtKodeItem.Text)) & "','_konvsat', 'height=550,width=800, status=no,toolbar=no,menubar=no,location=no,resizable=no,scrollbars=yes');hwnd.focus();window.event.returnValue=false;")

        End Sub

        ''' <summary>
        ''' Returns the qtysisakcl value of the first row from the item's on-order check, or 0 when
        ''' no row comes back.
        ''' </summary>
        Private Function _QtyOnOrder() As Double
            Dim oItem As New inventoryItem
            Dim dt As DataTable
            Dim dr As DataRow()
            Dim _QOO As Double
            With oItem
                .KdBarang = Me.Pemesanan_AddNewRow_txtKodeItem.Text.Trim
                dt = .CekQtyOnOrder()
                dr = dt.Select()
                If dr.Length > 0 Then
                    _QOO = ProcessNull.GetDouble(dr(0)("qtysisakcl"))
                Else
                    _QOO = 0
                End If
            End With
            oItem.Dispose()
            oItem = Nothing

            Return _QOO
        End Function

        ''' <summary>
        ''' Re-prices the line after a unit or bonus change, using the same matrix and list-price
        ''' rules as _OpenItem. Here the matrix and list paths are exclusive, and the PPN flag and
        ''' discount are left as they are on the list path. For bonus lines only the factor is
        ''' refreshed.
        ''' </summary>
        Private Sub _PilihSatuan(ByVal recStatus As DRAVANIX.BussinessRules.DRAVANIXRecStatus)

            If Len(Trim(Me.Pemesanan_AddNewRow_txtKodeItem.Text)) = 0 Then Return

            _faktorSatuanbs = _OpenFaktorSatuanBs()

            Dim oItem As New inventoryItem
            Dim curVal As Decimal = txtKurs.Text
            With oItem
                .KdBarang = Trim(Me.Pemesanan_AddNewRow_txtKodeItem.Text)
                If (.SelectOne(recStatus).Rows.Count > 0) Then
                    If recStatus <> DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord Then
                        Me.Pemesanan_AddNewRow_txtKodeItem.Text = .KdBarang.Value
                    End If

                    If Not Me.Pemesanan_AddNewRow_chkBonus.Checked Then
                        _OpenFaktor(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
                        Dim oSetVar As New SetVar
                        If CBool(oSetVar.GetValue("IsHargaFromMatriks", "FM_")) Then
                            Dim oHrgMatriks As New MatriksSupplierItem
                            With oHrgMatriks
                                .KdBarang = Me.Pemesanan_AddNewRow_txtKodeItem.Text.Trim
                                .SatuanAlt = Me.Pemesanan_AddNewRow_ddlSatuan.SelectedItem.Value.Trim
                                .KdSupplier = Me.txtKodeSupplier.Text.Trim
                                If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                                    Me.Pemesanan_AddNewRow_txtharga.Text = Format(oHrgMatriks.Harga / curVal, "#,##0.00")
                                    Me.Pemesanan_AddNewRow_chkPPN.Checked = oHrgMatriks.fPPN
                                    Me.Pemesanan_AddNewRow_txtDiskon.Text = Format(oHrgMatriks.Diskon, "#,##0.00")
                                Else
                                    Me.Pemesanan_AddNewRow_txtharga.Text = "0.00"
                                    Me.Pemesanan_AddNewRow_chkPPN.Checked = False
                                    Me.Pemesanan_AddNewRow_txtDiskon.Text = "0.00"
                                End If
                            End With
                            oHrgMatriks.Dispose()
                            oHrgMatriks = Nothing
                        Else
                            If Not Trim(.tender.Value) = Methods.GetSettingParameter("fldtender", HisConfiguration.AppId) Then
                                Dim satuan As String = Me.Pemesanan_AddNewRow_ddlSatuan.SelectedItem.Value.Trim
                                If satuan = .Satuankc.Value.Trim Then
                                    Me.Pemesanan_AddNewRow_txtharga.Text = Format(.Hargadsr.Value / curVal, "#,##0.00")
                                ElseIf satuan = .Satuanbs.Value.Trim Then
                                    Me.Pemesanan_AddNewRow_txtharga.Text = Format(.Hargadsrb.Value / curVal, "#,##0.00")
                                Else
                                    Me.Pemesanan_AddNewRow_txtharga.Text = Format((.Hargadsr.Value / curVal * Me.Pemesanan_AddNewRow_txtFaktor.Text), "#,##0.00")
                                End If

                            Else
                                If Trim(.Kdsupplier3.Value) = Trim(Me.txtKodeSupplier.Text) Then
                                    Me.Pemesanan_AddNewRow_txtharga.Text = If(_faktorSatuanbs = 0, "0.00", Format((.hrgTender.Value / _faktorSatuanbs * Me.Pemesanan_AddNewRow_txtFaktor.Text), "#,##0.00"))
                                Else
                                    Dim satuan As String = Me.Pemesanan_AddNewRow_ddlSatuan.SelectedItem.Value.Trim
                                    If satuan = .Satuankc.Value.Trim Then
                                        Me.Pemesanan_AddNewRow_txtharga.Text = Format(.Hargadsr.Value / curVal, "#,##0.00")
                                    ElseIf satuan = .Satuanbs.Value.Trim Then
                                        Me.Pemesanan_AddNewRow_txtharga.Text = Format(.Hargadsrb.Value / curVal, "#,##0.00")
                                    Else
                                        Me.Pemesanan_AddNewRow_txtharga.Text = Format((.Hargadsr.Value / curVal * Me.Pemesanan_AddNewRow_txtFaktor.Text), "#,##0.00")
                                    End If
                                End If

                            End If
                        End If
                    Else
                        ' Bonus lines keep their zero price, but the factor must still follow the
                        ' new unit so the base quantity stays correct.
                        _OpenFaktor(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
                    End If

                Else

                    If recStatus <> DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord Then Return
                    Me.Pemesanan_AddNewRow_ddlSatuan.Items.Clear()
                    ' An unknown item leaves an empty price, which the required-field validator
                    ' then rejects.
                    Me.Pemesanan_AddNewRow_txtharga.Text = String.Empty
                End If
            End With
            oItem.Dispose()
            oItem = Nothing

        End Sub
        ''' <summary>
        ''' Shows the conversion factor of the selected unit for the item. Without a factor row it
        ''' falls back to opfaktor, which defaults to 1, so the base unit counts as 1 : 1.
        ''' </summary>
        Private Sub _OpenFaktor(ByVal recStatus As DRAVANIX.BussinessRules.DRAVANIXRecStatus, Optional ByVal opfaktor As Double = 1)
            If Len(Trim(Me.Pemesanan_AddNewRow_txtKodeItem.Text)) = 0 Then Return
            If IsNothing(Me.Pemesanan_AddNewRow_ddlSatuan.SelectedItem) Then Return
            Dim oFaktor As New faktor
            With oFaktor
                .KdBarang = Me.Pemesanan_AddNewRow_txtKodeItem.Text.Trim()
                .Satuanalt = Me.Pemesanan_AddNewRow_ddlSatuan.SelectedItem.Value.Trim()
                If .SelectOne(recStatus).Rows.Count > 0 Then
                    Me.Pemesanan_AddNewRow_txtFaktor.Text = Format(.Faktor.Value, "#,##0.00")
                Else
                    Me.Pemesanan_AddNewRow_txtFaktor.Text = opfaktor
                End If
            End With
            oFaktor.Dispose()
            oFaktor = Nothing
        End Sub

        ''' <summary>
        ''' Returns the factor of the item's large unit, or 0 when the code is blank or no factor
        ''' row exists. Callers treat 0 as "no tender price".
        ''' </summary>
        Private Function _OpenFaktorSatuanBs() As Double
            If Len(Trim(Me.Pemesanan_AddNewRow_txtKodeItem.Text)) = 0 Then Return Nothing
            Dim ofaktor As New faktor

            Dim satuanBesar As String
            With ofaktor
                Dim oinventoryItem As New inventoryItem
                oinventoryItem.KdBarang = Me.Pemesanan_AddNewRow_txtKodeItem.Text.Trim
                ' The item master supplies which unit is the large one; the factor table is then
                ' searched for that unit.
                oinventoryItem.SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
                satuanBesar = oinventoryItem.Satuanbs.Value.Trim
                oinventoryItem.Dispose()

                .KdBarang = Me.Pemesanan_AddNewRow_txtKodeItem.Text.Trim()
                .Satuanalt = satuanBesar
                If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    _OpenFaktorSatuanBs = .Faktor.Value
                Else

                    _OpenFaktorSatuanBs = 0
                End If
            End With
            ofaktor.Dispose()

            Return _OpenFaktorSatuanBs
        End Function

        ''' <summary>
        ''' Refills the unit list for the item in the editor, and only when the item exists. This is
        ''' used when editing a row so the row's unit can be selected.
        ''' </summary>
        Private Sub loadSatuanItem(ByVal recStatus As DRAVANIX.BussinessRules.DRAVANIXRecStatus)
            Dim oItem As New inventoryItem
            With oItem
                .KdBarang = Trim(Me.Pemesanan_AddNewRow_txtKodeItem.Text)
                If .SelectOne(recStatus).Rows.Count > 0 Then
                    If Me.Pemesanan_AddNewRow_ddlSatuan.Items.Count > 0 Then Me.Pemesanan_AddNewRow_ddlSatuan.Items.Clear()
                    CommonFunction.SetDropDownLisToSatuan(Me.Pemesanan_AddNewRow_ddlSatuan, Trim(Me.Pemesanan_AddNewRow_txtKodeItem.Text))
                End If
            End With
            oItem.Dispose()
            oItem = Nothing
        End Sub

        ''' <summary>
        ''' Allows at most one purchase line and one bonus line per item on an order. A new line
        ''' fails if two lines already exist or if one line of the same kind exists. An edited line
        ''' is checked against the other lines only, matched by counter.
        ''' </summary>
        Private Sub _CekPerItem()
            If Len(Trim(Me.txtNoBukti.Text)) = 0 Then Exit Sub
            Dim oPemesananDT As New pesananDT
            Dim dt As DataTable
            Dim dr As DataRow()

            Dim oPemesananDT2 As pesananDT
            With oPemesananDT
                oPemesananDT2 = oPemesananDT
                With oPemesananDT2
                    .Nopesan = Trim(Me.txtNoBukti.Text)
                    .Kdbarang = Trim(Me.Pemesanan_AddNewRow_txtKodeItem.Text)
                    dt = .SelectByKdBarang()
                End With
                oPemesananDT2 = Nothing
            End With
            oPemesananDT.Dispose()
            oPemesananDT = Nothing

            dr = dt.Select()
            If dr.Length > 0 Then
                Dim i As Integer
                Dim iCtr As String = String.Empty
                If Len(Trim(Me.Pemesanan_AddNewRow_txtCounter.Text)) = 0 Then
                    ' Example: one bonus line for an item already exists, so a new bonus line for
                    ' it is rejected while a purchase line is still allowed.
                    If dr.Length < 2 Then
                        For i = 1 To dr.Length
                            If Me.Pemesanan_AddNewRow_chkBonus.Checked Then
                                If CBool(dr(i - 1)("bonus")) Then Throw New Exception("Anda telah memasukkan Item bonus untuk Kode Item ini!")
                            Else
                                If Not CBool(dr(i - 1)("bonus")) Then Throw New Exception("Anda telah memasukkan Item beli untuk Kode Item ini!")
                            End If
                        Next
                    Else
                        Throw New Exception("Anda telah memasukkan Item beli dan Item bonus untuk Kode Item ini!")
                    End If
                Else
                    For i = 1 To dr.Length
                        iCtr = dr(i - 1)("counter").ToString
                        If Me.Pemesanan_AddNewRow_chkBonus.Checked Then
                            If CBool(dr(i - 1)("bonus")) And Not iCtr = Trim(Me.Pemesanan_AddNewRow_txtCounter.Text) Then Throw New Exception("Anda telah memasukkan Item bonus untuk Kode Item ini!")
                        Else
                            If Not CBool(dr(i - 1)("bonus")) And Not iCtr = Trim(Me.Pemesanan_AddNewRow_txtCounter.Text) Then Throw New Exception("Anda telah memasukkan Item beli untuk Kode Item ini!")
                        End If
                    Next
                End If
            End If
        End Sub

#End Region

#Region "Supplier"
        ''' <summary>
        ''' Fills the supplier panel and sets the header PPN from the supplier master. An unknown
        ''' code clears the details but keeps the code. The lookup always uses the current record.
        ''' </summary>
        Private Sub _openSupplier(ByVal recStatus As DRAVANIX.BussinessRules.DRAVANIXRecStatus)
            Dim oSupplier As New supplier
            With oSupplier
                .KdSupplier = Me.txtKodeSupplier.Text
                If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    Me.chkPPn.Checked = oSupplier.Ppn.Value
                    Me.lblNamaSupplier.Text = .NamaSupplier.Value.Trim()
                    Me.lblInformasiSupplier.Text = "Informasi supplier : " + .NamaSupplier.Value.Trim()
                    Me.lblAlamat.Text = .Alamat.Value.Trim()
                    Me.lblKota.Text = .Kota.Value.Trim()
                    Me.lblTelepon.Text = .Telepon.Value.Trim()
                    Me.lblFax.Text = .Faximili.Value.Trim()
                    Me.lblKodePos.Text = .Kodepos.Value.Trim()
                    Me.lblContact.Text = .Cperson.Value.Trim()
                    Me.lblNilaiMinimumPemesanan.Text = Format(oSupplier.minimumPemesanan.Value, "#,##0.00")
                    ' Kept so approval can compare the order's net total against it.
                    _minimumPemesanan = oSupplier.minimumPemesanan.Value

                Else
                    Me.chkPPn.Checked = False
                    EmptySupplier(False)
                End If
            End With
            oSupplier.Dispose()
            oSupplier = Nothing
        End Sub
#End Region

#Region " Sorting "

        ''' <summary>
        ''' Clicking the same column again flips the direction, while a new column starts ascending.
        ''' Example: two clicks on "harga2" give "harga2 asc" then "harga2 desc". Field and
        ''' direction are kept in session across postbacks.
        ''' </summary>
        Private Sub gridPemesanan_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridPemesanan.SortCommand
            Dim sortField As String = CStr(Session("SortExp"))
            Dim sortDirection As String = CStr(Session("SortDir"))

            If sortField <> e.SortExpression Then
                sortField = e.SortExpression
                sortDirection = "asc"
            Else
                If sortDirection = "asc" Then
                    sortDirection = "desc"
                Else
                    sortDirection = "asc"
                End If
            End If

            Session("SortExp") = sortField
            Session("SortDir") = sortDirection
            Me.BindDataGrid(sortField + " " + sortDirection)

        End Sub

        ''' <summary>
        ''' Sorts the DataView stored by UpdateViewGridPemesanan and rebinds the grid without
        ''' querying again. An empty expression rebinds in the stored order.
        ''' </summary>
        Private Sub BindDataGrid(ByVal sortExpression As String)
            Dim dv As DataView = CType(Session("DictatedDV"), DataView)

            If sortExpression.Length > 0 Then
                dv.Sort = sortExpression
                Session("DictatedDV") = dv
            End If

            gridPemesanan.DataSource = dv
            gridPemesanan.DataBind()
        End Sub
#End Region

#Region " Print Preview extended "
        Private Sub btnPermintaanPenawaranHarga_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPermintaanPenawaranHarga.Click
            ' Needs a saved order number. The script written into the response opens the report
            ' page in a new window with the escaped number.
            If Len(Me.txtNoBukti.Text.Trim) = 0 Then Exit Sub
            ' Browser Output 
            Response.Write("<script language=javascript>window.open('http://" + Context.Request.Url.Host + HisConfiguration.ReportsFolder + "fm_/Bukti/PermintaanPenawaranHarga.asp?is=" + ScriptUrlValue(Me.txtNoBukti.Text.Trim) + "','null','status=no,resizable=yes,toolbar=no,menubar=no,location=no;')</script>")

        End Sub

        ''' <summary>
        ''' Chooses the report by the selected print option and writes the preview URL from MyReport
        ''' into the response. Three options also pass the logged-on user id; the others pass only
        ''' the order number.
        ''' </summary>
        Private Sub btnRightPanelPrint_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnRightPanelPrint.Click
            Select Case Me.rdbCetakan.SelectedValue
                Case "ctkCetakanPOHarga"
                    Dim myFM As New DRAVANIX.Common.BussinessRules.MyReport
                    With myFM
                        .ReportCode = "89003"
                        .AddParameters(Me.txtNoBukti.Text.Trim)
                        .AddParameters(LoggedOnUserID)
                        Me.Response.Write(.UrlPrintPreview(Me.Context.Request.Url.Host, "medicalrecord"))
                    End With
                    myFM.Dispose()
                    myFM = Nothing
                Case "ctkCetakanPOFBesar"
                    Dim myFM As New DRAVANIX.Common.BussinessRules.MyReport
                    With myFM
                        .ReportCode = "89005"
                        .AddParameters(Me.txtNoBukti.Text.Trim)
                        .AddParameters(LoggedOnUserID)

                        Me.Response.Write(.UrlPrintPreview(Me.Context.Request.Url.Host, "medicalrecord"))
                    End With
                    myFM.Dispose()
                    myFM = Nothing
                Case "ctkCetakanPOTHarga"
                    Dim myFM As New DRAVANIX.Common.BussinessRules.MyReport
                    With myFM
                        .ReportCode = "89004"
                        .AddParameters(Me.txtNoBukti.Text.Trim)
                        .AddParameters(LoggedOnUserID)

                        Me.Response.Write(.UrlPrintPreview(Me.Context.Request.Url.Host, "medicalrecord"))
                    End With
                    myFM.Dispose()
                    myFM = Nothing
                Case "ctkCetakPPH"
                    Dim myFM As New DRAVANIX.Common.BussinessRules.MyReport
                    With myFM
                        .ReportCode = "89006"
                        .AddParameters(Me.txtNoBukti.Text.Trim)
                        Me.Response.Write(.UrlPrintPreview(Me.Context.Request.Url.Host, "medicalrecord"))
                    End With
                    myFM.Dispose()
                    myFM = Nothing
                Case "ctkReorderPO"
                    Dim myFM As New DRAVANIX.Common.BussinessRules.MyReport
                    With myFM
                        .ReportCode = "89002"
                        .AddParameters(Me.txtNoBukti.Text.Trim)
                        Me.Response.Write(.UrlPrintPreview(Me.Context.Request.Url.Host, "medicalrecord"))
                    End With
                    myFM.Dispose()
                    myFM = Nothing
            End Select

        End Sub
#End Region
    End Class
End Namespace
