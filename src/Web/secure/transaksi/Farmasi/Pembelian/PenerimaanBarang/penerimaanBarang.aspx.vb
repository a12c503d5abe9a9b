' Code-behind for a pharmacy purchase goods-receipt page. Page_Load rechecks the module permission
' on every request. Only on the first request does it set up the toolbar, hide the add-row,
' copy-order and posting panels, and either open the receipt named in the query string or prepare
' a blank screen. It then attaches client-side dialog and popup scripts. After that, postbacks
' come in through the TextChanged handlers. Each handler reloads the part of the screen tied to
' the field the user changed: the receipt, the order, the counter, the warehouse or the supplier.
#Region "Imports"
Imports System.Web.UI
Imports System.Web.UI.WebControls
#End Region

Namespace Web.secure.transaksi.Farmasi.Pembelian.PenerimaanBarang
Partial Public Class penerimaanBarang
    Inherits PageBase

    ''' <summary>
    ''' WithEvents lets the Handles clauses in this class and its other partial parts bind to these
    ''' controls, and each field name must match a control ID in the page markup.
    ''' </summary>
    Protected WithEvents txtHdDiskonRp As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblMaterai As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtMaterai As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblDP As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtDP As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblPPn As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtPPn As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblJudulTotalAkhir As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTotalAkhir As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtcatatan As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ValidationSummary As Global.System.Web.UI.WebControls.ValidationSummary
    Protected WithEvents panelHeader As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents btnSupplier As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnSalinPesanan As Global.System.Web.UI.WebControls.Button
    Protected WithEvents pnlposting As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents gridSalinPesanan As Global.System.Web.UI.WebControls.DataGrid
    Protected WithEvents btnSavePesanan As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnCancel As Global.System.Web.UI.WebControls.Button
    Protected WithEvents CSSToolbar As Global.DRAVANIX.CSSToolbar
    Protected WithEvents cvQtyGrid As Global.System.Web.UI.WebControls.CompareValidator
    Protected WithEvents cvQtyGrid2 As Global.System.Web.UI.WebControls.CompareValidator
    Protected WithEvents cvHargaGrid As Global.System.Web.UI.WebControls.CompareValidator
    Protected WithEvents cvDiskonPcGrid As Global.System.Web.UI.WebControls.CompareValidator
    Protected WithEvents cvDiskonPcGrid2 As Global.System.Web.UI.WebControls.CompareValidator
    Protected WithEvents rvDiskonPcGrid As Global.System.Web.UI.WebControls.RangeValidator
    Protected WithEvents rvDiskonPcGrid2 As Global.System.Web.UI.WebControls.RangeValidator
    Protected WithEvents ValidationSummarySalin As Global.System.Web.UI.WebControls.ValidationSummary
    Protected WithEvents cal2 As Global.DRAVANIX.Web.calendarModule2
    Protected WithEvents calExpired As Global.DRAVANIX.Web.calendarModule2
    Protected WithEvents calExpired1 As Global.DRAVANIX.Web.calendarModule2
    Protected WithEvents PanelSalinPesanan As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents pnlNotBonus As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents pnlFPajak As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents txtNoFPajak As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTglFPajak As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents chkNotaRetur As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents btnUpdate As Global.System.Web.UI.WebControls.Button
    Protected WithEvents lblOngkos As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtOngkos As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents _txtExpired As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlMataUang As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtKurs As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblCur1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCur2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCur3 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCur4 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCur5 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCur6 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCur7 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCur8 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents btnUpdateNoFaktur As Global.System.Web.UI.WebControls.Button
    Protected WithEvents calTglFaktur As Global.DRAVANIX.Web.calendarModule2
    Protected WithEvents lblJudulTotalDiskonDT As Global.System.Web.UI.WebControls.Label
    Protected WithEvents btnRightPanelPrint As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents rdbCetakan As Global.System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents txtJmlLabel As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblNamaGudang As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lbtnGudang As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lBtnNoPenerimaan As Global.System.Web.UI.WebControls.LinkButton

    ''' <summary>
    ''' First requests and postbacks take separate paths. Postbacks do only the permission check
    ''' here, and their real work happens in the TextChanged handlers that fire after Load.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' On a postback the indexed permission value for MODULE_ID is rechecked. A user who loses
        ' access mid-session then gets an exception instead of having the event processed.
        If IsPostBack AndAlso Not Me(MODULE_ID) Then
            Throw New Exception("ACCESS DENIED<br/>You might not have permission to view this directory or page.<br/>If you believe you should be able to view this directory or page, please contact your System Administrator.")
        End If
        ' Everything in this block runs once per page visit, and later requests rely on view state
        ' to keep what it sets up.
        If Not IsPostBack Then
            ' The toolbar gets its group and menu IDs before setToolbarVisibleButton runs, so that
            ' call works with the toolbar already tied to this user group and module.
            Me.CSSToolbar.UserGroupID = LoggedOnUserGroupID
            Me.CSSToolbar.MenuID = MODULE_ID.Trim()
            setToolbarVisibleButton()
            ' The same permission check as the postback path, repeated here because the first
            ' request skips the check above.
            If (Not Me(MODULE_ID)) Then
                Throw New Exception("ACCESS DENIED<br/>You might not have permission to view this directory or page.<br/>If you believe you should be able to view this directory or page, please contact your System Administrator.")
            Else
                _InitOtorisasiUser()
                CommonFunction.ShowPanel(panelPenerimaanAddNewRow, False)
                CommonFunction.ShowPanel(PanelSalinPesanan, False)
                CommonFunction.ShowPanel(pnlposting, False)
                ' ReadQueryString returns True when a receipt should be opened directly, and in
                ' that case _noBukti holds its number.
                Dim panggil As Boolean = ReadQueryString()
                If panggil Then
                    txtNoPenerimaan.Text = _noBukti.Trim
                    ' The receipt number is put in the text box first, then _Open loads it as the
                    ' current record, just as a manual edit of that box does through
                    ' txtNoPenerimaan_TextChanged.
                    _Open(BussinessRules.DRAVANIXRecStatus.CurrentRecord, "")
                Else
                    prepareScreen()
                End If
                ' The popup URL is built in the browser when the button is clicked. It reads the
                ' receipt number, supplier code, supplier name and invoice number from their
                ' client IDs at that moment, so it picks up values typed after the page rendered.
                btnUpdateNoFaktur.Attributes.Add("OnClick", "javascript:NewWindow('" & UrlBase & "/UpdateNoFaktur.aspx?bpb=' + document.getElementById('" & txtNoPenerimaan.ClientID & "').value + '&kds=' + document.getElementById('" & txtKodeSupplier.ClientID & "').value + '&nms=' + document.getElementById('" & lblNamaSupplier.ClientID & "').value + '&nof=' + document.getElementById('" & txtNoKirim.ClientID & "').value, '_updatefaktur', 600, 400, 'no');")
                ' The lookup dialogs get the client ID of the box to fill, and filling that box
                ' then raises its TextChanged handler on the next postback.
                lBtnNoPenerimaan.Attributes.Add("OnClick", "ShowDialogPenerimaan('" & txtNoPenerimaan.ClientID & "');")
                lbtnKodeSupplier.Attributes.Add("OnClick", "ShowDialogSupplierSp('" & txtKodeSupplier.ClientID & "');")
                lBtnKodeItem.Attributes.Add("OnClick", "ShowDialogItem('" & Penerimaan_AddNewRow_txtKodeItem.ClientID & "');")
                lbtnGudang.Attributes.Add("OnClick", "ShowDialogGudang('" & txtGudang.ClientID & "');")
                ' The supplier code is read when the link is clicked, so the counter lookup shows
                ' items for whichever supplier is entered at that moment.
                lBtnCounter.Attributes.Add("OnClick", "sDlgBrgByKdS('" & Penerimaan_AddNewRow_txtCounter.ClientID & "',document.getElementById('" & txtKodeSupplier.ClientID & "').value);")
                ' The click returns the result of tidPosting(), and a false result stops the
                ' browser from submitting the postback.
                btnSavePesanan.Attributes.Add("onclick", "return tidPosting()")
                ' The ordered-quantity and order-factor boxes of the add-row panel are hidden when
                ' the page first loads.
                Penerimaan_AddNewRow_txtKuantitasPsn.Visible = False
                Penerimaan_AddNewRow_txtFaktorPsn.Visible = False
                ' This is set only on the first load. The invoice-number button is enabled only
                ' when a receipt number was placed in the box, for example when the query string
                ' opened an existing receipt.
                btnUpdateNoFaktur.Enabled = Not (txtNoPenerimaan.Text.Trim = String.Empty)
                ' This binds the whole page, so any binding expressions on child controls run
                ' once, after the record or blank screen has been prepared.
                Me.DataBind()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Choosing an order number loads that order as the current record.
    ''' </summary>
    Private Sub Penerimaan_AddNewRow_txtNoPesan_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Penerimaan_AddNewRow_txtNoPesan.TextChanged
        ' The add-row panel is hidden before the order is loaded, so no half-entered row stays on
        ' screen.
        CommonFunction.ShowPanel(panelPenerimaanAddNewRow, False)
        _OpenPesanan(BussinessRules.DRAVANIXRecStatus.CurrentRecord)
    End Sub

    ''' <summary>
    ''' Changing the counter box loads the matching counter data as the current record.
    ''' </summary>
    Private Sub Penerimaan_AddNewRow_txtCounter_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Penerimaan_AddNewRow_txtCounter.TextChanged
        _OpenCounter(BussinessRules.DRAVANIXRecStatus.CurrentRecord)
    End Sub

    ''' <summary>
    ''' Changing the receipt number reopens the receipt in the same way as the query-string path in
    ''' Page_Load.
    ''' </summary>
    Private Sub txtNoPenerimaan_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNoPenerimaan.TextChanged
        _Open(BussinessRules.DRAVANIXRecStatus.CurrentRecord, "")
    End Sub

    ''' <summary>
    ''' Changing the warehouse loads its data first, then refills the location list with the
    ''' locations for the warehouse code now in the box.
    ''' </summary>
    Private Sub txtGudang_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGudang.TextChanged
        _OpenGudang()
        ' The False argument is passed as is to the list-filling helper, and the list is rebuilt
        ' on every warehouse change.
        CommonFunction.SetDropDownLisToLokasi(ddlLokasi, txtGudang.Text, False)
    End Sub

    ''' <summary>
    ''' Changing the supplier first resets the screen with prepareScreen2, then loads the new
    ''' supplier. This order means the reset does not wipe the supplier data that was just loaded.
    ''' </summary>
    Private Sub txtKodeSupplier_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKodeSupplier.TextChanged
        prepareScreen2()
        _openSupplier(BussinessRules.DRAVANIXRecStatus.CurrentRecord)
    End Sub
End Class
End Namespace
