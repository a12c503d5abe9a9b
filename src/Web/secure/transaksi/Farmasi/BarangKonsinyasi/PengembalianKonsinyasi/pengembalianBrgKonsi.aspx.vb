Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.EventArgs
Imports DRAVANIX.BussinessRules
Imports DRAVANIX.Common.BussinessRules

Namespace Web.secure.transaksi.Farmasi.BarangKonsinyasi.PengembalianKonsinyasi
''' <summary>
''' Web Forms page that edits one KonsinyasiBackHd header, identified by nokembali, together with
''' its KonsinyasiBackDt detail lines. The header fields, the gridPenerimaan line grid, the add/edit
''' row panel, the copy-from-source panel (panelSalinFaktur) and the toolbar all live here. Most
''' state travels between requests in the control values, mainly txtNoPengembalian and
''' Penerimaan_AddNewRow_txtCounter. Once a header's Posting flag is set, every editing path refuses
''' changes.
''' </summary>
Public Class pengembalianBrgKonsi

    Inherits PageBase

#Region "Custom Method"
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        ' CODEGEN: This method call is required by the Web Form Designer
        ' Do not modify it using the code editor.
        '
        InitializeComponent()
    End Sub

#End Region

#Region " Custom Member Variables Declaration "
    ''' <summary>
    ''' Module id used for the page access check in Page_Load and for the edit and delete permission
    ''' lookups that drive toolbar button visibility.
    ''' </summary>
    Private MODULE_ID As String = "83006"
    ''' <summary>
    ''' Set to True only by the Approve toolbar command and passed straight to _save. It is an
    ''' instance field, so it does not carry over to the next request.
    ''' </summary>
    Private _post As Boolean
    Private Bonus As Boolean = False
#End Region

#Region " SERVER SIDE EVENT HANDLER "

    ''' <summary>
    ''' Checks access on every request, including postbacks. The one-time screen setup below runs
    ''' only on the first GET; on later requests control state is restored from view state.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The PageBase indexer is asked whether the current user may open this module id. A False
        ' result stops the request with an exception before any control is touched.
        If Me(MODULE_ID) = False Then Throw New Exception("ACCESS DENIED<br/>You might not have permission to view this directory or page.<br/>If you believe you should be able to view this directory or page, please contact your System Administrator.")
        If IsPostBack Then Exit Sub

        ' The toolbar gets the user group and menu id before setToolbarVisibleButton decides which
        ' buttons to show.
        Me.CSSToolbar.UserGroupID = Me.LoggedOnUserGroupID.Trim
        Me.CSSToolbar.MenuID = MODULE_ID.Trim

        setToolbarVisibleButton()

        ' At first load only the header panel is shown. The add-row, posted-marker and copy panels
        ' stay hidden until a command opens them.
        CommonFunction.ShowPanel(panelHeader, True)
        CommonFunction.ShowPanel(panelPenerimaanAddNewRow, False)
        CommonFunction.ShowPanel(pnlposting, False)
        CommonFunction.ShowPanel(panelSalinFaktur, False)

        ' ReadQueryString, as shown, returns the default False, so the Else branch runs and
        ' prepareScreen fills the blank-document defaults.
        If ReadQueryString() Then
        Else
            prepareScreen()
        End If

        ' Each lookup button opens a client-side dialog and passes the ClientID of the textbox it
        ' should fill. The matching TextChanged handler then loads the chosen record on the next
        ' postback.
        lBtnNoPengembalian.Attributes.Add("OnClick", "ShowDialogKembaliKonsinyasi('" & Me.txtNoPengembalian.ClientID & "');")
        lbtnKodeSupplier.Attributes.Add("OnClick", "ShowDialogSupplier('" & Me.txtKodeSupplier.ClientID & "');")
        lBtnKodeItem.Attributes.Add("OnClick", "ShowDialogItem('" & Me.Penerimaan_AddNewRow_txtKodeItem.ClientID & "');")
        lbtnGudang.Attributes.Add("OnClick", "ShowDialogGudang('" & Me.txtGudang.ClientID & "');")
        ' The confirmation runs in the browser before the copy is saved. A false result from
        ' konfirmasif cancels the postback, so btnSaveFaktur_Click never runs.
        btnSaveFaktur.Attributes.Add("onclick", "return konfirmasif()")

        ' Evaluates the page's data-binding expressions after the controls have been filled.
        Me.DataBind()

    End Sub

    ''' <summary>
    ''' A number typed or picked into the search box loads that header. If no header has that
    ''' number, _Open resets the screen to a blank document.
    ''' </summary>
    Private Sub txtNoPengembalian_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNoPengembalian.TextChanged
        _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
    End Sub

    ''' <summary>
    ''' Refreshes the gudang name label, then rebuilds the ddlLokasi list for the new gudang code.
    ''' The rebuilt list loses the previous lokasi selection.
    ''' </summary>
    Private Sub txtGudang_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtGudang.TextChanged
        _OpenGudang()
        CommonFunction.SetDropDownLisToLokasi(Me.ddlLokasi, Me.txtGudang.Text, False)
    End Sub

    ''' <summary>
    ''' Loads supplier details for the typed code. This also overwrites chkPPn with the supplier's
    ''' Ppn flag.
    ''' </summary>
    Private Sub txtKodeSupplier_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtKodeSupplier.TextChanged
        _openSupplier(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
    End Sub

    ''' <summary>
    ''' Normalises the materai amount to two decimals, then reruns the header-percent total
    ''' calculation. Materai is added to the final total there. A non-numeric entry makes CDbl
    ''' throw.
    ''' </summary>
    Private Sub txtMaterai_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMaterai.TextChanged
        Me.txtMaterai.Text = Format(CDbl(txtMaterai.Text), "#,##0.00")
        txtHdDiskonPc_TextChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Header-discount-percent handler: the percent is the input and the Rp amount is derived from
    ''' it. Example: lblTotal 1,000,000, line discounts 100,000, 10%, PPn rate 10, materai 6,000.
    ''' The base is 900,000 and the discount 90,000. PPn is 81,000 on 810,000, so the final total is
    ''' 897,000. chkPPn, materai and hitungTotal all reuse this formula.
    ''' </summary>
    Private Sub txtHdDiskonPc_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtHdDiskonPc.TextChanged
        Dim vDiskonpc = 0.0 ' Diskon Header %
        Dim vTotalDiskDt = 0.0 ' Total Diskon Detail %
        Dim vDiskonrp = 0.0 'Diskon Header Rp
        Dim vTtlPenerimaan = 0.0 ' Total Penerimaan
        Dim vTotalAkhir = 0.0 ' Nilai Netto 
        Dim vBeamaterai = 0.0
        Dim vTotalJumlahDT = 0.0
        Dim vppn = 0.0
        ' These values were written with the "#,##0.00" format and are read back with CDbl, which
        ' parses them using the current culture. lblPPn holds the PPn rate in percent, taken from
        ' the saved header.
        vppn = CDbl(Me.lblPPn.Text)
        vTotalJumlahDT = CDbl(Me.lblTotal.Text)
        vTotalDiskDt = CDbl(Me.txtTotalDiskonDT.Text)
        vDiskonpc = CDbl(Me.txtHdDiskonPc.Text)
        vBeamaterai = CDbl(Me.txtMaterai.Text)

        ' The base for the header discount is the gross line total minus the summed line
        ' discounts. txtTotalDiskonDT is filled by hitungTotal, which must have run first.
        vTtlPenerimaan = vTotalJumlahDT - vTotalDiskDt
        vDiskonrp = vTtlPenerimaan * vDiskonpc / 100
        ' PPn is charged on the amount after the header discount. Materai is added after tax and
        ' is never taxed. With chkPPn off, the PPn box is forced to zero.
        If chkPPn.Checked = False Then
            vTotalAkhir = vTtlPenerimaan - vDiskonrp + vBeamaterai
            txtPPn.Text = "0.00"
        Else
            vTotalAkhir = vTtlPenerimaan - vDiskonrp + ((vTtlPenerimaan - vDiskonrp) * vppn / 100) + vBeamaterai
            txtPPn.Text = Format(((vTtlPenerimaan - vDiskonrp) * vppn / 100), "#,##0.00")
        End If
        Me.txtHdDiskonRp.Text = Format(vDiskonrp, "#,##0.00")
        Me.lblTotalAkhir.Text = Format(vTotalAkhir, "#,##0.00")
    End Sub

    ''' <summary>
    ''' Header-discount-Rp handler, the reverse of the percent handler: the typed Rp amount is the
    ''' input and the percent is derived from it. Example: a 900,000 base with 45,000 entered gives
    ''' 5.00%. The final total is then built with the same PPn and materai rule.
    ''' </summary>
    Private Sub txtHdDiskonRp_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtHdDiskonRp.TextChanged
        Dim vTotalDiskDt = 0.0 ' Total Diskon Detail %
        Dim vDiskonrp = 0.0 'Diskon Header Rp
        Dim vTtlPenerimaan = 0.0 ' Total Penerimaan
        Dim vTotalAkhir = 0.0 ' Nilai Netto 
        Dim vBeamaterai = 0.0
        Dim vTotalJumlahDT = 0.0
        Dim vppn = 0.0
        vppn = CDbl(Me.lblPPn.Text)
        vTotalJumlahDT = CDbl(Me.lblTotal.Text)
        vTotalDiskDt = CDbl(Me.txtTotalDiskonDT.Text)
        vDiskonrp = CDbl(Me.txtHdDiskonRp.Text)

        vTtlPenerimaan = vTotalJumlahDT - vTotalDiskDt
        ' An Rp discount larger than the base is refused. The Rp box is rebuilt from the percent
        ' still in place, and the final total is left untouched.
        If vTtlPenerimaan < vDiskonrp Then
            CommonFunction.MsgBox(Me, "Diskon tidak boleh melebihi jumlah penerimaan !")
            Me.txtHdDiskonRp.Text = Format(vTtlPenerimaan * CDbl(Me.txtHdDiskonPc.Text) / 100, "#,##0.00")
            Exit Sub
        End If
        ' A zero base would divide by zero, so the percent is set to 0 in that case.
        Me.txtHdDiskonPc.Text = Format(If(vTtlPenerimaan = 0, 0.0, vDiskonrp / vTtlPenerimaan * 100), "#,##0.00")
        vBeamaterai = CDbl(Me.txtMaterai.Text)
        If chkPPn.Checked = False Then
            vTotalAkhir = vTtlPenerimaan - vDiskonrp + vBeamaterai
            txtPPn.Text = "0.00"
        Else
            vTotalAkhir = vTtlPenerimaan - vDiskonrp + ((vTtlPenerimaan - vDiskonrp) * vppn / 100) + vBeamaterai
            txtPPn.Text = Format(((vTtlPenerimaan - vDiskonrp) * vppn / 100), "#,##0.00")
        End If
        Me.txtHdDiskonRp.Text = Format(vDiskonrp, "#,##0.00")
        Me.lblTotalAkhir.Text = Format(vTotalAkhir, "#,##0.00")
    End Sub

    ''' <summary>
    ''' A non-empty code loads the item's name, units, price and discount. An empty code resets the
    ''' row inputs to their zero defaults, and the factor to 1.
    ''' </summary>
    Private Sub Penerimaan_AddNewRow_txtKodeItem_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Penerimaan_AddNewRow_txtKodeItem.TextChanged
        If Len(Me.Penerimaan_AddNewRow_txtKodeItem.Text) > 0 Then
            _OpenItem(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
            _OpenFaktor(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
        Else
            Me.Penerimaan_AddNewRow_txtNamaItem.Text = String.Empty
            Me.Penerimaan_AddNewRow_ddlSatuan.Items.Clear()
            Me.Penerimaan_AddNewRow_txtFaktor.Text = "1.00"
            Me.Penerimaan_AddNewRow_txtKuantitas.Text = "0.00"
            Me.Penerimaan_AddNewRow_txtharga.Text = "0.00"
            Me.Penerimaan_AddNewRow_txtDiskonPc.Text = "0.00"
            Me.Penerimaan_AddNewRow_txtDiskonRp.Text = "0.00"
        End If
    End Sub


    ''' <summary>
    ''' Quantity, price and discount percent each recompute the line's discount Rp and amount
    ''' through hitungDiskon.
    ''' </summary>
    Private Sub Penerimaan_AddNewRow_txtDiskonPc_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Penerimaan_AddNewRow_txtDiskonPc.TextChanged
        Call hitungDiskon()
    End Sub

    Private Sub Penerimaan_AddNewRow_txtKuantitas_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Penerimaan_AddNewRow_txtKuantitas.TextChanged
        Call hitungDiskon()
    End Sub

    Private Sub Penerimaan_AddNewRow_txtHarga_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Penerimaan_AddNewRow_txtharga.TextChanged
        Call hitungDiskon()
    End Sub

    ''' <summary>
    ''' A unit change re-prices the line for that unit. _PilihSatuan also looks up the unit factor
    ''' before choosing the price.
    ''' </summary>
    Private Sub Penerimaan_AddNewRow_ddlSatuan_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Penerimaan_AddNewRow_ddlSatuan.SelectedIndexChanged
        _PilihSatuan(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
        _OpenFaktor(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
    End Sub

    ''' <summary>
    ''' Clears the row inputs, including the counter, before hiding the panel. The next add
    ''' therefore starts as an insert.
    ''' </summary>
    Private Sub Penerimaan_btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Penerimaan_btnDone.Click
        clearAddNewRow()
        CommonFunction.ShowPanel(panelPenerimaanAddNewRow, False)
    End Sub

    ''' <summary>
    ''' Runs the page validators and adds or updates the line only when they pass. AddNewPenerimaan
    ''' validates again and saves the header first.
    ''' </summary>
    Private Sub Penerimaan_btnAddNewRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Penerimaan_btnAddNewRow.Click
        Me.Page.Validate()

        If Not Page.IsValid Then
            Return
        End If
        AddNewPenerimaan()
    End Sub

    ''' <summary>
    ''' Handles the grid's row commands. Each editing command asks IsPosting, which reads the stored
    ''' Posting flag instead of the checkbox. When the document is posted, the command reloads it so
    ''' the screen shows the locked state.
    ''' </summary>
    Private Sub gridPenerimaan_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles gridPenerimaan.ItemCommand
        Dim lblDiskonPC As Label
        Dim lblDiskonRp As Label
        Dim lblFaktor As Label
        Dim lblHarga As Label
        Dim lblJumlah As Label
        Dim lblNamaItem As Label
        Dim lblKodeitem As Label
        Dim lblKuantitas As Label
        Dim lblSatuan As Label
        Dim lblExpired As Label
        Dim empID As Guid
        Debug.WriteLine(e.CommandName)
        Select Case e.CommandName
            ' Opens an empty row panel. The cleared counter makes the next save an insert.
            Case "_AddNewRow"
                If IsPosting() Then
                    CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa ditambah lagi.")
                    _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
                    Return
                End If
                CommonFunction.ShowPanel(panelPenerimaanAddNewRow, True)
                clearAddNewRow()
            ' The line's key is copied into the counter textbox because _deletePenerimaan takes
            ' the line to delete from that textbox together with nokembali.
            Case "__delete"
                If IsPosting() Then
                    CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa dihapus.")
                    _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
                    Return
                End If

                lblKodeitem = e.Item.FindControl("_lblKodeItem")
                ' The grid's DataKeys entry for this row is cast to Guid; it identifies the detail
                ' line uniquely within the header.
                Me.Penerimaan_AddNewRow_txtCounter.Text = CType(Me.gridPenerimaan.DataKeys(CInt(e.Item.ItemIndex)), System.Guid).ToString()
                If Not lblKodeitem Is Nothing Then
                    _deletePenerimaan(lblKodeitem.Text)
                End If
            ' Copies the row's displayed values into the add-row panel. The counter is set here,
            ' so the next AddNewPenerimaan finds the existing line and updates it instead of
            ' inserting. The item code is locked so the edit cannot switch items.
            Case "Edit"
                If IsPosting() Then
                    CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa diubah.")
                    _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
                    Return
                End If
                Bonus = False
                CommonFunction.ShowPanel(panelPenerimaanAddNewRow, True)
                lblKodeitem = e.Item.FindControl("_lblKodeItem")
                lblNamaItem = e.Item.FindControl("_lblNamaItem")
                lblKuantitas = e.Item.FindControl("_lblKuantitas")
                lblSatuan = e.Item.FindControl("_lblSatuan")
                lblFaktor = e.Item.FindControl("_lblFaktor")
                lblHarga = e.Item.FindControl("_lblHarga")
                lblDiskonPC = e.Item.FindControl("_lblDiskonPc")
                lblDiskonRp = e.Item.FindControl("_lblDiskonRp")
                lblJumlah = e.Item.FindControl("_lblSubTotal")
                lblExpired = e.Item.FindControl("_lblExpired")
                Me.Penerimaan_AddNewRow_txtCounter.Text = CType(Me.gridPenerimaan.DataKeys(CInt(e.Item.ItemIndex)), System.Guid).ToString()
                Me.Penerimaan_AddNewRow_txtKodeItem.Text = Trim(lblKodeitem.Text)
                ' The unit list must be filled for this item before SelectListItem can select the
                ' row's unit further down.
                loadSatuanItem(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
                Me.Penerimaan_AddNewRow_txtKodeItem.Enabled = False
                Me.Penerimaan_AddNewRow_txtNamaItem.Text = Trim(lblNamaItem.Text)
                Me.Penerimaan_AddNewRow_txtKuantitas.Text = Trim(lblKuantitas.Text)
                Me.Penerimaan_AddNewRow_txtFaktor.Text = Trim(lblFaktor.Text)
                Me.Penerimaan_AddNewRow_txtharga.Text = Trim(lblHarga.Text)
                Me.Penerimaan_AddNewRow_txtDiskonPc.Text = Trim(lblDiskonPC.Text)
                Me.Penerimaan_AddNewRow_txtDiskonRp.Text = Trim(lblDiskonRp.Text)
                Me.Penerimaan_AddNewRow_txtJumlah.Text = Trim(lblJumlah.Text)
                Me.Penerimaan_AddNewRow_txtExpired.Text = Trim(lblExpired.Text)
                CommonFunction.SelectListItem(Me.Penerimaan_AddNewRow_ddlSatuan, Trim(lblSatuan.Text))
        End Select
    End Sub


    ''' <summary>
    ''' Attaches a browser confirmation to each data row's delete button. A false result from the
    ''' dialog cancels the postback, so no delete command reaches the server.
    ''' </summary>
    Private Sub gridPenerimaan_ItemCreated(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridPenerimaan.ItemCreated
        Select Case e.Item.ItemType
            Case ListItemType.Item, ListItemType.AlternatingItem
                Dim deleteButton As ImageButton
                deleteButton = e.Item.FindControl("__ibtnDelete")
                If Not deleteButton Is Nothing Then
                    deleteButton.Attributes.Add("OnClick", "javascript:return dlgDeleteRecordInGrid();")
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Toggling PPn recomputes the final total through the percent path. The header discount
    ''' percent is kept and the Rp amount is rederived.
    ''' </summary>
    Private Sub chkPPn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPPn.CheckedChanged
        txtHdDiskonPc_TextChanged(sender, e)
    End Sub

    ''' <summary>
    ''' _UpdateKeterangan, as shown, has an empty body.
    ''' </summary>
    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        _UpdateKeterangan()
    End Sub

    ''' <summary>
    ''' A posted document cannot receive copied lines. Otherwise the header panel is swapped for the
    ''' copy panel, which is filled with candidate lines for the supplier code in txtKodeSupplier.
    ''' </summary>
    Private Sub btnSalinFaktur_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSalinFaktur.Click
        If IsPosting() Then
            CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa ditambah.")
            _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
            Return
        End If
        CommonFunction.ShowPanel(panelHeader, False)
        CommonFunction.ShowPanel(panelSalinFaktur, True)
        UpdateViewGridSalinFaktur()
    End Sub

    ''' <summary>
    ''' If SalinFaktur throws on a bad selection, the panel switch below is skipped and the copy
    ''' panel stays open.
    ''' </summary>
    Private Sub btnSaveFaktur_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveFaktur.Click
        SalinFaktur()
        CommonFunction.ShowPanel(panelHeader, True)
        CommonFunction.ShowPanel(panelSalinFaktur, False)
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        CommonFunction.ShowPanel(panelHeader, True)
        CommonFunction.ShowPanel(panelSalinFaktur, False)
    End Sub

    ''' <summary>
    ''' Adds a client-side row-highlight script to each data row's checkbox. The checkbox is assumed
    ''' to be present in every Item and AlternatingItem row.
    ''' </summary>
    Private Sub gridSalinFaktur_ItemCreated(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridSalinFaktur.ItemCreated
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            Dim cb As CheckBox = e.Item.FindControl("_chkPesan")
            cb.Attributes.Add("OnClick", "javascript:colorRow(this);")
        End If
    End Sub

    ''' <summary>
    ''' Void and Print stay hidden. Save and Approve follow the user's edit right for this module,
    ''' and Delete follows the delete right.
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
    ''' Dispatches toolbar commands. Approve, Delete and Save re-check the stored Posting flag
    ''' first. New, Next and Previous close the row panel before changing document.
    ''' </summary>
    Private Sub mdlToolbar_commandBarClick(ByVal sender As Object, ByVal e As CSSToolbarItem) Handles CSSToolbar.CSSToolbarItemClick
        Select Case e
            ' Approve saves the header with Posting set to True. _save then runs _posting and
            ' reloads the document. A document that is already posted only gets its controls
            ' locked.
            Case CSSToolbarItem.tidApprove
                If IsPosting() Then
                    CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa diposting lagi.")
                    _initToolbarAfterPosting()
                    Exit Select
                End If
                _post = True
                _save(_post)

            ' Deletes all detail lines, then the header, unless the document is posted.
            Case CSSToolbarItem.tidDelete
                If IsPosting() Then
                    CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa dihapus.")
                    _initToolbarAfterPosting()
                    Exit Select
                End If
                _deleteNoPenerimaan()

            Case CSSToolbarItem.tidNew
                CommonFunction.ShowPanel(panelPenerimaanAddNewRow, False)
                prepareScreen()

            ' Next and Previous move relative to the number currently in txtNoPengembalian. At
            ' either end of the list _Open leaves the screen unchanged.
            Case CSSToolbarItem.tidNext
                CommonFunction.ShowPanel(panelPenerimaanAddNewRow, False)
                clearAddNewRow()
                _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.NextRecord)

            Case CSSToolbarItem.tidPrevious
                CommonFunction.ShowPanel(panelPenerimaanAddNewRow, False)
                clearAddNewRow()
                _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.PreviousRecord)

            ' A plain save leaves Posting False, because _save is called without arguments.
            Case CSSToolbarItem.tidSave
                If IsPosting() Then
                    CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa disimpan lagi.")
                    _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
                    Exit Select
                End If
                _save()

        End Select
    End Sub

#End Region

#Region " CUSTOM CLASS & FUNCTIONS "

    Private Function ReadQueryString() As Boolean
    End Function

    ''' <summary>
    ''' Resets the screen to a blank, unsaved document. The default gudang and lokasi come from two
    ''' setting parameters. The line grid and totals are rebuilt for the empty number, and every
    ''' edit control is re-enabled.
    ''' </summary>
    Private Sub prepareScreen()
        Me.txtNoPengembalian.Text = String.Empty
        ' The dd-MM-yyyy display format is the same pattern _save uses to parse txtTanggal.
        Me.txtTanggal.Text = Format(Now(), "dd-MM-yyyy")
        Me.txtGudang.Text = DRAVANIX.Common.Methods.GetSettingParameter("gdksy", DRAVANIX.Common.HisConfiguration.AppId)
        _OpenGudang()
        Me.ddlLokasi.Items.Clear()
        CommonFunction.SetDropDownLisToLokasi(Me.ddlLokasi, Trim(Me.txtGudang.Text), False)
        ' The default lokasi can only be selected after the list for the gudang has been built on
        ' the line above.
        CommonFunction.SelectListItem(Me.ddlLokasi, DRAVANIX.Common.Methods.GetSettingParameter("lkksy", DRAVANIX.Common.HisConfiguration.AppId))
        Me.chkPosting.Checked = False
        Me.chkPPn.Checked = False
        Me.lblInformasiSupplier.Text = "Informasi supplier : undefined"
        Me.txtKodeSupplier.Text = String.Empty
        Me.lblNamaSupplier.Text = String.Empty
        Me.lblAlamat.Text = String.Empty
        Me.lblKota.Text = String.Empty
        Me.lblTelepon.Text = String.Empty
        Me.lblFax.Text = String.Empty
        Me.lblKodePos.Text = String.Empty
        Me.lblContact.Text = String.Empty
        Me.lblTotal.Text = "0.00"
        Me.txtHdDiskonPc.Text = "0.00"
        Me.txtHdDiskonRp.Text = "0.00"
        Me.txtMaterai.Text = "0.00"
        Me.lblPPn.Text = "0.00"
        Me.txtPPn.Text = "0.00"
        Me.lblTotalAkhir.Text = "0.00"
        Me.txtcatatan.Text = String.Empty
        initField()
        clearAddNewRow()
        UpdateViewGridPenerimaan()
        setToolbarVisibleButton()
        btnSalinFaktur.Enabled = True
        ' Columns 0 and 1 carry the row edit and delete controls. They are shown for editable
        ' documents and hidden for posted ones.
        gridPenerimaan.Columns(0).Visible = True ' checkbox
        gridPenerimaan.Columns(1).Visible = True ' link button
        CommonFunction.ShowPanel(pnlposting, False)

    End Sub

    ''' <summary>
    ''' Empties every add-row input, including the counter, so the next AddNewPenerimaan inserts a
    ''' new line. The add button follows the posted checkbox.
    ''' </summary>
    Private Sub clearAddNewRow()
        Penerimaan_AddNewRow_txtCounter.Text = String.Empty
        Penerimaan_AddNewRow_txtKodeItem.Text = String.Empty
        Penerimaan_AddNewRow_txtKodeItem.Enabled = True
        Penerimaan_AddNewRow_txtNamaItem.Text = String.Empty
        Penerimaan_AddNewRow_txtKuantitas.Text = "0.00"
        Penerimaan_AddNewRow_ddlSatuan.Items.Clear()
        Penerimaan_AddNewRow_txtFaktor.Text = "1.00"
        Penerimaan_AddNewRow_txtharga.Enabled = True
        Penerimaan_AddNewRow_txtharga.Text = "0.00"
        Penerimaan_AddNewRow_txtDiskonPc.Text = "0.00"
        Penerimaan_AddNewRow_txtDiskonRp.Text = "0.00"
        Penerimaan_AddNewRow_txtJumlah.Text = "0.00"
        Penerimaan_AddNewRow_txtExpired.Text = String.Empty
        If chkPosting.Checked = True Then
            Penerimaan_btnAddNewRow.Enabled = False
        Else
            Penerimaan_btnAddNewRow.Enabled = True
        End If
    End Sub

    Private Sub initField()
    End Sub

    Private Sub hitungTotal()
        Dim viTotal = 0.0
        Dim viDiskon = 0.0
        Dim vJmlDiskon = 0.0
        Dim viTotalPenerimaan = 0.0
        Dim viBeamaterai = 0.0
        Dim viNilaiNetto = 0.0
        Dim vppn = 0.0

        Dim uc As New KonsinyasiBackDt
        With uc
            .nokembali = Trim(Me.txtNoPengembalian.Text)
            Dim dt As DataTable = .SelectBynokembali(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
            Dim dr() As DataRow = dt.Select
            If dr.Length > 0 Then
                Dim i As Integer
                Dim vqty As Double = 0.0
                Dim vharga As Double = 0.0
                Dim vTotalDiskon As Double = 0.0
                Me.lblTotal.Text = String.Empty
                For i = 1 To dr.Length
                    vqty = dr(i - 1)("qtyback")
                    vharga = dr(i - 1)("harga")
                    vTotalDiskon = dr(i - 1)("diskonrp")
                    viTotal += vqty * vharga 'subtotal
                    vJmlDiskon += vTotalDiskon
                Next
            End If
        End With
        uc.Dispose()
        uc = Nothing
        Me.lblTotal.Text = Format(viTotal, "#,##0.00")

        ' From here viTotal is the total net of line discounts. viTotalPenerimaan below holds the
        ' header discount amount derived from txtHdDiskonPc.
        viTotal -= vJmlDiskon
        vppn = CDbl(Me.lblPPn.Text)
        viDiskon = CDbl(Me.txtHdDiskonPc.Text)
        viBeamaterai = CDbl(Me.txtMaterai.Text)

        viTotalPenerimaan = viTotal * viDiskon / 100
        If chkPPn.Checked = False Then
            viNilaiNetto = viTotal - viTotalPenerimaan + viBeamaterai
            txtPPn.Text = "0.00"
        Else
            viNilaiNetto = viTotal - viTotalPenerimaan + ((viTotal - viTotalPenerimaan) * vppn / 100) + viBeamaterai
            txtPPn.Text = Format(((viTotal - viTotalPenerimaan) * vppn / 100), "#,##0.00")
        End If

        ' The header-discount handlers read this value as the line-discount total. Any change to
        ' the lines must pass through here before those handlers give correct results.
        Me.txtTotalDiskonDT.Text = Format(vJmlDiskon, "#,##0.00")
        Me.lblTotalAkhir.Text = Format(viNilaiNetto, "#,##0.00")
    End Sub

    ''' <summary>
    ''' Derives the line's discount Rp and amount from price, quantity and percent. The Rp field is
    ''' always overwritten here. Example: 10 × 5,000 at 2% gives a 1,000 discount and 49,000 as the
    ''' amount.
    ''' </summary>
    Private Sub hitungDiskon()
        Dim vDiskonPc = 0.0
        Dim vDiskonRp = 0.0
        Dim vHarga As Double = 0.0
        Dim vKuantitas As Double = 0.0
        Dim vJmlAkhir = 0.0

        vHarga = CDbl(Me.Penerimaan_AddNewRow_txtharga.Text)
        vKuantitas = CDbl(Me.Penerimaan_AddNewRow_txtKuantitas.Text)
        vDiskonPc = CDbl(Me.Penerimaan_AddNewRow_txtDiskonPc.Text)

        vDiskonRp = vHarga * vKuantitas * vDiskonPc / 100
        vJmlAkhir = (vHarga * vKuantitas) - vDiskonRp

        Me.Penerimaan_AddNewRow_txtDiskonRp.Text = Format(vDiskonRp, "#,##0.00")
        Me.Penerimaan_AddNewRow_txtJumlah.Text = Format(vJmlAkhir, "#,##0.00")
    End Sub

    ''' <summary>
    ''' Reads the Posting flag of the stored header for the number in txtNoPengembalian. A number
    ''' with no stored header, including an empty one, returns False, so an unsaved document is
    ''' treated as editable.
    ''' </summary>
    Private Function IsPosting() As Boolean
        Dim uc As New KonsinyasiBackHd
        Dim posted As Boolean
        With uc
            .nokembali = Me.txtNoPengembalian.Text.Trim
            If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                posted = CBool(.Posting.Value)
            Else
                posted = False
            End If
        End With
        uc.Dispose()
        uc = Nothing
        Return posted
    End Function

    ''' <summary>
    ''' Applies the same locked state _Open applies to posted documents: copy and add are disabled,
    ''' row edit and delete columns hidden, the posted panel shown, and Approve, Save and Delete
    ''' hidden.
    ''' </summary>
    Private Sub _initToolbarAfterPosting()
        btnSalinFaktur.Enabled = False
        Penerimaan_btnAddNewRow.Enabled = False
        gridPenerimaan.Columns(0).Visible = False
        gridPenerimaan.Columns(1).Visible = False
        CommonFunction.ShowPanel(pnlposting, True)
        With Me.CSSToolbar
            .VisibleButton(CSSToolbarItem.tidApprove) = False
            .VisibleButton(CSSToolbarItem.tidSave) = False
            .VisibleButton(CSSToolbarItem.tidDelete) = False
        End With
    End Sub

#End Region

#Region " DB ACCESS Method(s) "

    ''' <summary>
    ''' Loads a header into the screen. recStatus chooses the current record or the one before or
    ''' after the given number. Max, when not blank, replaces the textbox as the starting number;
    ''' _save uses it to open a newly generated number. Every path that reaches the end rebinds the
    ''' page and reloads the line grid and totals.
    ''' </summary>
    Private Sub _Open(ByVal recStatus As DRAVANIXRecStatus, Optional ByVal Max As String = "")
        Dim uc As New KonsinyasiBackHd
        With uc
            'kalo ada text yang ditulis manual di search box (no penerimaan)
            If Len(Trim(Max)) = 0 Then
                .nokembali = Me.txtNoPengembalian.Text
            Else
                .nokembali = Trim(Max)
            End If

            If .SelectOne(recStatus).Rows.Count > 0 Then
                initField()
                Me.txtNoPengembalian.Text = .nokembali.Value
                Me.txtTanggal.Text = Format(.tgKembali.Value.Date, "dd-MM-yyyy")
                Me.txtGudang.Text = .Kdgudang.Value.Trim
                ' Calling the gudang handler directly refreshes the gudang name and rebuilds
                ' ddlLokasi, so the stored lokasi below can be selected from the new list.
                Me.txtGudang_TextChanged(Nothing, Nothing)
                CommonFunction.SelectListItem(Me.ddlLokasi, .Kdlokasi.Value.Trim)
                Me.txtKodeSupplier.Text = .Kdsupplier.Value.Trim
                ' _openSupplier sets chkPPn from the supplier. The line after it then overwrites
                ' chkPPn with the header's own value, so the stored header wins; keep that order.
                Me._openSupplier(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
                Me.chkPPn.Checked = .Ppn.Value
                ' The PPn rate saved with the header drives every later total calculation for this
                ' document.
                Me.lblPPn.Text = .Fppn.Value.ToString
                Me.chkPosting.Checked = .Posting.Value
                Me.txtcatatan.Text = Trim(.Catatan.Value)
                GetConsignmentReturnPONumber()
                If chkPosting.Checked = True Then
                    btnSalinFaktur.Enabled = False
                    Penerimaan_btnAddNewRow.Enabled = False
                    gridPenerimaan.Columns(0).Visible = False
                    gridPenerimaan.Columns(1).Visible = False
                    CommonFunction.ShowPanel(pnlposting, True)
                    With Me.CSSToolbar
                        .VisibleButton(CSSToolbarItem.tidApprove) = False
                        .VisibleButton(CSSToolbarItem.tidSave) = False
                        .VisibleButton(CSSToolbarItem.tidDelete) = False
                    End With
                Else
                    btnSalinFaktur.Enabled = True
                    Penerimaan_btnAddNewRow.Enabled = True
                    gridPenerimaan.Columns(0).Visible = True
                    gridPenerimaan.Columns(1).Visible = True
                    CommonFunction.ShowPanel(pnlposting, False)
                    setToolbarVisibleButton()
                End If
            Else
                ' Next or Previous found nothing, meaning the end of the list was reached. The
                ' screen stays as it was, and the grid reload at the end is skipped as well.
                If recStatus <> DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord Then
                    uc.Dispose()
                    Exit Sub
                End If
                ' No header exists for the typed number, so the screen falls back to the same
                ' blank state prepareScreen produces.
                Me.txtTanggal.Text = Format(Now(), "dd-MM-yyyy")
                Me.txtNoPengembalian.Text = String.Empty
                Me.txtGudang.Text = DRAVANIX.Common.Methods.GetSettingParameter("gdksy", DRAVANIX.Common.HisConfiguration.AppId)
                _OpenGudang()
                Me.ddlLokasi.Items.Clear()
                CommonFunction.SetDropDownLisToLokasi(Me.ddlLokasi, Trim(Me.txtGudang.Text), False)
                CommonFunction.SelectListItem(Me.ddlLokasi, DRAVANIX.Common.Methods.GetSettingParameter("lkksy", DRAVANIX.Common.HisConfiguration.AppId))
                chkPosting.Checked = False
                chkPPn.Checked = False
                Me.lblInformasiSupplier.Text = "Informasi supplier : undefined"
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
                Me.txtcatatan.Text = String.Empty
                initField()
                clearAddNewRow()
                UpdateViewGridPenerimaan()
                setToolbarVisibleButton()
                btnSalinFaktur.Enabled = True
                gridPenerimaan.Columns(0).Visible = True ' checkbox
                gridPenerimaan.Columns(1).Visible = True ' link button
                CommonFunction.ShowPanel(pnlposting, False)
            End If
        End With
        uc.Dispose()
        uc = Nothing
        Me.Page.DataBind()
        UpdateViewGridPenerimaan()
    End Sub

    ''' <summary>
    ''' Does nothing when no number is entered. The detail lines are deleted before the header. The
    ''' screen is reset only when the header delete reports success.
    ''' </summary>
    Private Sub _deleteNoPenerimaan()
        If Len(Me.txtNoPengembalian.Text.Trim) = 0 Then Exit Sub
        _deleteAllPenerimaan()
        Dim uc As New KonsinyasiBackHd
        With uc
            .nokembali = Trim(Me.txtNoPengembalian.Text)
            If .Delete Then
                prepareScreen()
            End If
        End With
        uc.Dispose()
        uc = Nothing
    End Sub

    ''' <summary>
    ''' Writes the header from the screen, inserting or updating depending on whether the number
    ''' already exists. A blank number gets a new id from GetNewID for the current date. That new id
    ''' is passed to _Open at the end so the saved document is reloaded. When the number was already
    ''' set, oNoPengembalian stays empty and _Open uses the textbox.
    ''' </summary>
    Private Sub _save(Optional ByVal fposting As Boolean = False, _
                    Optional ByVal opvalidasi As Boolean = False, _
                    Optional ByVal opbayar As Boolean = False)

        Me.Page.Validate()
        If Not Page.IsValid Then
            Return
        End If
        Dim oNoPengembalian As String = ""
        Dim iNoUrut As Integer = 1
        Dim uc As New KonsinyasiBackHd
        Dim ue As Boolean = False
        With uc
            .nokembali = Me.txtNoPengembalian.Text
            ' Existence is decided from the number in the textbox before any new id is generated.
            ' A blank number finds no row and leads to Insert.
            ue = .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0
            If Len(Trim(Me.txtNoPengembalian.Text)) = 0 Then
                oNoPengembalian = .GetNewID(Date.Now).Value
                .nokembali = Trim(oNoPengembalian)
            Else
                .nokembali = Trim(Me.txtNoPengembalian.Text)
            End If
            .tgKembali = CommonFunction.CDate(Me.txtTanggal.Text, "dd-MM-yyyy")
            .Kdgudang = Trim(Me.txtGudang.Text)
            ' Needs a selected lokasi. With an empty ddlLokasi, SelectedItem is Nothing and this
            ' line throws.
            .Kdlokasi = Me.ddlLokasi.SelectedItem.Value
            .Kdsupplier = Trim(Me.txtKodeSupplier.Text)
            .Ppn = Me.chkPPn.Checked
            ' The PPn rate comes from the configuration at save time, not from lblPPn. Saving an
            ' older document stores the current configured rate.
            .Fppn = DRAVANIX.Common.HisConfiguration.SetVar_PPn
            ' Posting is stored on the header before _posting runs. Approve therefore locks the
            ' document even if the posting step itself fails.
            .Posting = fposting
            .Updater = LoggedOnUserID
            .Lupdate1 = Date.Now
            .Bayar = opbayar
            .Catatan = Trim(Me.txtcatatan.Text)

            If ue Then
                .Update()
            Else
                .Insert()
            End If
        End With
        uc.Dispose()
        uc = Nothing
        ' Posting runs only for Approve, after the header write and before the reload.
        If fposting Then
            _posting()
        End If
        _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord, oNoPengembalian)
    End Sub

    ''' <summary>
    ''' Hands the number in txtNoPengembalian to History.DoPosting under the pengembaliankonsinyasi
    ''' transaction type. It then refreshes the linked reference number, which posting may have
    ''' changed.
    ''' </summary>
    Private Sub _posting()
        Dim oHistory As New History
        oHistory.DoPosting(transType.pengembaliankonsinyasi, txtNoPengembalian.Text)
        GetConsignmentReturnPONumber()
    End Sub

    ''' <summary>
    ''' Looks up the HdPesanKonsinyasi record whose ReferenceNo equals this document's number and
    ''' shows its Nopesan. The reference box and its label are hidden when there is no match or
    ''' Nopesan is empty.
    ''' </summary>
    Private Sub GetConsignmentReturnPONumber()

        Dim oPesanKonsinyasi As New HdPesanKonsinyasi

        oPesanKonsinyasi.ReferenceNo = txtNoPengembalian.Text
        If oPesanKonsinyasi.GetPesanKonsinyasiPerNoRetur.Rows.Count > 0 Then
            txtReferenceNo.Text = oPesanKonsinyasi.Nopesan.ToString
            txtReferenceNo.Visible = Not String.IsNullOrEmpty(txtReferenceNo.Text)
            lblReferenceNo.Visible = txtReferenceNo.Visible
        Else
            txtReferenceNo.Text = String.Empty
            txtReferenceNo.Visible = False
            lblReferenceNo.Visible = False
        End If
        oPesanKonsinyasi.Dispose()

    End Sub

    Private Sub _UpdateKeterangan()

    End Sub

    ''' <summary>
    ''' Saves the add-row panel as a detail line. The header is saved first so the line has a
    ''' document number to belong to. An existing line with the counter is updated; otherwise a new
    ''' line is inserted. The grid and row inputs refresh only when the write succeeds.
    ''' </summary>
    Private Sub AddNewPenerimaan(Optional ByVal fpostingdt As Boolean = False, Optional ByVal opnobatch As String = "", Optional ByVal facc As Double = 1)
        Me.Page.Validate()
        If Not Page.IsValid Then
            Return
        End If

        ' For a new document this generates the number and, through _Open, writes it into
        ' txtNoPengembalian, which the code below reads. _Open leaves the row inputs untouched.
        _save(False)

        Dim uc As New KonsinyasiBackDt
        Dim ret As Boolean = False
        Dim ue As Boolean = False

        With uc
            ' A blank counter always means insert. A filled counter means update only if that line
            ' still exists under this number.
            If Len(Trim(Me.Penerimaan_AddNewRow_txtCounter.Text)) = 0 Then
                ue = False
            Else
                .nokembali = Trim(Me.txtNoPengembalian.Text)
                .Counter = New System.Data.SqlTypes.SqlGuid(Trim(Me.Penerimaan_AddNewRow_txtCounter.Text))
                ue = .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0
            End If
            .nokembali = Trim(Me.txtNoPengembalian.Text)
            If Len(Me.Penerimaan_AddNewRow_txtCounter.Text.ToString.Trim) > 0 Then
                .Counter = New System.Data.SqlTypes.SqlGuid(Trim(Me.Penerimaan_AddNewRow_txtCounter.Text))
            End If
            .Kdbarang = Trim(Me.Penerimaan_AddNewRow_txtKodeItem.Text)
            .Satuan = Trim(Me.Penerimaan_AddNewRow_ddlSatuan.SelectedItem.Value)
            .Faktor = CDbl(Trim(Me.Penerimaan_AddNewRow_txtFaktor.Text))
            .Harga = CDec(Trim(Me.Penerimaan_AddNewRow_txtharga.Text))
            .QtyBack = CDbl(Trim(Me.Penerimaan_AddNewRow_txtKuantitas.Text))
            .Diskonpc = CDbl(Trim(Me.Penerimaan_AddNewRow_txtDiskonPc.Text))
            .Diskonrp = CDbl(Trim(Me.Penerimaan_AddNewRow_txtDiskonRp.Text))
            If Len(Trim(Me.Penerimaan_AddNewRow_txtExpired.Text)) > 0 Then
                ' The date typed as dd-MM-yyyy is stored through DStr. UpdateViewGridPenerimaan
                ' reads it back with the yyyyMMdd pattern. A blank entry is stored as an empty
                ' string.
                .Expired = CommonFunction.DStr(CommonFunction.CDate(Trim(Me.Penerimaan_AddNewRow_txtExpired.Text), "dd-MM-yyyy"))
            Else
                .Expired = String.Empty
            End If

            If ue Then
                .Counter = New System.Data.SqlTypes.SqlGuid(Penerimaan_AddNewRow_txtCounter.Text)
                ret = .Update()
            Else
                ret = .Insert()
            End If

            ' On failure the grid and the row inputs stay as they are, so the user can retry.
            If ret Then
                UpdateViewGridPenerimaan()
                clearAddNewRow()
            End If

        End With
        uc.Dispose()
        uc = Nothing

    End Sub

    ''' <summary>
    ''' Reloads the document's detail lines from the database. Two display-only columns are added,
    ''' the table is bound to gridPenerimaan and the view is cached in Session for sorting.
    ''' hitungTotal then recomputes the header totals with its own query.
    ''' </summary>
    Private Sub UpdateViewGridPenerimaan()

        Dim uc As New KonsinyasiBackDt
        Dim dt As DataTable
        With uc
            .nokembali = Trim(Me.txtNoPengembalian.Text)
            dt = .SelectBynokembali(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
        End With
        uc.Dispose()
        uc = Nothing

        Dim vjumlah = 0.0
        Dim vDiskon = 0.0

        Dim vsubTotal = 0.0
        ' Both columns exist only in this in-memory table and are never written back.
        dt.Columns.Add("subtotal", GetType(Decimal))
        dt.Columns.Add("expiredGrid", GetType(String))
        Dim dr() As DataRow = dt.Select
        If dr.Length > 0 Then
            Dim i As Integer
            Dim vqty As Double = 0.0
            Dim vharga As Double = 0.0
            Dim vTotalDiskon As Double = 0.0
            For i = 1 To dr.Length
                vqty = dr(i - 1)("qtyback")
                vharga = dr(i - 1)("harga")
                vTotalDiskon = dr(i - 1)("diskonrp")
                ' The grid subtotal is gross qty × harga, before the line's diskonrp.
                vsubTotal = vqty * vharga 'subtotal
                vDiskon = vTotalDiskon
                ' DataTable column lookup falls back to a case-insensitive match, so "subTotal"
                ' resolves to the "subtotal" column added above.
                dr(i - 1)("subTotal") = vsubTotal
                ' Stored expiry strings in yyyyMMdd form are shown as dd-MM-yyyy. An empty value
                ' stays empty.
                If Len(Trim(dr(i - 1)("expired"))) > 0 Then
                    dr(i - 1)("expiredGrid") = Format(CommonFunction.CDate(dr(i - 1)("expired"), "yyyyMMdd"), "dd-MM-yyyy")
                Else
                    dr(i - 1)("expiredGrid") = String.Empty
                End If
            Next
        End If

        gridPenerimaan.DataSource = dt.DefaultView
        gridPenerimaan.DataBind()
        ' BindDataGrid re-sorts this cached view without querying the database again, so it must
        ' be refreshed whenever the lines change.
        Session("DictatedDV") = dt.DefaultView

        hitungTotal()
    End Sub

    ''' <summary>
    ''' Deletes the line identified by nokembali plus the Guid that the grid's delete command placed
    ''' in the counter textbox. The row panel and grid are then refreshed.
    ''' </summary>
    Private Sub _deletePenerimaan(ByVal ItemID As String)
        Dim oitem As New KonsinyasiBackDt
        With oitem
            .nokembali = Me.txtNoPengembalian.Text
            .Counter = New System.Data.SqlTypes.SqlGuid(Penerimaan_AddNewRow_txtCounter.Text)
            .Delete()
        End With
        oitem.Dispose()
        oitem = Nothing
        clearAddNewRow()
        UpdateViewGridPenerimaan()
    End Sub

    ''' <summary>
    ''' Removes every detail line under the current number. _deleteNoPenerimaan calls it before
    ''' deleting the header.
    ''' </summary>
    Private Sub _deleteAllPenerimaan()
        Dim oitem As New KonsinyasiBackDt
        With oitem
            .nokembali = Trim(Me.txtNoPengembalian.Text)
            .DeleteBynokembali()
        End With
        oitem.Dispose()
        oitem = Nothing
    End Sub

    ''' <summary>
    ''' Shows the gudang name for the code in txtGudang, or an empty label when the code is unknown.
    ''' </summary>
    Private Sub _OpenGudang()
        Dim uc As New gudang
        With uc
            .KdGudang = Trim(Me.txtGudang.Text)
            If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                Me.lblNamaGudang.Text = Trim(.NmGudang.Value)
            Else
                Me.lblNamaGudang.Text = String.Empty
            End If
        End With
        uc.Dispose()
        uc = Nothing
    End Sub

    ''' <summary>
    ''' Fills the supplier labels and sets chkPPn from the supplier's Ppn flag. An unknown code
    ''' clears the labels and unchecks PPn. The lookup always uses the current-record status.
    ''' </summary>
    Private Sub _openSupplier(ByVal recStatus As DRAVANIXRecStatus)
        Dim uo As New supplier
        With uo
            .KdSupplier = Me.txtKodeSupplier.Text
            If uo.SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                Me.chkPPn.Checked = .Ppn.Value
                Me.lblNamaSupplier.Text = .NamaSupplier.Value.Trim
                Me.lblInformasiSupplier.Text = "Informasi supplier : " & .NamaSupplier.Value.Trim
                Me.lblAlamat.Text = .Alamat.Value.Trim
                Me.lblKota.Text = .Kota.Value.Trim
                Me.lblTelepon.Text = .Telepon.Value.Trim
                Me.lblFax.Text = .Faximili.Value.Trim
                Me.lblKodePos.Text = .Kodepos.Value.Trim
                Me.lblContact.Text = .Cperson.Value.Trim
            Else
                Me.chkPPn.Checked = False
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
        uo.Dispose()
        uo = Nothing
    End Sub

    ''' <summary>
    ''' Rebuilds the unit list for the item code only when the item exists. For an unknown code the
    ''' old list stays as it was.
    ''' </summary>
    Private Sub loadSatuanItem(ByVal recStatus As DRAVANIXRecStatus)
        Dim uitem As New inventoryItem
        With uitem
            .KdBarang = Me.Penerimaan_AddNewRow_txtKodeItem.Text
            If .SelectOne(recStatus).Rows.Count > 0 Then
                If Me.Penerimaan_AddNewRow_ddlSatuan.Items.Count > 0 Then
                    Me.Penerimaan_AddNewRow_ddlSatuan.Items.Clear()
                End If
                CommonFunction.SetDropDownLisToSatuan(Me.Penerimaan_AddNewRow_ddlSatuan, Trim(Me.Penerimaan_AddNewRow_txtKodeItem.Text), False)
            End If
        End With
        uitem.Dispose()
        uitem = Nothing
    End Sub

    ''' <summary>
    ''' Loads the item for the row panel. The unit list is filled and the item's Satuanbs unit is
    ''' selected. The unit factor is looked up, then the price is set from the selected unit.
    ''' Quantity is set to 1 and the discount percent comes from the item. An empty code resets the
    ''' row inputs.
    ''' </summary>
    Private Sub _OpenItem(ByVal recStatus As DRAVANIXRecStatus)
        If Len(Me.Penerimaan_AddNewRow_txtKodeItem.Text.Trim) = 0 Then
            Me.Penerimaan_AddNewRow_txtNamaItem.Text = String.Empty
            Me.Penerimaan_AddNewRow_ddlSatuan.Items.Clear()
            Me.Penerimaan_AddNewRow_txtKuantitas.Text = "0.00"
            Me.Penerimaan_AddNewRow_txtharga.Text = "0.00"
            Me.Penerimaan_AddNewRow_txtDiskonPc.Text = "0.00"
            Me.Penerimaan_AddNewRow_txtDiskonRp.Text = "0.00"
            Me.Penerimaan_AddNewRow_txtJumlah.Text = "0.00"
            Exit Sub
        End If
        Dim uc As New inventoryItem
        With uc
            .KdBarang = Me.Penerimaan_AddNewRow_txtKodeItem.Text
            If .SelectOne(recStatus).Rows.Count > 0 Then
                ' Next and Previous lookups may land on another item, so its code is written back
                ' into the textbox.
                If Not recStatus = DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord Then
                    Me.Penerimaan_AddNewRow_txtKodeItem.Text = .KdBarang.Value
                End If
                Me.Penerimaan_AddNewRow_txtNamaItem.Text = .Nmdesc1.Value.Trim
                If Me.Penerimaan_AddNewRow_ddlSatuan.Items.Count > 0 Then
                    Me.Penerimaan_AddNewRow_ddlSatuan.Items.Clear()
                End If
                CommonFunction.SetDropDownLisToSatuan(Me.Penerimaan_AddNewRow_ddlSatuan, Trim(Me.Penerimaan_AddNewRow_txtKodeItem.Text), False)
                CommonFunction.SelectListItem(Me.Penerimaan_AddNewRow_ddlSatuan, Trim(.Satuanbs.Value))

                ' The factor has to be loaded before pricing, because a unit other than Satuankc
                ' or Satuanbs is priced as Hargadsr × factor.
                _OpenFaktor(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)

                Dim vSatuan As String = Me.Penerimaan_AddNewRow_ddlSatuan.SelectedItem.Value.Trim

                ' The Satuankc unit uses Hargadsr and the Satuanbs unit uses Hargadsrb. Any other
                ' unit uses Hargadsr times the unit factor; for example 2,500 × 10 gives 25,000.
                ' If Satuankc and Satuanbs are the same unit, the first case wins.
                Select Case vSatuan
                    Case .Satuankc.Value.Trim
                        Me.Penerimaan_AddNewRow_txtharga.Text = Format(.Hargadsr.Value, "#,##0.00")
                    Case .Satuanbs.Value.Trim
                        Me.Penerimaan_AddNewRow_txtharga.Text = Format(.Hargadsrb.Value, "#,##0.00")
                    Case Else
                        ' The formatted factor text is converted to Double implicitly for the
                        ' multiplication.
                        Me.Penerimaan_AddNewRow_txtharga.Text = Format((Convert.ToDouble(.Hargadsr.Value) * Me.Penerimaan_AddNewRow_txtFaktor.Text), "#,##0.00")
                End Select

                Me.Penerimaan_AddNewRow_txtKuantitas.Text = "1"
                Me.Penerimaan_AddNewRow_txtDiskonPc.Text = Format(.Discount.Value, "#,##0.00")
                Me.Penerimaan_AddNewRow_txtDiskonRp.Text = "0.00"
            Else
                If Not recStatus = DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord Then
                    Exit Sub
                End If
                Me.Penerimaan_AddNewRow_txtNamaItem.Text = String.Empty
                Me.Penerimaan_AddNewRow_ddlSatuan.Items.Clear()
                Me.Penerimaan_AddNewRow_txtKuantitas.Text = "0.00"
                Me.Penerimaan_AddNewRow_txtharga.Text = "0.00"
                Me.Penerimaan_AddNewRow_txtDiskonPc.Text = "0.00"
                Me.Penerimaan_AddNewRow_txtDiskonRp.Text = "0.00"
                Me.Penerimaan_AddNewRow_txtJumlah.Text = "0.00"
            End If
        End With
        uc.Dispose()
        uc = Nothing
    End Sub

    ''' <summary>
    ''' Re-prices the line for the unit now selected, using the same three-way rule as _OpenItem.
    ''' The unit list, quantity and discount are left as they are. When the item is not found the
    ''' unit list is cleared and the price is set to an empty string.
    ''' </summary>
    Private Sub _PilihSatuan(ByVal recStatus As DRAVANIXRecStatus)
        If Len(Me.Penerimaan_AddNewRow_txtKodeItem.Text.Trim) = 0 Then
            Exit Sub
        End If

        Dim uc As New inventoryItem
        With uc
            .KdBarang = Me.Penerimaan_AddNewRow_txtKodeItem.Text.Trim
            If .SelectOne(recStatus).Rows.Count > 0 Then
                If Not recStatus = DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord Then
                    Me.Penerimaan_AddNewRow_txtKodeItem.Text = .KdBarang.Value
                End If

                _OpenFaktor(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)

                Dim vSatuan As String = Me.Penerimaan_AddNewRow_ddlSatuan.SelectedItem.Value.Trim

                Select Case vSatuan
                    Case .Satuankc.Value.Trim
                        Me.Penerimaan_AddNewRow_txtharga.Text = Format(.Hargadsr.Value, "#,##0.00")
                    Case .Satuanbs.Value.Trim
                        Me.Penerimaan_AddNewRow_txtharga.Text = Format(.Hargadsrb.Value, "#,##0.00")
                    Case Else
                        Me.Penerimaan_AddNewRow_txtharga.Text = Format((Convert.ToDouble(.Hargadsr.Value) * Me.Penerimaan_AddNewRow_txtFaktor.Text), "#,##0.00")
                End Select
            Else
                If Not recStatus = DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord Then
                    Exit Sub
                End If
                Me.Penerimaan_AddNewRow_ddlSatuan.Items.Clear()
                Me.Penerimaan_AddNewRow_txtharga.Text = String.Empty
            End If
        End With
        uc.Dispose()
        uc = Nothing
    End Sub

    ''' <summary>
    ''' Sets txtFaktor from the faktor row for the item and the selected unit. Without such a row it
    ''' writes opfaktor, 1 by default, unformatted. Nothing happens without an item code or a
    ''' selected unit.
    ''' </summary>
    Private Sub _OpenFaktor(ByVal recStatus As DRAVANIXRecStatus, Optional ByVal opfaktor As Double = 1)
        If Len(Me.Penerimaan_AddNewRow_txtKodeItem.Text.Trim) = 0 Then
            Exit Sub
        End If
        If IsNothing(Me.Penerimaan_AddNewRow_ddlSatuan.SelectedItem) Then
            Exit Sub
        End If
        Dim ufak As New faktor
        With ufak
            .KdBarang = Me.Penerimaan_AddNewRow_txtKodeItem.Text.Trim
            .Satuanalt = Me.Penerimaan_AddNewRow_ddlSatuan.SelectedItem.Value.Trim
            If ufak.SelectOne(recStatus).Rows.Count > 0 Then
                Me.Penerimaan_AddNewRow_txtFaktor.Text = Format(.Faktor.Value, "#,##0.00")
            Else
                Me.Penerimaan_AddNewRow_txtFaktor.Text = opfaktor
            End If
        End With
        ufak.Dispose()
        ufak = Nothing
    End Sub

    ''' <summary>
    ''' Builds the in-memory table that SalinFaktur fills with the checked source lines and passes
    ''' to InsertPengembalianBarangKonsinyasi.
    ''' </summary>
    Private Sub createTmpTable(ByRef tbl As DataTable)
        tbl = New DataTable
        With tbl
            .Columns.Add("noterima", Type.GetType("System.String"))
            .Columns.Add("counter", Type.GetType("System.String"))
            .Columns.Add("kdbarang", Type.GetType("System.String"))
            .Columns.Add("qtyback", Type.GetType("System.Double"))
            .Columns.Add("satuan", Type.GetType("System.String"))
            .Columns.Add("faktor", Type.GetType("System.Double"))
            .Columns.Add("harga", Type.GetType("System.Double"))
            .Columns.Add("diskonpc", Type.GetType("System.Double"))
            .Columns.Add("diskonrp", Type.GetType("System.Double"))
            .Columns.Add("expired", Type.GetType("System.String"))
        End With
    End Sub

    ''' <summary>
    ''' Loads the candidate source lines for the supplier in txtKodeSupplier into the copy grid. The
    ''' view is cached in Session for sorting.
    ''' </summary>
    Private Sub UpdateViewGridSalinFaktur()

        Dim uc As New TFKonsinyasiDT
        With uc
            .KdSupplier = Trim(Me.txtKodeSupplier.Text)
            Dim dt As DataTable = .SelectForPengembalianKonsinyasi()
            Me.gridSalinFaktur.DataSource = dt.DefaultView
            Me.gridSalinFaktur.DataBind()
            Session("DictatedDVSF") = dt.DefaultView
        End With
        uc.Dispose()
        uc = Nothing

    End Sub

    ''' <summary>
    ''' Collects the checked rows of the copy grid into a temporary table. The header is then saved,
    ''' which creates the number for a new document. The rows are inserted as detail lines in one
    ''' call, and the line grid and totals are reloaded. Each row's diskonrp is qty × harga ×
    ''' percent / 100; for example 4 × 12,500 at 5% gives 2,500.
    ''' </summary>
    Private Sub SalinFaktur()
        Dim dt As DataTable
        Dim i As Integer = 0
        Dim sqls As New System.Text.StringBuilder
        createTmpTable(dt)

        For Each dgi As DataGridItem In Me.gridSalinFaktur.Items
            Dim cbPesan As CheckBox = dgi.FindControl("_chkPesan")
            Dim noterima As Label = dgi.FindControl("_lblNoTerima")
            Dim counterid As Label = dgi.FindControl("_lblCounter")
            Dim itemcode As Label = dgi.FindControl("_lblKdBarang")

            Dim qtykembali As TextBox = dgi.FindControl("_txtQtyKembali")
            Dim satuan As Label = dgi.FindControl("_lblSatuan")
            Dim faktor As Label = dgi.FindControl("_lblFaktor")
            Dim harga As TextBox = dgi.FindControl("_txtHarga")
            Dim diskonpc As TextBox = dgi.FindControl("_txtDiskonPc")

            If cbPesan.Checked Then
                i = i + 1
                Dim dr As DataRow = dt.NewRow
                dr("noterima") = Trim(noterima.Text)
                dr("counter") = Trim(counterid.Text)
                dr("kdbarang") = Trim(itemcode.Text)
                ' A checked row with zero or negative quantity aborts the whole copy with an
                ' exception. Nothing has been saved at that point, because _save runs after the
                ' loop.
                If CDbl(Trim(qtykembali.Text)) <= 0 Then Throw New Exception("Qty Kembali harus lebih dari 0 !")
                dr("qtyback") = CDbl(qtykembali.Text)
                dr("satuan") = Trim(satuan.Text)
                dr("faktor") = CDbl(faktor.Text)
                dr("harga") = CDbl(harga.Text)
                dr("diskonpc") = CDbl(diskonpc.Text)
                dr("diskonrp") = CDbl(qtykembali.Text) * CDbl(harga.Text) * CDbl(diskonpc.Text) / 100
                dr("expired") = String.Empty
                dt.Rows.Add(dr)
            End If
        Next

        ' Copying with no row checked raises an exception instead of saving an empty header.
        If i = 0 Then Throw New Exception("Anda belum memilih Barang konsinyasi yang akan dikembalikan !")

        CommonFunction.ShowPanel(panelHeader, True)
        CommonFunction.ShowPanel(panelSalinFaktur, False)

        ' Saving first makes sure txtNoPengembalian holds a stored number before the lines are
        ' inserted under it.
        _save()

        Dim uc As New KonsinyasiBackDt
        uc.InsertPengembalianBarangKonsinyasi(dt, Date.Now, LoggedOnUserID, Trim(txtNoPengembalian.Text))
        uc.Dispose()
        uc = Nothing

        UpdateViewGridPenerimaan()
    End Sub

#End Region

#Region "Sort datagrid column 30072009"
    ''' <summary>
    ''' Clicking the current sort column again flips between asc and desc; a new column starts at
    ''' asc. For example, "harga" gives "harga asc", then "harga desc". SortExp and SortDir are
    ''' shared with the copy grid's sort handler.
    ''' </summary>
    Private Sub gridPenerimaan_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridPenerimaan.SortCommand
        Dim sortExpression = CType(Session("SortExp"), String)
        Dim sortDirection As String = CType(Session("SortDir"), String)

        ' On the first sort the Session value is Nothing, which VB compares as an empty string, so
        ' the new column is taken with asc.
        If sortExpression <> e.SortExpression Then
            sortExpression = e.SortExpression
            sortDirection = "asc"
        Else
            If sortDirection = "asc" Then
                sortDirection = "desc"
            Else
                sortDirection = "asc"
            End If
        End If
        Session("SortExp") = sortExpression
        Session("SortDir") = sortDirection

        BindDataGrid(sortExpression + " " + sortDirection, "PN")
    End Sub

    ''' <summary>
    ''' Re-sorts the DataView cached in Session for the chosen grid ("PN" for lines, "SF" for the
    ''' copy grid) and rebinds it without a database query. The cached view must already exist from
    ''' an earlier load.
    ''' </summary>
    Private Sub BindDataGrid(ByVal sortExpression As String, ByVal grid As String)
        If grid = "PN" Then
            Dim theDataView As DataView = CType(Session("DictatedDV"), DataView)

            If sortExpression.Length > 0 Then
                theDataView.Sort = sortExpression
                Session("DictatedDV") = theDataView
            End If

            gridPenerimaan.DataSource = theDataView
            gridPenerimaan.DataBind()
        ElseIf grid = "SF" Then
            Dim theDataView As DataView = CType(Session("DictatedDVSF"), DataView)

            If sortExpression.Length > 0 Then
                theDataView.Sort = sortExpression
                Session("DictatedDVSF") = theDataView
            End If

            gridSalinFaktur.DataSource = theDataView
            gridSalinFaktur.DataBind()
        End If
    End Sub

    ''' <summary>
    ''' Same toggling as the line grid, but the sort is applied to the copy grid's cached view.
    ''' </summary>
    Private Sub gridSalinFaktur_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridSalinFaktur.SortCommand
        Dim sortExpression = CType(Session("SortExp"), String)
        Dim sortDirection As String = CType(Session("SortDir"), String)

        If sortExpression <> e.SortExpression Then
            sortExpression = e.SortExpression
            sortDirection = "asc"
        Else
            If sortDirection = "asc" Then
                sortDirection = "desc"
            Else
                sortDirection = "asc"
            End If
        End If
        Session("SortExp") = sortExpression
        Session("SortDir") = sortDirection

        BindDataGrid(sortExpression + " " + sortDirection, "SF")
    End Sub
#End Region

#Region "Right Panel Button Event"

    ''' <summary>
    ''' Prints the report chosen in rdbCetakan. For the return-document option it writes the
    ''' print-preview output for report code 89020 into the response, with the current number as the
    ''' report parameter.
    ''' </summary>
    Private Sub btnRightPanelPrint_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnRightPanelPrint.Click
        Dim cetak As String = rdbCetakan.SelectedValue
        Select Case cetak
            Case "ctkPengembalianKonsiyasi"
                Dim oReport As MyReport = New MyReport
                With oReport
                    .ReportCode = "89020"
                    .AddParameters(Me.txtNoPengembalian.Text.Trim, False)
                    Response.Write(.UrlPrintPreview(Context.Request.Url.Host, "medicalrecord"))
                End With
                oReport.Dispose()
                oReport = Nothing
        End Select
    End Sub

#End Region

End Class
End Namespace
