Option Explicit On

Imports System.Data.SqlTypes
Imports System.Web.UI.WebControls
Imports DRAVANIX.Common
Imports DRAVANIX.BussinessRules

Namespace Web.secure.transaksi.Pelayanan.PenjualanBP.PenjualanBP
''' <summary>
''' Screen for entering and maintaining a sales-style document: a header (number, date, warehouse,
''' location, customer, tax data) plus detail lines (item, unit, factor, price, quantity, discount).
''' _Open loads a header by document number, with next/previous navigation, and then calls
''' UpdateViewGridPenjC, which reloads the lines, computes totals and PPN, binds the grid and stores
''' the DataView in Session for sorting. The add/edit row panel prices an item through _OpenItem and
''' _OpenFaktor. AddNewPenjC saves the header before inserting or updating a line keyed by the GUID
''' kept in PenjC_AddNewRow_txtCounter. Every edit path first asks IsPosting, which reads the
''' database. Posted or voided documents lock the toolbar and hide the grid's edit and delete
''' columns.
''' </summary>
Public Class PenjualanC
    Inherits PageBase

#Region " Custom Code "

#Region " Members Variable "

#End Region

#Region " Custom Function "

#End Region

#End Region

#Region " Generated Code "

#Region " Page Members "

    ''' <summary>
    ''' Used three ways: as the access key checked in Page_Load, as the toolbar menu ID, and as the
    ''' permission key for the edit and delete rights in setToolbarVisibleButton.
    ''' </summary>
    Private MODULE_ID As String = "82020"

#End Region

#Region " Control Handlers "

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The access check comes before the postback test, so it runs on every request, postbacks
        ' included, and not only on first load.
        If Not Me(MODULE_ID) Then Throw New Exception("ACCESS DENIED<br/>You might not have permission to view this directory or page.<br/>If you believe you should be able to view this directory or page, please contact your System Administrator.")
        ' Everything below runs only on the first request; later requests rely on view state for
        ' control contents.
        If IsPostBack Then Return

        CSSToolbar.UserGroupID = LoggedOnUserGroupID
        CSSToolbar.MenuID = MODULE_ID.Trim

        setToolbarVisibleButton()

        CommonFunction.ShowPanel(panelHeader, True)
        CommonFunction.ShowPanel(panelPenjCAddNewRow, False)

        '-- if query string returns TRUE it means that the form is opened in dialog mode
        Dim openInDialogMode As Boolean = ReadQueryString()

        If openInDialogMode Then

        Else

            prepareScreen()
            clearAddNewRow()
        End If

        ' Each lookup link opens a client-side dialog and passes the ClientID of the text box that
        ' receives the chosen code.
        lBtnNoBukti.Attributes.Add("OnClick", "ShowDialogPenjC('" & txtNoBukti.ClientID & "');")
        lbtnKodeGudang.Attributes.Add("OnClick", "ShowDialogGudang('" & txtKodeGudang.ClientID & "');")
        lbtnKodeCustomer.Attributes.Add("OnClick", "ShowDialogCustomerAll('" & txtKodeCustomer.ClientID & "');")


        ' The item lookup reads the warehouse text box and location list in the browser at click
        ' time, so it gets the header values as currently entered, even unsaved ones.
        lBtnKodeItem.Attributes.Add("OnClick", "sDlgBrgByGL('" & PenjC_AddNewRow_txtKodeItem.ClientID & "',document.getElementById('" & txtKodeGudang.ClientID & "').value,document.getElementById('" & ddlLokasi.ClientID & "').value);")

        ' The click posts back only if the confirmation script returns true; a false return
        ' cancels the server Click event.
        btnUnposting.Attributes.Add("OnClick", "return dlgUnpostData();")

        Me.DataBind()

    End Sub

    ''' <summary>
    ''' Reloads exactly the typed number. If no header matches, _Open's CurrentRecord branch blanks
    ''' the whole form.
    ''' </summary>
    Private Sub txtNoBukti_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNoBukti.TextChanged
        _Open(BussinessRules.DRAVANIXRecStatus.CurrentRecord)
    End Sub

    ''' <summary>
    ''' The location list is rebuilt for the new warehouse, so any earlier location choice is lost.
    ''' _OpenGudang has to run first only for the name label.
    ''' </summary>
    Private Sub txtKodeGudang_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKodeGudang.TextChanged
        _OpenGudang()
        CommonFunction.SetDropDownLisToLokasi(ddlLokasi, txtKodeGudang.Text, False)
    End Sub

    ''' <summary>
    ''' An empty code blanks the row fields without a database lookup. Any other code is priced
    ''' through _OpenItem, which also resets the unit list to the item's base unit.
    ''' </summary>
    Private Sub PenjC_AddNewRow_txtKodeItem_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles PenjC_AddNewRow_txtKodeItem.TextChanged
        If Len(PenjC_AddNewRow_txtKodeItem.Text) > 0 Then
            _OpenItem()
        Else
            PenjC_AddNewRow_lblNamaItem.Text = String.Empty
            PenjC_AddNewRow_ddlSatuan.Items.Clear()
            PenjC_AddNewRow_txtKuantitas.Text = String.Empty
            PenjC_AddNewRow_txtharga.Text = String.Empty
            PenjC_AddNewRow_txtDiskon.Text = String.Empty
        End If
    End Sub

    ''' <summary>
    ''' Only the customer labels change here. Lines already saved keep their prices; the customer
    ''' code is read again by _OpenItem when the next row is priced.
    ''' </summary>
    Private Sub PenjC_AddNewRow_txtKodeCustomer_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtKodeCustomer.TextChanged
        _OpenCustomer()
    End Sub


    ''' <summary>
    ''' Each mutating command checks IsPosting against the database, not the on-screen checkbox, so
    ''' a stale page cannot change a posted document. On refusal the record is reloaded to restore
    ''' the locked UI.
    ''' </summary>
    Private Sub gridPenjC_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles gridPenjC.ItemCommand
        Debug.WriteLine(e.CommandName)
        Select Case e.CommandName
            Case "_AddNewRow"

                If IsPosting() = True Then
                    CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa ditambah lagi.")
                    _Open(BussinessRules.DRAVANIXRecStatus.CurrentRecord)
                    Exit Sub
                End If

                CommonFunction.ShowPanel(panelPenjCAddNewRow, True)

                clearAddNewRow()

            Case "__delete"

                If IsPosting() = True Then
                    CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa dihapus.")
                    _Open(BussinessRules.DRAVANIXRecStatus.CurrentRecord)
                    Exit Sub
                End If

                Dim _lblKodeItem As Label = CType(e.Item.FindControl("_lblKodeItem"), Label)

                ' The row's GUID key is parked in the hidden counter box. _deletePenjC and
                ' AddNewPenjC read the line identity only from there.
                PenjC_AddNewRow_txtCounter.Text = CType(gridPenjC.DataKeys(e.Item.ItemIndex), Guid).ToString()

                ' The line is removed by document number plus the counter set above. The delete is
                ' attempted only when the row template yields the item label.
                If Not _lblKodeItem Is Nothing Then _deletePenjC( _
                    _lblKodeItem.Text)

            ' Copies the displayed line values into the row panel. The counter stays filled, so
            ' the next AddNewPenjC updates this line instead of inserting a new one.
            Case "Edit"

                If IsPosting() = True Then
                    CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa diubah.")
                    _Open(BussinessRules.DRAVANIXRecStatus.CurrentRecord)
                    Exit Sub
                End If


                CommonFunction.ShowPanel(panelPenjCAddNewRow, True)

                Dim _lblKodeItem As Label = CType(e.Item.FindControl("_lblKodeItem"), Label)
                Dim _lblNamaItem As Label = CType(e.Item.FindControl("_lblNamaItem"), Label)
                Dim _lblKuantitas As Label = CType(e.Item.FindControl("_lblKuantitas"), Label)
                Dim _lblSatuan As Label = CType(e.Item.FindControl("_lblSatuan"), Label)
                Dim _lblFaktor As Label = CType(e.Item.FindControl("_lblfaktor"), Label)
                Dim _lblHarga As Label = CType(e.Item.FindControl("_lblHarga"), Label)
                Dim _chkPPN As CheckBox = CType(e.Item.FindControl("_chkPPN"), CheckBox)
                Dim _lblDiskon As Label = CType(e.Item.FindControl("_lblDiskon"), Label)
                Dim _lblSubTotal As Label = CType(e.Item.FindControl("_lblSubTotal"), Label)
                Dim _lblExpired As Label = CType(e.Item.FindControl("_lblExpired"), Label)

                PenjC_AddNewRow_txtCounter.Text = CType(gridPenjC.DataKeys(e.Item.ItemIndex), Guid).ToString()

                ' The item code is disabled so an edit cannot move the line to another item.
                PenjC_AddNewRow_txtKodeItem.Enabled = False
                PenjC_AddNewRow_txtKodeItem.Text = _lblKodeItem.Text

                PenjC_AddNewRow_lblNamaItem.Text = Trim(_lblNamaItem.Text)
                PenjC_AddNewRow_txtKuantitas.Text = Trim(_lblKuantitas.Text)
                PenjC_AddNewRow_txtFaktor.Text = Trim(_lblFaktor.Text)
                PenjC_AddNewRow_txtharga.Text = Trim(_lblHarga.Text)
                PenjC_AddNewRow_txtDiskon.Text = Trim(_lblDiskon.Text)
                ' The unit list must be filled for this item before SelectListItem can pick the
                ' line's saved unit. Price and factor come from the grid as stored, not
                ' recomputed, because _OpenItem is not called.
                CommonFunction.SetDropDownLisToSatuan(PenjC_AddNewRow_ddlSatuan, Trim(_lblKodeItem.Text), False)
                CommonFunction.SelectListItem(PenjC_AddNewRow_ddlSatuan, Trim(_lblSatuan.Text))

        End Select
    End Sub

    Private Sub PenjC_btnDone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PenjC_btnDone.Click
        ' Only hides the panel; the entered values stay in the controls until clearAddNewRow runs.
        CommonFunction.ShowPanel(panelPenjCAddNewRow, False)
    End Sub

    Private Sub btnUnposting_Clicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUnposting.Click

        ' With no document number there is nothing to unpost, so nothing happens.
        If Len(Trim(txtNoBukti.Text)) = 0 Then
            Exit Sub
        End If

        _unposting()
        ' Reload so the posted banner, toolbar and grid columns reflect the new status.
        _Open(BussinessRules.DRAVANIXRecStatus.CurrentRecord)

    End Sub

    Private Sub PenjC_btnAddNewRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PenjC_btnAddNewRow.Click
        ' Validators run first, so an invalid panel never reaches the authorization check or the
        ' save.
        Me.Page.Validate()
        If Not Me.Page.IsValid Then Exit Sub

        ' Cek Otorisasi POB_, FBB_, PJM_, FM_, FBM_, FD_, KSR_, REG_, RWJ_, RWI_, OBA_
        If Not Methods.OtorisasiUserGroupGudangLokasi(LoggedOnUserGroupID.Trim, txtKodeGudang.Text.Trim, ddlLokasi.SelectedItem.Value.Trim, "FM_") Then
            CommonFunction.MsgBox(Me, "Anda Tidak Memiliki Otorisasi Untuk Melakukan Transaksi Di Gudang " & lblNamaGudang.Text.Trim() & " dan Lokasi " & ddlLokasi.SelectedItem.Text.Trim())
            Exit Sub
        End If

        AddNewPenjC()
    End Sub

    Private Sub gridPenjC_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridPenjC.ItemCreated
        Select Case e.Item.ItemType
            Case ListItemType.AlternatingItem, ListItemType.Item
                ' ItemCreated also fires when rows are rebuilt on postback, so the confirm script
                ' is attached every time the grid is recreated. The delete posts only when the
                ' confirm returns true.
                Dim ibtnDelete As ImageButton = CType(e.Item.FindControl("__ibtnDelete"), ImageButton)
                If Not ibtnDelete Is Nothing Then ibtnDelete.Attributes.Add("OnClick", "javascript:return dlgDeleteRecordInGrid();")
        End Select
    End Sub

    Private Sub PenjC_AddNewRow_ddlSatuan_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PenjC_AddNewRow_ddlSatuan.SelectedIndexChanged
        ' False keeps the unit the user just picked. Rebuilding the list would reselect the item's
        ' base unit and undo the choice. Factor and price are still recomputed for the new unit.
        _OpenItem(False)
    End Sub

    Private Sub chkPPn_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPPn.CheckedChanged
        ' Recomputes tax from the displayed total and discount labels. UpdateViewGridPenjC
        ' disables chkPPn once lines exist, so this normally fires only for a document without
        ' lines.
        CommonFunction.ShowPanel(panelPPn, chkPPn.Checked)
        hitungTotal()
        ' Reprices the open row so the PPN surcharge in _OpenItem follows the new checkbox state.
        If panelPenjCAddNewRow.Visible AndAlso Not PenjC_AddNewRow_txtKodeItem.ReadOnly Then _OpenItem()
    End Sub

    ''' <summary>
    ''' Baseline button set: save and approve follow the edit right, delete follows the delete
    ''' right, and print and void are hidden. _Open overrides this for posted or voided documents.
    ''' </summary>
    Private Sub setToolbarVisibleButton()
        With CSSToolbar
            .VisibleButton(CSSToolbarItem.tidPrint) = False
            .VisibleButton(CSSToolbarItem.tidSave) = Me.AllowEdit(MODULE_ID.Trim)
            .VisibleButton(CSSToolbarItem.tidApprove) = Me.AllowEdit(MODULE_ID.Trim)
            .VisibleButton(CSSToolbarItem.tidDelete) = Me.AllowDelete(MODULE_ID.Trim)
            .VisibleButton(CSSToolbarItem.tidVoid) = False
        End With
    End Sub

    ''' <summary>
    ''' Approve, void and delete refuse posted documents and lock the toolbar in place. Save refuses
    ''' and reloads the record instead.
    ''' </summary>
    Private Sub CSSToolbar_CSSToolbarItemClick(ByVal sender As Object, ByVal e As CSSToolbarItem) Handles CSSToolbar.CSSToolbarItemClick
        Select Case e
            Case CSSToolbarItem.tidApprove

                If IsPosting() = True Then
                    CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa diposting lagi.")
                    _initToolbarAfterPosting()
                    Exit Sub
                End If

                ' Approve is a normal header save followed by posting inside _save; _save reloads
                ' the record afterwards.
                _save(True)


            Case CSSToolbarItem.tidVoid

                If IsPosting() = True Then
                    CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa dibatalkan.")
                    _initToolbarAfterPosting()
                    Exit Sub
                End If

                _void()

                ' Reload so the void banner appears and the toolbar and grid columns lock.
                _Open(BussinessRules.DRAVANIXRecStatus.CurrentRecord)

            Case CSSToolbarItem.tidDelete

                If IsPosting() = True Then
                    CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa dihapus.")
                    _initToolbarAfterPosting()
                    Exit Sub
                End If

                ' On success _deleteNoBukti resets the form itself; on failure the screen is left
                ' unchanged.
                _deleteNoBukti()

            Case CSSToolbarItem.tidNew

                ' Starts a blank document without saving anything on screen.
                prepareScreen()

            Case CSSToolbarItem.tidNext

                ' The row panel is cleared first so a half-entered line is not carried over to
                ' another document.
                clearAddNewRow()

                ' Navigation is relative to the number currently in txtNoBukti. If there is no
                ' neighbour, _Open leaves the screen untouched.
                _Open(BussinessRules.DRAVANIXRecStatus.NextRecord)

            Case CSSToolbarItem.tidPrevious

                clearAddNewRow()

                _Open(BussinessRules.DRAVANIXRecStatus.PreviousRecord)

            Case CSSToolbarItem.tidSave

                If IsPosting() = True Then
                    CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa disimpan lagi.")
                    _Open(BussinessRules.DRAVANIXRecStatus.CurrentRecord)
                    Exit Sub
                End If

                _save()

        End Select
    End Sub

    ''' <summary>
    ''' Works from the already-formatted total and discount labels and does not read the lines
    ''' again. Example: total 1,000.00, discount 100.00, PPN 10 gives (1000 − 100) × 10 / 100 =
    ''' 90.00 tax and 990.00 after tax.
    ''' </summary>
    Private Sub hitungTotal()
        Dim total As Double = 0.0
        Dim diskon As Double = 0.0
        Dim fPPn As Boolean = False


        total = CType(lblTotal.Text, Double)
        diskon = CType(lblDiskon.Text, Double)

        Dim PPN As Double = 0.0
        Dim PPnNilai As Double = 0.0
        Dim GrandTotal As Double = 0.0

        fPPn = chkPPn.Checked
        If Not fPPn Then
            PPN = 0.0
        Else
            ' The rate is the one shown on screen. _Open sets it from the stored header;
            ' prepareScreen sets it from configuration.
            PPN = CType(lblKetPPn.Text, Double)
        End If

        PPnNilai = (total - diskon) * PPN / 100
        GrandTotal = total - diskon + PPnNilai

        lblPPn.Text = Format(PPnNilai, "#,##0.00")
        lblTotalAftPPn.Text = Format(GrandTotal, "#,##0.00")

    End Sub

#End Region

#Region " Private Methods "

    ' returns TRUE if the screen is in dialog mode
    Private Function ReadQueryString() As Boolean

    End Function

    ''' <summary>
    ''' Resets the header to new-document defaults. Warehouse and location come from the "gdcash"
    ''' and "lkcash" setting parameters, PPN is switched on with the configured rate, and totals are
    ''' set to zero.
    ''' </summary>
    Private Sub prepareScreen()
        txtNoBukti.Text = String.Empty
        txtNoSp.Text = String.Empty

        txtTanggal.Text = Format(Now(), "dd-MM-yyyy")

        txtKodeGudang.Text = Methods.GetSettingParameter("gdcash", HisConfiguration.AppId)
        ' Must follow the text box assignment because _OpenGudang reads the warehouse code from
        ' txtKodeGudang.
        _OpenGudang()

        ddlLokasi.Items.Clear()
        CommonFunction.SetDropDownLisToLokasi(ddlLokasi, Trim(txtKodeGudang.Text), False)
        ' The location list is built for the default warehouse first; only then can the default
        ' location be selected.
        CommonFunction.SelectListItem(ddlLokasi, Methods.GetSettingParameter("lkcash", HisConfiguration.AppId))

        txtNoFPajak.Text = String.Empty
        calTanggalFakturPajak.selectedDate = Date.Now
        ' menu pakai PPN secara otomatis dan terkunci supaya selalu pakai PPN
        chkPPn.Checked = True
        CommonFunction.ShowPanel(panelPPn, True)

        chkPosting.Checked = False

        lblTotal.Text = "0.00"
        lblDiskon.Text = "0.00"
        lblPPn.Text = "0.00"
        lblKetPPn.Text = HisConfiguration.SetVar_PPn

        txtKodeCustomer.Text = String.Empty
        lblInformasiCustomer.Text = "Informasi Customer : undefined"
        lblNamaCustomer.Text = String.Empty
        lblAlamat.Text = String.Empty
        lblKota.Text = String.Empty
        lblTelepon.Text = String.Empty
        lblFax.Text = String.Empty
        lblKodePos.Text = String.Empty
        lblContact.Text = String.Empty
        clearAddNewRow()
        ' Besides binding the grid, this re-enables or locks chkPPn and the customer box depending
        ' on whether lines exist.
        UpdateViewGridPenjC()

        setToolbarVisibleButton()

        CommonFunction.ShowPanel(pnlposting, False)
        CommonFunction.ShowPanel(pnlvoid, False)

    End Sub

    ''' <summary>
    ''' Defaults are quantity 1, factor 1, price 0 and discount 0. An empty counter marks the next
    ''' AddNewPenjC as an insert.
    ''' </summary>
    Private Sub clearAddNewRow()
        PenjC_AddNewRow_txtKodeItem.Enabled = True
        PenjC_AddNewRow_txtKodeItem.Text = String.Empty
        PenjC_AddNewRow_lblNamaItem.Text = String.Empty
        PenjC_AddNewRow_ddlSatuan.Items.Clear()
        PenjC_AddNewRow_txtKuantitas.Text = "1.00"
        PenjC_AddNewRow_txtharga.Text = "0.00"
        PenjC_AddNewRow_txtFaktor.Text = "1.00"
        PenjC_AddNewRow_txtDiskon.Text = "0.00"
        PenjC_AddNewRow_txtCounter.Text = String.Empty
        ' Depends on chkPosting and the void panel already reflecting the loaded record, so _Open
        ' must have set them before this runs.
        If Not chkPosting.Checked And Not pnlvoid.Visible Then
            PenjC_btnAddNewRow.Enabled = True
        Else
            PenjC_btnAddNewRow.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Reads the header fresh by document number rather than trusting chkPosting. An unknown or
    ''' unsaved number reports False.
    ''' </summary>
    Private Function IsPosting() As Boolean
        Dim oPo As New BussinessRules.penjcHd
        With oPo
            .Nobukti = txtNoBukti.Text.Trim
            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                IsPosting = .Posting.Value
            Else
                IsPosting = False
            End If
        End With
        oPo.Dispose()
        oPo = Nothing
    End Function

    ''' <summary>
    ''' Locks the UI the way _Open does for a posted record, except that void is hidden here as
    ''' well. It runs without reloading the record.
    ''' </summary>
    Private Sub _initToolbarAfterPosting()
        PenjC_btnAddNewRow.Enabled = False
        CommonFunction.ShowPanel(pnlposting, True)
        CommonFunction.ShowPanel(pnlvoid, False)
        With CSSToolbar
            .VisibleButton(CSSToolbarItem.tidApprove) = False
            .VisibleButton(CSSToolbarItem.tidSave) = False
            .VisibleButton(CSSToolbarItem.tidDelete) = False
            .VisibleButton(CSSToolbarItem.tidVoid) = False
        End With
        ' Columns 0 and 1 are the edit and delete columns, as marked in _Open.
        gridPenjC.Columns(0).Visible = False
        gridPenjC.Columns(1).Visible = False
    End Sub

    ''' <summary>
    ''' Looks up a header relative to the current number according to recStatus, then fills the
    ''' form. Field order matters: the warehouse code is set before _OpenGudang and the location
    ''' list, and the customer code before _OpenCustomer.
    ''' </summary>
    Private Sub _Open(ByVal recStatus As BussinessRules.DRAVANIXRecStatus)
        Dim oPO As New BussinessRules.penjcHd
        With oPO
            ' Both columns are made visible up front; the posted and void branches hide them
            ' again, so an unlocked record always shows them.
            gridPenjC.Columns(0).Visible = True          '--Label Edit
            gridPenjC.Columns(1).Visible = True          '--Label Delete

            .Nobukti = Trim(txtNoBukti.Text)

            If .SelectOne(recStatus).Rows.Count > 0 Then
                txtNoBukti.Text = Trim(.Nobukti.Value)
                txtTanggal.Text = Format(.Tgl.Value, "dd-MM-yyyy")
                txtKodeGudang.Text = Trim(.KdGudang.Value)
                _OpenGudang()
                CommonFunction.SetDropDownLisToLokasi(ddlLokasi, txtKodeGudang.Text, False)
                CommonFunction.SelectListItem(ddlLokasi, Trim(.KdLokasi.Value))
                txtNoFPajak.Text = .Nofpajak.Value
                calTanggalFakturPajak.selectedDate = .Tglfpajak.Value
                txtKodeCustomer.Text = Trim(.KdCustomer.Value)
                _OpenCustomer()
                chkPosting.Checked = .Posting.Value
                chkPPn.Checked = .Fppn.Value
                CommonFunction.ShowPanel(panelPPn, .Fppn.Value)
                lblKetPPn.Text = .Ppn.Value.ToString
                txtNoSp.Text = .noSp.Value.Trim
                ' A posted document is locked against edits but keeps void available.
                If .Posting.Value Then
                    PenjC_btnAddNewRow.Enabled = False
                    CommonFunction.ShowPanel(pnlposting, True)
                    CommonFunction.ShowPanel(pnlvoid, False)
                    With CSSToolbar
                        .VisibleButton(CSSToolbarItem.tidApprove) = False
                        .VisibleButton(CSSToolbarItem.tidSave) = False
                        .VisibleButton(CSSToolbarItem.tidDelete) = False
                        .VisibleButton(CSSToolbarItem.tidVoid) = True
                    End With

                    gridPenjC.Columns(0).Visible = False          '--Label Edit
                    gridPenjC.Columns(1).Visible = False          '--Label Delete

                Else
                    PenjC_btnAddNewRow.Enabled = True
                    CommonFunction.ShowPanel(pnlposting, False)
                    CommonFunction.ShowPanel(pnlvoid, False)
                    setToolbarVisibleButton()
                End If
                ' Checked after posting, so a voided state wins: it shows the void banner and
                ' hides void along with every other action.
                If .Batal.Value Then
                    PenjC_btnAddNewRow.Enabled = False
                    CommonFunction.ShowPanel(pnlposting, False)
                    CommonFunction.ShowPanel(pnlvoid, True)

                    With CSSToolbar
                        .VisibleButton(CSSToolbarItem.tidApprove) = False
                        .VisibleButton(CSSToolbarItem.tidVoid) = False
                        .VisibleButton(CSSToolbarItem.tidSave) = False
                        .VisibleButton(CSSToolbarItem.tidDelete) = False
                    End With
                    gridPenjC.Columns(0).Visible = False
                    gridPenjC.Columns(1).Visible = False
                End If

            Else
                ' Next or previous past the end of the list leaves the screen as it was and skips
                ' the grid refresh.
                If recStatus <> BussinessRules.DRAVANIXRecStatus.CurrentRecord Then
                    oPO.Dispose()
                    Exit Sub
                Else
                    ' This blank state differs from prepareScreen: the warehouse is empty and PPN
                    ' is off.
                    txtNoBukti.Text = String.Empty
                    txtNoSp.Text = String.Empty

                    txtTanggal.Text = Format(Now(), "dd-MM-yyyy")
                    ddlLokasi.Items.Clear()
                    txtKodeGudang.Text = String.Empty
                    CommonFunction.ShowPanel(panelPPn, False)

                    txtNoFPajak.Text = String.Empty
                    calTanggalFakturPajak.selectedDate = Date.Now
                    chkPPn.Checked = False
                    chkPosting.Checked = False
                    txtKodeCustomer.Text = String.Empty
                    lblNamaCustomer.Text = String.Empty
                    lblAlamat.Text = String.Empty
                    lblKota.Text = String.Empty
                    lblTelepon.Text = String.Empty
                    lblFax.Text = String.Empty
                    lblKodePos.Text = String.Empty
                    lblContact.Text = String.Empty
                    lblTotal.Text = "0.00"
                    lblPPn.Text = "0.00"
                    lblKetPPn.Text = HisConfiguration.SetVar_PPn

                    clearAddNewRow()
                    UpdateViewGridPenjC()
                    setToolbarVisibleButton()
                    CommonFunction.ShowPanel(pnlposting, False)
                    CommonFunction.ShowPanel(pnlvoid, False)

                End If
            End If

        End With

        oPO.Dispose()
        oPO = Nothing

        ' The grid is refreshed for whatever number ended up in txtNoBukti.
        UpdateViewGridPenjC()

    End Sub

    Private Sub _deleteNoBukti()
        If Len(Trim(txtNoBukti.Text)) = 0 Then Exit Sub

        Dim oPO As New BussinessRules.penjcHd
        With oPO
            .Nobukti = Trim(txtNoBukti.Text)
            ' The form is reset only when the delete reports success.
            If .DeleteByNoBukti() Then prepareScreen()
        End With
        oPO.Dispose()
        oPO = Nothing
    End Sub

    ''' <summary>
    ''' Writes the header, inserting or updating depending on whether the number exists. With
    ''' fposting the document is then posted through History, and the record is reloaded afterwards.
    ''' </summary>
    Private Sub _save(Optional ByVal fposting As Boolean = False)
        Me.Page.Validate()
        If Not Me.Page.IsValid Then Exit Sub

        ' The location status check runs only when the "stlokasi" setting equals "1".
        If Methods.GetSettingParameter("stlokasi", HisConfiguration.AppId) = "1" Then
            Dim modCode As String = "1003"

            CommonFunction.cekStatusLokasi(Trim(txtKodeGudang.Text), Trim(ddlLokasi.SelectedItem.Value), Trim(modCode))
        End If

        Dim oPO As New BussinessRules.penjcHd
        Dim fExist As Boolean = False

        With oPO
            ' A blank number gets a new one from the business object's default member with the
            ' current date. It is written back to the text box so the detail save and _Open use
            ' it.
            If Len(Trim(txtNoBukti.Text)) = 0 Then txtNoBukti.Text = oPO(Date.Now).ToString.Trim
            .Nobukti = Trim(txtNoBukti.Text)
            ' Existence decides Update or Insert. The fields SelectOne loads are overwritten just
            ' below.
            fExist = .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0
            .Tgl = CommonFunction.CDate(txtTanggal.Text, "dd-MM-yyyy")
            .KdCustomer = Trim(txtKodeCustomer.Text)
            .KdGudang = Trim(txtKodeGudang.Text)
            .KdLokasi = (ddlLokasi.SelectedItem.Value)
            .Nofpajak = Trim(txtNoFPajak.Text)
            .Tglfpajak = calTanggalFakturPajak.selectedDate
            .Fppn = chkPPn.Checked
            ' The rate always comes from current configuration, not from lblKetPPn, so resaving an
            ' older document stores today's rate.
            .Ppn = CDbl(HisConfiguration.SetVar_PPn)
            .Batal = False
            .Keterangan = String.Empty
            ' The posting flag is always written False; posting happens only through DoPosting
            ' below.
            .Posting = False
            .Updater = LoggedOnUserID
            .Lupdate1 = Date.Now
            .noSp = txtNoSp.Text.Trim
            If fExist Then
                .Update()
            Else
                .Insert()
            End If
            If fposting Then
                Dim oHistory As New BussinessRules.History
                ' Posting runs after the header row has been written, so it works on the saved
                ' data.
                oHistory.DoPosting(BussinessRules.transType.penjc, Trim(txtNoBukti.Text))
            End If
        End With
        oPO.Dispose()
        oPO = Nothing

        _Open(BussinessRules.DRAVANIXRecStatus.CurrentRecord)
    End Sub

    Private Sub _void()
        Dim oPO As New BussinessRules.penjcHd
        With oPO
            .Nobukti = Trim(txtNoBukti.Text)
            .Batal = True
            ' The void is keyed on the document number alone; the callers reload the record
            ' afterwards.
            .Void()
        End With
        oPO.Dispose()
        oPO = Nothing
    End Sub


    Private Sub _unposting()
        Dim oHistory As New BussinessRules.History
        oHistory.updater = LoggedOnUserID
        ' The number is passed untrimmed, unlike most other lookups here.
        oHistory.DoUnposting(BussinessRules.transType.unpostingpenjc, _
            txtNoBukti.Text)
    End Sub

    Private Sub _deletePenjC(ByVal ItemID As String)
        Dim oItem As New BussinessRules.PenjcDT
        With oItem
            .Nobukti = Trim(txtNoBukti.Text)
            ' The counter box must hold a GUID string, which only the grid commands fill; the
            ' parameter is not used for the lookup.
            .Counter = New SqlGuid(Trim(PenjC_AddNewRow_txtCounter.Text))
            .Delete()
        End With
        oItem.Dispose()
        oItem = Nothing

        clearAddNewRow()
        UpdateViewGridPenjC()
    End Sub

    ''' <summary>
    ''' The header is saved first, which guarantees a document number, generating one if blank,
    ''' before the line references it. _save reloads through _Open, whose found branch does not
    ''' touch the row panel, so the counter and entered values survive.
    ''' </summary>
    Private Sub AddNewPenjC(Optional ByVal fpostingdt As Boolean = False)
        Me.Page.Validate()
        If Not Me.Page.IsValid Then Exit Sub

        _save()

        Dim oItem As New BussinessRules.PenjcDT
        Dim fUpdate As Boolean = False
        Dim fExist As Boolean = False
        With oItem
            .Nobukti = Trim(txtNoBukti.Text)

            ' An empty counter means a new line. Otherwise the line is looked up to decide between
            ' update and insert.
            If Len(Trim(PenjC_AddNewRow_txtCounter.Text)) = 0 Then
                fExist = False
            Else
                .Nobukti = Trim(txtNoBukti.Text)
                .Counter = New SqlGuid(Trim(PenjC_AddNewRow_txtCounter.Text))
                fExist = .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0
            End If

            .Nobukti = Trim(txtNoBukti.Text)

            .KdBarang = Trim(PenjC_AddNewRow_txtKodeItem.Text)

            .Satuan = Trim(PenjC_AddNewRow_ddlSatuan.SelectedItem.Value)

            ' The price box holds text formatted "#,##0.00" by _OpenItem, and the other boxes use
            ' the formats clearAddNewRow sets; all are converted from text here.
            .Faktor = CDbl(PenjC_AddNewRow_txtFaktor.Text)

            .Harga = CType(PenjC_AddNewRow_txtharga.Text, Decimal)

            .Qty = CDbl(PenjC_AddNewRow_txtKuantitas.Text)

            .Diskon = CDbl(PenjC_AddNewRow_txtDiskon.Text)

            '--For Editing
            If fExist Then
                .Counter = New SqlGuid(PenjC_AddNewRow_txtCounter.Text)
                fUpdate = .Update
            Else
                '--For Adding New
                fUpdate = .Insert()
            End If

            ' Only a successful write refreshes totals and clears the panel; on failure the
            ' entered values stay for correction.
            If fUpdate Then
                UpdateViewGridPenjC()
                clearAddNewRow()
            End If
        End With
        oItem.Dispose()
        oItem = Nothing
    End Sub

    ''' <summary>
    ''' Reloads every line of the document, adds a computed subtotal column, and rebuilds the total,
    ''' discount, PPN and after-tax labels. Example with one line of qty 2, price 500, discount 10
    ''' and PPN 10: total 1,000.00, discount 100.00, tax 90.00, after tax 990.00.
    ''' </summary>
    Private Sub UpdateViewGridPenjC()
        Dim oItem As New BussinessRules.PenjcDT
        Dim dt As DataTable
        Dim subtotal As Double = 0.0
        Dim grandtotal As Double = 0.0
        Dim Disc As Double = 0
        Dim qty As Double = 0.0
        Dim harga As Double = 0.0
        Dim diskon As Double = 0.0

        With oItem
            .Nobukti = Trim(txtNoBukti.Text)
            dt = .SelectByNoBukti()
        End With
        oItem.Dispose()
        oItem = Nothing

        ' The column is named "subtotal" but written as "subTotal" below; DataRow name lookup
        ' falls back to a case-insensitive match.
        dt.Columns.Add("subtotal", GetType(Decimal))


        Dim dr() As DataRow = dt.Select()
        If dr.Length > 0 Then
            ' Once lines exist, the PPN switch and customer are locked, so prices already computed
            ' with them cannot drift.
            chkPPn.Enabled = False
            txtKodeCustomer.Enabled = False
            Dim j As Integer = 1
            lblTotal.Text = "0.00"
            lblDiskon.Text = "0.00"
            lblPPn.Text = "0.00"
            lblTotalAftPPn.Text = "0.00"
            ' j runs from 1 to the row count, so each row is addressed as j − 1.
            Do While j <= dr.Length
                qty = CDbl(dr(j - 1)("qty"))
                harga = CDbl(dr(j - 1)("harga"))
                diskon = CDbl(dr(j - 1)("diskon"))

                grandtotal = grandtotal + (qty * harga)
                ' The line discount is a percentage of qty × price. The stored subtotal is before
                ' discount.
                Disc = Disc + ((qty * harga) * (diskon / 100))
                subtotal = qty * harga
                dr(j - 1)("subTotal") = subtotal
                j = j + 1
            Loop

        Else
            chkPPn.Enabled = True
            txtKodeCustomer.Enabled = True
        End If


        Dim fPPn As Boolean = False
        Dim PPN As Double = 0.0
        Dim PPnNilai As Double = 0.0
        Dim totalAftDiskon As Double = 0.0

        fPPn = chkPPn.Checked
        If Not fPPn Then
            PPN = 0.0
        Else
            PPN = CType(lblKetPPn.Text, Double)
        End If
        PPnNilai = (grandtotal - Disc) * PPN / 100
        totalAftDiskon = grandtotal - Disc


        lblTotal.Text = Format(grandtotal, "#,##0.00")
        lblDiskon.Text = Format(Disc, "#,##0.00")
        lblPPn.Text = Format(PPnNilai, "#,##0.00")
        lblTotalAftPPn.Text = Format(totalAftDiskon + PPnNilai, "#,##0.00")

        gridPenjC.DataSource = dt.DefaultView
        gridPenjC.DataBind()

        ' Kept in Session so BindDataGrid can re-sort without querying again.
        Session("DictatedDV") = dt.DefaultView
    End Sub

    ''' <summary>
    ''' Prices a new line. An unknown or empty item code blanks the panel. fResetSatuan rebuilds the
    ''' unit list and selects the item's base unit, then _OpenFaktor sets the factor the price uses.
    ''' </summary>
    Private Sub _OpenItem(Optional ByVal fResetSatuan As Boolean = True)
        If Len(PenjC_AddNewRow_txtKodeItem.Text.Trim) = 0 Then
            PenjC_AddNewRow_lblNamaItem.Text = String.Empty
            PenjC_AddNewRow_ddlSatuan.Items.Clear()
            PenjC_AddNewRow_txtKuantitas.Text = String.Empty
            PenjC_AddNewRow_txtharga.Text = String.Empty
            PenjC_AddNewRow_txtDiskon.Text = String.Empty
            Exit Sub
        End If

        Dim oItem As New BussinessRules.inventoryItem
        Dim oCust As New BussinessRules.customer
        Dim harga As Double
        Dim Diskon As Double
        Dim Vat As Double


        With oItem
            .KdBarang = PenjC_AddNewRow_txtKodeItem.Text
            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then

                If fResetSatuan Then
                    CommonFunction.SetDropDownLisToSatuan(PenjC_AddNewRow_ddlSatuan, Trim(PenjC_AddNewRow_txtKodeItem.Text), False)
                    CommonFunction.SelectListItem(PenjC_AddNewRow_ddlSatuan, Trim(.Satuanbs.Value))
                End If

                ' Must run after the unit list is settled because it reads the selected unit, and
                ' the price below multiplies by the factor it writes.
                _OpenFaktor()

                ' When the "jualCabUseHpr" setting equals "1", the stock price × factor is used
                ' with no discount and no PPN or markup. Note that this setting is read with "FM_"
                ' rather than the application ID.
                If Methods.GetSettingParameter("jualCabUseHpr", "FM_").Trim = "1" Then
                    harga = CDbl(.Hargastock.Value) * CType(PenjC_AddNewRow_txtFaktor.Text, Double)
                    Diskon = 0
                Else
                    ' Otherwise list price × factor, raised by the "ppnjual" rate when PPN is on,
                    ' then by the customer's markupfm percent. Example: 100 × 12 = 1200, with 10%
                    ' gives 1320, and with a 5% markup gives 1386.00.
                    harga = CDbl(.Hargadsr.Value) * CType(PenjC_AddNewRow_txtFaktor.Text, Double)
                    If chkPPn.Checked Then
                        Vat = Convert.ToDouble(Methods.GetSettingParameter("ppnjual", HisConfiguration.AppId))
                        harga *= 1 + Vat / 100
                    End If

                    With oCust
                        .kdcustomer = txtKodeCustomer.Text.Trim
                        If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                            If .markupfm.Value > 0 Then
                                harga = harga * (1 + (.markupfm.Value / 100))
                            End If
                        End If
                    End With

                    Diskon = .Discount.Value

                End If

                PenjC_AddNewRow_lblNamaItem.Text = .Nmdesc1.Value.Trim
                PenjC_AddNewRow_txtharga.Text = Format(harga, "#,##0.00")
                ' Quantity resets to 1 whenever the row is repriced, including a unit change.
                PenjC_AddNewRow_txtKuantitas.Text = "1"
                PenjC_AddNewRow_txtDiskon.Text = Diskon.ToString

            Else
                PenjC_AddNewRow_lblNamaItem.Text = String.Empty
                PenjC_AddNewRow_ddlSatuan.Items.Clear()
                PenjC_AddNewRow_txtKuantitas.Text = String.Empty
                PenjC_AddNewRow_txtharga.Text = String.Empty
                PenjC_AddNewRow_txtDiskon.Text = String.Empty
            End If
        End With
        oCust.Dispose()
        oCust = Nothing
        oItem.Dispose()
        oItem = Nothing
    End Sub

    ''' <summary>
    ''' Sets the conversion factor for the item and selected unit, falling back to 1 when no row
    ''' exists. With no item or no unit selected it exits and leaves the previous factor in place.
    ''' </summary>
    Private Sub _OpenFaktor()
        If Len(PenjC_AddNewRow_txtKodeItem.Text.Trim) = 0 Then Exit Sub

        If IsNothing(PenjC_AddNewRow_ddlSatuan.SelectedItem) Then Exit Sub

        Dim oFaktor As New BussinessRules.faktor
        With oFaktor
            .KdBarang = PenjC_AddNewRow_txtKodeItem.Text.Trim
            .Satuanalt = PenjC_AddNewRow_ddlSatuan.SelectedItem.Value.Trim
            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                PenjC_AddNewRow_txtFaktor.Text = Format(.Faktor.Value, "#,##0.00")
            Else
                PenjC_AddNewRow_txtFaktor.Text = CStr(1D)
            End If
        End With
        oFaktor.Dispose()
        oFaktor = Nothing
    End Sub

    ''' <summary>
    ''' Fills the customer labels from the code, or clears them and shows the undefined caption when
    ''' the code is not found.
    ''' </summary>
    Private Sub _OpenCustomer()
        Dim oCustomer As New BussinessRules.customer
        With oCustomer
            .kdcustomer = txtKodeCustomer.Text

            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                lblNamaCustomer.Text = .nmcustomer.Value.Trim
                lblInformasiCustomer.Text = "Informasi Customer : " & lblNamaCustomer.Text
                lblAlamat.Text = .alamat.Value.Trim
                lblKota.Text = .kota.Value.Trim
                lblTelepon.Text = .telepon.Value.Trim
                lblFax.Text = .faximili.Value.Trim
                lblKodePos.Text = .kodepos.Value.Trim
                lblContact.Text = .cperson.Value.Trim
            Else
                lblNamaCustomer.Text = String.Empty
                lblInformasiCustomer.Text = "Informasi customer: undefined"
                lblAlamat.Text = String.Empty
                lblKota.Text = String.Empty
                lblTelepon.Text = String.Empty
                lblFax.Text = String.Empty
                lblKodePos.Text = String.Empty
                lblContact.Text = String.Empty
            End If
        End With
        oCustomer.Dispose()
        oCustomer = Nothing
    End Sub

    ''' <summary>
    ''' Only the warehouse name label is refreshed; the location list is handled by callers.
    ''' </summary>
    Private Sub _OpenGudang()
        Dim oGudang As New BussinessRules.gudang
        With oGudang
            .KdGudang = Trim(txtKodeGudang.Text)
            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                lblNamaGudang.Text = Trim(.NmGudang.Value)
            Else
                lblNamaGudang.Text = String.Empty
            End If
        End With
        oGudang.Dispose()
        oGudang = Nothing
    End Sub

#End Region

#Region " Grid Handlers "
    ' these functions are to extended the functionality of the datagrid
    ' including add sort, update, and delete functionality

    Private Sub gridPenjC_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridPenjC.SortCommand

        '-- determine the sort expression for the grid
        Dim sortExp As String = Session("SortExp")
        ' The sort state lives in Session, so it persists across postbacks.
        Dim sortDir As String = Session("SortDir")

        '-- check from the session to determine on which column to sort

        If sortExp <> e.SortExpression Then

            ' A new column always starts ascending; clicking the same column again toggles the
            ' direction.
            sortExp = e.SortExpression
            sortDir = "asc"

        Else

            If sortDir = "asc" Then

                sortDir = "desc"

            Else

                sortDir = "asc"

            End If

        End If

        '-- save into the session for the next use
        Session("SortExp") = sortExp
        Session("SortDir") = sortDir

        ' Passes a sort string such as "qty asc" that DataView.Sort accepts.
        BindDataGrid(sortExp & " " & sortDir)
    End Sub


    Private Sub BindDataGrid(ByVal sortExpression As String)
        ' Get the DataView from Session
        Dim dv As DataView = CType(Session("DictatedDV"), DataView)


        ' Set the sort column and sort order
        '
        If sortExpression.Length > 0 Then
            ' The DataView stored by UpdateViewGridPenjC is sorted in place, so the grid shows the
            ' rows as of the last refresh, not fresh data.
            dv.Sort = sortExpression

            ' Save to Session
            Session("DictatedDV") = dv

        End If


        ' Bind to the grid
        '
        gridPenjC.DataSource = dv
        gridPenjC.DataBind()

    End Sub


    Private Sub btnRightPanelPrint_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnRightPanelPrint.Click

        ' Only the "ctkPenjualanSubs" option is handled; any other selection does nothing.
        Select Case rdbCetakan.SelectedValue
            Case "ctkPenjualanSubs"
                Dim myReport As New DRAVANIX.Common.BussinessRules.MyReport
                With myReport
                    .ReportCode = "89010"
                    .AddParameters(txtNoBukti.Text.Trim, False)
                    ' The report takes the document number as its parameter, and the preview URL
                    ' from the report object is written straight into the response.
                    Response.Write(.UrlPrintPreview(Context.Request.Url.Host, "pharmacy"))
                End With
                myReport.Dispose()
                myReport = Nothing
        End Select

    End Sub


#End Region

#End Region

End Class
End Namespace
