Imports System.Web.UI.WebControls

Imports DRAVANIX.Common
Imports DRAVANIX.Common.BussinessRules
Imports DRAVANIX.BussinessRules

Namespace Web.secure.transaksi.Farmasi.Pembelian.PurchaseRequest
''' <summary>
''' Page code for one document made of a permintaanHD header and its permintaanDT detail rows. The
''' header fields sit at the top of the page, and the detail rows show in gridPermintaan. A side
''' panel adds or edits one detail row at a time. The CSSToolbar saves, deletes, navigates and voids
''' the header. Field values here last only for a single request, so every handler recomputes what
''' it needs.
''' </summary>
Public Class pr
    Inherits PageBase


#Region " Private Variables "
    Private _searchKey As Boolean
    Private _currentBrowseType As String
    ''' <summary>
    ''' Set to True only by the toolbar Save button, which passes it to _save as the posting flag.
    ''' </summary>
    Private _post As Boolean
    ''' <summary>
    ''' Filled from the unit list when the user changes the unit, just before _PilihSatuan reprices
    ''' the row.
    ''' </summary>
    Private _satuan As String
    Private _kdbarang As String
    ''' <summary>
    ''' Default lokasi that prepareScreen tries to select; it starts empty on every request because
    ''' the page object is rebuilt each time.
    ''' </summary>
    Private _kdlokasi As String = String.Empty
    ''' <summary>
    ''' Default gudang code that prepareScreen writes into txtKodeGudang; it is empty on each new
    ''' request.
    ''' </summary>
    Private _kdgudang As String = String.Empty
    Private diskon As Double = 0
    ''' <summary>
    ''' Conversion factor of the item's Satuanbs unit, from _OpenFaktorSatuanBs. It is the divisor
    ''' for hrgTender prices, and zero means no factor row was found.
    ''' </summary>
    Private _faktorSatuanbs As Double = 0

    ''' <summary>
    ''' Used three ways: the access check in Page_Load, the toolbar MenuID, and the AllowEdit checks
    ''' that decide which buttons show.
    ''' </summary>
    Private MODULE_ID As String = "82102"

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

#End Region

#Region " Page Event "
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        ' CODEGEN: This method call is required by the Web Form Designer
        ' Do not modify it using the code editor.
        '
        InitializeComponent()

    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The page's default property is checked with this module id; users without access get an
        ' exception before anything renders.
        If Not Me(MODULE_ID) Then
            Throw New Exception("ACCESS DENIED<br/>You might not have permission to view this directory or page.<br/>If you believe you should be able to view this directory or page, please contact your System Administrator.")
        End If

        ' Everything below runs only on the first request. Postbacks rely on control state and on
        ' the event handlers instead.
        If Me.IsPostBack Then Exit Sub


        Me.CSSToolbar.UserGroupID = Me.LoggedOnUserGroupID
        Me.CSSToolbar.MenuID = MODULE_ID.Trim

        setToolbarVisibleButton()


        CommonFunction.ShowPanel(panelHeader, True)
        CommonFunction.ShowPanel(panelPermintaanAddNewRow, False)
        CommonFunction.ShowPanel(pnlPosting, False)
        ' prepareScreen blanks txtNoBukti, so the ID from the query string is written afterwards
        ' and then opened as the current record.
        Dim isSuccess As Boolean = ReadQueryString()
        If isSuccess Then
            prepareScreen()
            txtNoBukti.Text = Trim(Request.QueryString("ID"))
            _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
        Else
            prepareScreen()
        End If

        ' Client-side lookup dialogs and key hooks write the chosen code back into these
        ' textboxes; their TextChanged handlers then load the related data.
        lBtnNoBukti.Attributes.Add("OnClick", "ShowDialogPermintaanBarang('" & txtNoBukti.ClientID & "');")
        txtNoBukti.Attributes.Add("OnKeyDown", "HookKeyCode(" & "urlbnominta,document.getElementById('" & txtNoBukti.ClientID & "').value" & ",'" & txtNoBukti.ClientID & "','NoMinta');")
        lbtnKodeGudang.Attributes.Add("OnClick", "ShowDialogGudang('" & txtKodeGudang.ClientID & "');")
        txtKodeGudang.Attributes.Add("OnKeyDown", "HookKeyCode(" & "urlbgudang,document.getElementById('" & txtKodeGudang.ClientID & "').value" & ",'" & txtKodeGudang.ClientID & "','Kode');")
        ' When the kdsuppmtx setting is "1", the supplier dialog gets the item code typed in the
        ' row panel as well. Any other value uses the unfiltered supplier dialog.
        If Methods.GetSettingParameter("kdsuppmtx", HisConfiguration.AppId) = "1" Then
            lbtnKodeSupplier.Attributes.Add("OnClick", "ShowDialogSupplierMatrikItem('" & Permintaan_AddNewRow_txtKodeSupplier.ClientID & "',document.getElementById('" & Permintaan_AddNewRow_txtKodeItem.ClientID & "').value);")
        Else
            lbtnKodeSupplier.Attributes.Add("OnClick", "ShowDialogSupplierSome('" & Permintaan_AddNewRow_txtKodeSupplier.ClientID & "');")
        End If
        lBtnKodeItem.Attributes.Add("OnClick", "ShowDialogItem('" & Permintaan_AddNewRow_txtKodeItem.ClientID & "');")
        Permintaan_AddNewRow_txtKodeItem.Attributes.Add("OnKeyDown", "HookKeyCode(" & "urlbitem,document.getElementById('" & Permintaan_AddNewRow_txtKodeItem.ClientID & "').value" & ",'" & Permintaan_AddNewRow_txtKodeItem.ClientID & "','Kode');")
        ' The confirmation script's return value decides whether the unposting postback goes
        ' ahead.
        btnUnposting.Attributes.Add("OnClick", "return dlgUnpostData();")

        Me.DataBind()
    End Sub
    
    ''' <summary>
    ''' Changing the gudang refills the lokasi list for that gudang and refreshes the gudang name
    ''' label.
    ''' </summary>
    Private Sub txtKodeGudang_TextChanged(ByVal Sender As Object, ByVal e As System.EventArgs) Handles txtKodeGudang.TextChanged
        CommonFunction.SetDropDownLisToLokasi(Me.ddlLokasi, txtKodeGudang.Text.Trim, False)
        _openGudang()
    End Sub

    ''' <summary>
    ''' Typing or picking a document number hides the row panel and loads that header with its
    ''' detail rows.
    ''' </summary>
    Private Sub txtNoBukti_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNoBukti.TextChanged
        CommonFunction.ShowPanel(panelPermintaanAddNewRow, False)
        _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
    End Sub

    ''' <summary>
    ''' A non-empty item code loads the item's unit, price, discount and supplier defaults; clearing
    ''' the code resets the whole row panel.
    ''' </summary>
    Private Sub Permintaan_AddNewRow_txtKodeItem_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Permintaan_AddNewRow_txtKodeItem.TextChanged
        If Len(Permintaan_AddNewRow_txtKodeItem.Text) > 0 Then
            _OpenItem(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
        Else
            Me.clearAddNewRow()
        End If
    End Sub

    Private Sub Permintaan_AddNewRow_txtKodeSupplier_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Permintaan_AddNewRow_txtKodeSupplier.TextChanged
        _openSupplier(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
    End Sub

    ''' <summary>
    ''' Handles the grid's row buttons. Commands are told apart by CommandName.
    ''' </summary>
    Private Sub gridPermintaan_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles gridPermintaan.ItemCommand
        Debug.WriteLine(e.CommandName)
        Select Case e.CommandName
            Case "_AddNewRow"
                CommonFunction.ShowPanel(panelPermintaanAddNewRow, True)
                clearAddNewRow()
            ' The row's Guid data key goes into the hidden counter textbox, because
            ' _deletePermintaan takes the row key from there.
            Case "__delete"
                Dim _lblKdItem As Label = e.Item.FindControl("_lblKodeItem")

                Permintaan_AddNewRow_txtCounter.Text = CType(Me.gridPermintaan.DataKeys(e.Item.ItemIndex), Guid).ToString()
                If Not _lblKdItem Is Nothing Then
                    Me._deletePermintaan(_lblKdItem.Text)
                End If

            ' Copies the clicked row into the side panel for editing. Keeping its Guid in the
            ' counter makes AddNewPermintaan update this row rather than insert a new one.
            Case "Edit"

                CommonFunction.ShowPanel(panelPermintaanAddNewRow, True)

                Dim _lblKodeSupplier As Label = e.Item.FindControl("_lblKodeSupplier")
                Dim _lblNamaSupplier As Label = e.Item.FindControl("_lblNamaSupplier")
                Dim _lblKodeItem As Label = e.Item.FindControl("_lblKodeItem")
                Dim _lblNamaItem As Label = e.Item.FindControl("_lblNamaItem")
                Dim _lblKuantitas As Label = e.Item.FindControl("_lblKuantitas")
                Dim _lblSatuan As Label = e.Item.FindControl("_lblSatuan")
                Dim _lblFaktor As Label = e.Item.FindControl("_lblFaktor")
                Dim _lblHarga As Label = e.Item.FindControl("_lblHarga")
                Dim _lblDiskon As Label = e.Item.FindControl("_lblDiskon")
                Dim _lblSubTotal As Label = e.Item.FindControl("_lblSubTotal")

                Permintaan_AddNewRow_txtCounter.Text = CType(Me.gridPermintaan.DataKeys(e.Item.ItemIndex), Guid).ToString()
                Permintaan_AddNewRow_txtKodeItem.Text = Trim(_lblKodeItem.Text)
                ' The unit list must be filled before SelectListItem below can select the row's
                ' saved unit.
                loadSatuanItem(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
                ' The item code is locked while editing, so the edit cannot move the row to
                ' another item.
                Permintaan_AddNewRow_txtKodeItem.Enabled = False
                ' The supplier can still be chosen only when the saved row has none; a row that
                ' already has a supplier keeps it locked.
                If Trim(_lblKodeSupplier.Text) = String.Empty Then
                    Permintaan_AddNewRow_txtKodeSupplier.Enabled = True
                Else
                    Permintaan_AddNewRow_txtKodeSupplier.Enabled = False
                    Permintaan_AddNewRow_txtKodeSupplier.Text = Trim(_lblKodeSupplier.Text)
                    Permintaan_AddNewRow_lblNamaSupplier.Text = Trim(_lblNamaSupplier.Text)
                End If
                Permintaan_AddNewRow_lblNamaItem.Text = Trim(_lblNamaItem.Text)
                Permintaan_AddNewRow_txtKuantitas.Text = Trim(_lblKuantitas.Text)
                Permintaan_AddNewRow_txtharga.Text = Trim(_lblHarga.Text)
                Permintaan_AddNewRow_txtFaktor.Text = Trim(_lblFaktor.Text)
                Permintaan_AddNewRow_txtDiskon.Text = Trim(_lblDiskon.Text)

                Permintaan_AddNewRow_txtharga.Enabled = True
                Permintaan_AddNewRow_txtDiskon.Enabled = True

                CommonFunction.SelectListItem(Me.Permintaan_AddNewRow_ddlSatuan, Trim(_lblSatuan.Text))

                ' The item's on-order quantity and jenis name are read fresh from inventoryItem,
                ' since the grid row does not carry them.
                Dim objBR As New DRAVANIX.BussinessRules.inventoryItem
                With objBR
                    .KdBarang = Trim(Permintaan_AddNewRow_txtKodeItem.Text)
                    If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                        Permintaan_AddNewRow_txtOPO.Text = Format(.Qtyoo.Value, "#,##0.00")
                        Permintaan_AddNewRow_txtJenisitem.Text = CommonFunction.GetNmUserFromSTDFIELDDT("JNITEMFM", .Jenis.ToSqlString)

                    End If
                End With
        End Select
    End Sub

    ''' <summary>
    ''' Closes the row panel and drops any unsaved entry in it.
    ''' </summary>
    Private Sub Permintaan_btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Permintaan_btnDone.Click
        CommonFunction.ShowPanel(panelPermintaanAddNewRow, False)
        clearAddNewRow()
    End Sub

    Private Sub Permintaan_btnAddNewRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Permintaan_btnAddNewRow.Click
        Me.Page.Validate()
        If Not Me.Page.IsValid Then
            Exit Sub
        End If
        ' Before a row is saved, the user group must be allowed to work on the chosen gudang and
        ' lokasi under the "FM_" prefix; otherwise a message names both and nothing is written.
        If Not Methods.OtorisasiUserGroupGudangLokasi(LoggedOnUserGroupID.Trim, txtKodeGudang.Text.Trim, ddlLokasi.SelectedItem.Value.Trim, "FM_") Then
            CommonFunction.MsgBox(Me, "Anda Tidak Memiliki Otorisasi Untuk Melakukan Transaksi Di Gudang " & Me.lblNamaGudang.Text.Trim & " dan Lokasi " & Me.ddlLokasi.SelectedItem.Text.Trim)
            Exit Sub
        End If

        AddNewPermintaan()
    End Sub


    ''' <summary>
    ''' ItemCreated runs whenever rows are built, including when the grid is rebuilt on postback.
    ''' Each data row's delete button gets a confirmation, and returning false cancels the postback.
    ''' </summary>
    Private Sub gridPermintaan_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridPermintaan.ItemCreated
        Select Case e.Item.ItemType
            Case ListItemType.Item, ListItemType.AlternatingItem
                Dim btnDelete As ImageButton = CType(e.Item.FindControl("__ibtnDelete"), ImageButton)
                If Not btnDelete Is Nothing Then
                    btnDelete.Attributes.Add("OnClick", "javascript:return dlgDeleteRecordInGrid();")
                End If
        End Select
    End Sub

    ''' <summary>
    ''' A new unit triggers a reprice of the row through _PilihSatuan.
    ''' </summary>
    Private Sub Permintaan_AddNewRow_ddlSatuan_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Permintaan_AddNewRow_ddlSatuan.SelectedIndexChanged
        _satuan = Permintaan_AddNewRow_ddlSatuan.SelectedItem.Value.Trim
        _kdbarang = Permintaan_AddNewRow_txtKodeItem.Text.ToString()
        _PilihSatuan(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
    End Sub

    ''' <summary>
    ''' Shares _void with the toolbar Void button.
    ''' </summary>
    Private Sub btnUnposting_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUnposting.Click
        _void()
    End Sub

#End Region

#Region " Printing "
    Private Sub btnRightPanelPrint_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnRightPanelPrint.Click
        ' Only the "ctkCetakPR" choice prints. It asks MyReport for report code 89001 with the
        ' document number as its single parameter and writes the preview output into the response.
        Select Case rdbCetakan.SelectedValue
            Case "ctkCetakPR"
                Dim objReport As New DRAVANIX.Common.BussinessRules.MyReport
                With objReport
                    .ReportCode = "89001"
                    .AddParameters(txtNoBukti.Text.Trim, False)
                    Response.Write(.UrlPrintPreview(Context.Request.Url.Host, "medicalrecord"))
                End With
                objReport.Dispose()
                objReport = Nothing
            Case Else
        End Select
    End Sub
#End Region

#Region " Toolbar "


    ''' <summary>
    ''' Void and Print start hidden. Save, Approve and Delete follow AllowEdit for this module.
    ''' _Open changes this for posted documents.
    ''' </summary>
    Private Sub setToolbarVisibleButton()
        With Me.CSSToolbar
            .VisibleButton(CSSToolbarItem.tidVoid) = False
            .VisibleButton(CSSToolbarItem.tidPrint) = False
            .VisibleButton(CSSToolbarItem.tidSave) = Me.AllowEdit(MODULE_ID.Trim)
            .VisibleButton(CSSToolbarItem.tidApprove) = Me.AllowEdit(MODULE_ID.Trim)
            .VisibleButton(CSSToolbarItem.tidDelete) = Me.AllowEdit(MODULE_ID.Trim)
        End With
    End Sub

    Private Sub mdlToolbar_commandBarClick(ByVal sender As Object, ByVal e As CSSToolbarItem) Handles CSSToolbar.CSSToolbarItemClick
        Select Case e
            ' Save calls _save with the posting flag True, and Approve calls _save with its
            ' default of False.
            Case CSSToolbarItem.tidSave
                _post = True
                _save(_post)
            Case CSSToolbarItem.tidVoid
                _void()
            Case CSSToolbarItem.tidDelete
                _deleteNoBukti()
            ' New hides the row panel and resets the header to a blank document.
            Case CSSToolbarItem.tidNew
                CommonFunction.ShowPanel(panelPermintaanAddNewRow, False)
                prepareScreen()
            ' Next and Previous use the current document number as the anchor for
            ' permintaanHD.SelectOne. If nothing lies in that direction, _Open leaves the screen
            ' as it is.
            Case CSSToolbarItem.tidNext
                CommonFunction.ShowPanel(panelPermintaanAddNewRow, False)
                clearAddNewRow()
                _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.NextRecord)
            Case CSSToolbarItem.tidPrevious
                CommonFunction.ShowPanel(panelPermintaanAddNewRow, False)
                clearAddNewRow()
                _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.PreviousRecord)
            Case CSSToolbarItem.tidApprove
                _save()
        End Select
    End Sub

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Returns True only when the ID query value is non-blank; a missing parameter trims to an
    ''' empty string and gives False.
    ''' </summary>
    Private Function ReadQueryString() As Boolean
        Dim IDSent As String
        IDSent = Request.QueryString("ID")
        Return (Len(Trim(IDSent)) > 0)

    End Function

    ''' <summary>
    ''' Resets the header for a new document, dated now and timed as HH:mm. The gudang is set first
    ''' so that the lokasi list can be built for it before the default lokasi is selected. The grid
    ''' is refreshed for the blank number, and columns 0 and 1 are shown again after a posted
    ''' document hid them.
    ''' </summary>
    Private Sub prepareScreen()
        txtNoBukti.Text = String.Empty
        txtKodeGudang.Text = Trim(_kdgudang)
        _openGudang()
        txtKeterangan.Text = String.Empty
        chkPosting.Checked = False
        lblTotal.Text = "0.00"
        lblDiskon.Text = "0.00"
        lblTotalAftDisc.Text = "0.00"
        cal.selectedDate = DateTime.Now
        txtJamMinta.Text = Format(DateTime.Now, "HH:mm")

        CommonFunction.SetDropDownLisToLokasi(Me.ddlLokasi, txtKodeGudang.Text.Trim, False)
        CommonFunction.SelectListItem(Me.ddlLokasi, Trim(_kdlokasi))

        clearAddNewRow()
        UpdateViewGridPermintaan()
        gridPermintaan.Columns(0).Visible = True
        gridPermintaan.Columns(1).Visible = True
        CommonFunction.ShowPanel(pnlPosting, False)
        setToolbarVisibleButton()
        CommonFunction.Focus(Me, txtNoBukti.ClientID)
    End Sub

    ''' <summary>
    ''' Resets the side panel to defaults, with quantity 0.00 and factor 1.00. The add button is
    ''' enabled only while the loaded document is not posted, so posted documents cannot gain rows.
    ''' </summary>
    Private Sub clearAddNewRow()
        Permintaan_AddNewRow_txtCounter.Text = String.Empty
        Permintaan_AddNewRow_txtKodeSupplier.Text = String.Empty
        Permintaan_AddNewRow_txtKodeSupplier.Enabled = True
        Permintaan_AddNewRow_lblNamaSupplier.Text = String.Empty
        Permintaan_AddNewRow_txtKodeItem.Text = String.Empty
        Permintaan_AddNewRow_txtKodeItem.Enabled = True
        Permintaan_AddNewRow_lblNamaItem.Text = String.Empty
        Permintaan_AddNewRow_ddlSatuan.Items.Clear()
        Permintaan_AddNewRow_txtKuantitas.Text = "0.00"
        Permintaan_AddNewRow_txtFaktor.Text = "1.00"
        Permintaan_AddNewRow_txtharga.Text = "0.00"
        Permintaan_AddNewRow_txtharga.Enabled = True
        Permintaan_AddNewRow_txtDiskon.Enabled = True
        Permintaan_AddNewRow_txtDiskon.Text = "0.00"
        Permintaan_AddNewRow_txtOPO.Text = "0.00"
        Permintaan_AddNewRow_txtJenisitem.Text = String.Empty
        If chkPosting.Checked = False Then
            Permintaan_btnAddNewRow.Enabled = True
        Else
            Permintaan_btnAddNewRow.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Loads a header by number and direction. If Max is non-blank it is used as the key instead of
    ''' txtNoBukti, which lets _save reopen a newly generated number.
    ''' </summary>
    Private Sub _Open(ByVal recStatus As DRAVANIX.BussinessRules.DRAVANIXRecStatus, Optional ByVal Max As String = "")

        Dim objBR As New DRAVANIX.BussinessRules.permintaanHD
        With objBR
            If Len(Trim(Max)) = 0 Then
                .nominta = txtNoBukti.Text
            Else
                .nominta = Trim(Max)
            End If
            ' Found: the header fields are filled. The gudang comes before the lokasi list, and
            ' the list is built before the stored lokasi is selected.
            If .SelectOne(recStatus).Rows.Count > 0 Then
                txtNoBukti.Text = .nominta.Value
                cal.selectedDate = .tglminta.Value.Date
                txtJamMinta.Text = .Jamminta.Value
                txtKodeGudang.Text = .kdgudang.Value
                CommonFunction.SetDropDownLisToLokasi(Me.ddlLokasi, Trim(txtKodeGudang.Text), False)
                _openGudang()
                CommonFunction.SelectListItem(Me.ddlLokasi, Trim(.kdlokasi.Value))
                chkPosting.Checked = .posting.Value
                txtKeterangan.Text = .keterangan.Value.Trim
                ' A posted document becomes read-only. The add button and grid columns 0 and 1 are
                ' hidden, pnlPosting shows, and Void is the only editing button left.
                If chkPosting.Checked Then
                    Permintaan_btnAddNewRow.Enabled = False
                    gridPermintaan.Columns(0).Visible = False
                    gridPermintaan.Columns(1).Visible = False
                    CommonFunction.ShowPanel(pnlPosting, True)
                    With Me.CSSToolbar
                        .VisibleButton(CSSToolbarItem.tidApprove) = False
                        .VisibleButton(CSSToolbarItem.tidSave) = False
                        .VisibleButton(CSSToolbarItem.tidDelete) = False
                        .VisibleButton(CSSToolbarItem.tidVoid) = True
                    End With
                Else
                    Permintaan_btnAddNewRow.Enabled = True
                    gridPermintaan.Columns(0).Visible = True
                    gridPermintaan.Columns(1).Visible = True
                    CommonFunction.ShowPanel(pnlPosting, False)
                    setToolbarVisibleButton()
                End If
            ElseIf Not recStatus = DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord Then
                Exit Sub
            Else
                ' No header matches the typed number, so the header is blanked but the grid is
                ' still refreshed below.
                txtNoBukti.Text = String.Empty
                txtKodeGudang.Text = String.Empty
                lblNamaGudang.Text = String.Empty
                ddlLokasi.Items.Clear()
                chkPosting.Checked = False
                txtKeterangan.Text = String.Empty
                cal.selectedDate = DateTime.Now
                setToolbarVisibleButton()

                gridPermintaan.Columns(0).Visible = True
                gridPermintaan.Columns(1).Visible = True
                CommonFunction.ShowPanel(pnlPosting, False)
            End If
        End With
        objBR.Dispose()
        objBR = Nothing
        ' Re-evaluates the page's data-binding expressions before the grid is rebound with this
        ' document's rows.
        Me.Page.DataBind()
        UpdateViewGridPermintaan()
       
    End Sub

    ''' <summary>
    ''' Does nothing for a blank number. Detail rows are removed first, then the header. The screen
    ''' resets only when the header Delete reports success.
    ''' </summary>
    Private Sub _deleteNoBukti()
        If Len(txtNoBukti.Text.Trim) = 0 Then Exit Sub
        _deleteAllPermintaan()

        Dim objBR As New DRAVANIX.BussinessRules.permintaanHD
        With objBR
            .nominta = Trim(txtNoBukti.Text)
            If .Delete() Then
                prepareScreen()
            End If
        End With
        objBR.Dispose()
        objBR = Nothing

    End Sub

    ''' <summary>
    ''' Writes the header from the screen. First it checks page validity and the gudang/lokasi
    ''' authorization, and it stops quietly or with a message if either fails.
    ''' </summary>
    Private Sub _save(Optional ByVal fposting As Boolean = False, Optional ByVal fpostingtrm As Boolean = False)


        Me.Page.Validate()
        If Not Me.Page.IsValid Then

            Exit Sub
        End If
        If Not Methods.OtorisasiUserGroupGudangLokasi(LoggedOnUserGroupID.Trim, txtKodeGudang.Text.Trim, ddlLokasi.SelectedItem.Value.Trim, "FM_") Then
            CommonFunction.MsgBox(Me, String.Concat("Anda Tidak Memiliki Otorisasi Untuk Melakukan Transaksi Di Gudang ", Me.lblNamaGudang.Text.Trim, " dan Lokasi ", ddlLokasi.SelectedItem.Text.Trim))
            Exit Sub
        End If


        Dim strNoBukti As String = ""
        Dim yy As Integer = 1
        Dim objBR As New DRAVANIX.BussinessRules.permintaanHD

        Dim found As Boolean = False


        With objBR
            .nominta = txtNoBukti.Text
            ' The existence check uses the typed number as it stands and decides between Update
            ' and Insert below.
            found = .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0

            ' A blank number gets a new one from the header object's default property for the
            ' current time. strNoBukti keeps it so the record can be reopened afterwards.
            If Len(Trim(txtNoBukti.Text)) = 0 Then
                strNoBukti = objBR(DateTime.Now).Value
                .nominta = Trim(strNoBukti)
            Else
                .nominta = Trim(txtNoBukti.Text)
            End If
            .tglminta = cal.selectedDate
            .Jamminta = txtJamMinta.Text.Trim
            ' fposting is True only from the toolbar Save; calls from Approve and AddNewPermintaan
            ' store False.
            .posting = fposting
            .kdgudang = Trim(txtKodeGudang.Text)
            .kdlokasi = Trim(Me.ddlLokasi.SelectedItem.Value)
            If Not fposting Then
                .posting = False
            End If


            .keterangan = txtKeterangan.Text.Trim
            .updater = LoggedOnUserID
            .lupdate1 = DateTime.Now
            If found Then
                .Update()
            Else
                .Insert()
            End If
        End With
        objBR.Dispose()
        objBR = Nothing

        ' strNoBukti is empty when the number was typed, so _Open falls back to txtNoBukti. For a
        ' new document it holds the generated number, which _Open then writes into txtNoBukti.
        _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord, strNoBukti)
    End Sub

    ''' <summary>
    ''' Reverses posting unless the document is already referenced by pesananDT rows. In that case a
    ''' message names the document and the Nopesan of the row read, and nothing changes.
    ''' </summary>
    Private Sub _void()
        If Len(Trim(txtNoBukti.Text)) = 0 Then Exit Sub

        Dim objBRDt As New DRAVANIX.BussinessRules.pesananDT
        Dim sqldtDt As DataTable
        With objBRDt
            .nominta = txtNoBukti.Text.Trim()
            sqldtDt = .SelectByNominta(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)

            Dim foundDt As DataRow() = sqldtDt.Select

            If (foundDt.Length > 0) Then
                CommonFunction.MsgBox(Me, "Maaf, PR: " & .nominta.Value.Trim() & " sudah diproses menjadi PO: " & .Nopesan.Value.Trim())
                objBRDt.Dispose()
                objBRDt = Nothing

            Else
                ' No pesananDT rows exist, so the header's posting status is updated. The reopen
                ' makes the toolbar, grid columns and add button follow the stored flag.
                Dim objBR As New DRAVANIX.BussinessRules.permintaanHD
                With objBR
                    .nominta = txtNoBukti.Text.Trim()
                    .UpdateStatusPosting()
                End With
                objBR.Dispose()
                objBR = Nothing

                objBRDt.Dispose()
                objBRDt = Nothing

                _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
            End If
        End With
    End Sub

    ''' <summary>
    ''' The row key comes from the hidden counter textbox set by the grid's delete command and is
    ''' parsed as a Guid. The panel is cleared and the grid reloaded afterwards.
    ''' </summary>
    Private Sub _deletePermintaan(ByVal ItemID As String)
        Dim objBR As New DRAVANIX.BussinessRules.permintaanDT
        With objBR
            .nominta = txtNoBukti.Text
            .Counter = New System.Data.SqlTypes.SqlGuid(Permintaan_AddNewRow_txtCounter.Text)
            .Delete()
        End With
        objBR.Dispose()
        objBR = Nothing
        clearAddNewRow()
        UpdateViewGridPermintaan()
    End Sub

    ''' <summary>
    ''' Removes every detail row of the current number. _deleteNoBukti calls it before deleting the
    ''' header.
    ''' </summary>
    Private Sub _deleteAllPermintaan()
        Dim objBR As New DRAVANIX.BussinessRules.permintaanDT
        With objBR
            .nominta = Trim(txtNoBukti.Text)
            .DeleteByNoMinta()
        End With
        objBR.Dispose()
        objBR = Nothing

    End Sub

    ''' <summary>
    ''' Saves the side panel as a detail row. _CekPerItem throws on a duplicate item, which stops
    ''' everything before any write. _save then makes sure the header exists and that txtNoBukti
    ''' holds its number, possibly a newly generated one, before the detail row uses it.
    ''' </summary>
    Private Sub AddNewPermintaan(Optional ByVal fpostingdt As Boolean = False)
        Me.Page.Validate()
        If Not Me.Page.IsValid Then

            Exit Sub
        End If

        _CekPerItem()
        _save()

        Dim objBR As New DRAVANIX.BussinessRules.permintaanDT
        Dim IsAddNew As Boolean = False
        Dim found As Boolean = False
        Dim success As Boolean = False

        With objBR
            .nominta = Trim(txtNoBukti.Text)
            ' A blank counter means a new row. Otherwise the Guid is looked up, and the row is
            ' updated only if it still exists; if not, it is inserted.
            If Len(Trim(Permintaan_AddNewRow_txtCounter.Text)) = 0 Then
                found = False
            Else
                .Counter = New System.Data.SqlTypes.SqlGuid(Trim(Permintaan_AddNewRow_txtCounter.Text))
                found = .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0
            End If

            .nominta = Trim(txtNoBukti.Text)
            .KdSupplier = Trim(Permintaan_AddNewRow_txtKodeSupplier.Text)
            .Kdbarang = Trim(Permintaan_AddNewRow_txtKodeItem.Text)
            .Satuan = Trim(Permintaan_AddNewRow_ddlSatuan.SelectedItem.Value)
            ' CDbl and CDec read the formatted text by the current culture, so "1,250.00" gives
            ' 1250 where comma is the group separator.
            .Faktor = CDbl(Permintaan_AddNewRow_txtFaktor.Text)
            .Harga = CDec(Permintaan_AddNewRow_txtharga.Text)
            .qtyminta = CDbl(Permintaan_AddNewRow_txtKuantitas.Text)
            .diskonpc = CDbl(Permintaan_AddNewRow_txtDiskon.Text)
            .Deactivate = False
            .Approval = False
            .UsrUpdate = LoggedOnUserID
            If found Then
                .Counter = New System.Data.SqlTypes.SqlGuid(Permintaan_AddNewRow_txtCounter.Text)
                success = .Update()
            Else
                success = .Insert()
            End If
            ' The panel is cleared and the grid refreshed only on success; after a failure the
            ' entry stays in the panel so it can be tried again.
            If success Then
                UpdateViewGridPermintaan()
                clearAddNewRow()
            End If
        End With
        objBR.Dispose()
        objBR = Nothing

    End Sub
#End Region

#Region " Grid List Permintaan "
    ''' <summary>
    ''' Reloads the detail rows for the current number, adds a computed subtotal column, fills the
    ''' three total labels and binds the grid. The view is also kept in Session for sorting.
    ''' </summary>
    Private Sub UpdateViewGridPermintaan()
        Dim objBR As New DRAVANIX.BussinessRules.permintaanDT
        Dim sqlDt As DataTable

        Dim subtotal As Double = 0
        Dim totaldiskon As Double = 0
        Dim totallama As Double = 0

        With objBR
            .nominta = Trim(txtNoBukti.Text)
            sqlDt = .SelectByNoMinta(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
        End With
        objBR.Dispose()
        objBR = Nothing

        Dim ppnbrg As Boolean
        Dim newdiskonppn As Double

        sqlDt.Columns.Add("subtotal", GetType(Decimal))
        Dim found As DataRow() = sqlDt.Select
        If found.Length > 0 Then

            Dim i As Integer = 1
            lblTotal.Text = "0.00"
            lblDiskon.Text = "0.00"
            lblTotalAftDisc.Text = "0.00"

            Dim QtyMint, hargabru, diskonbrg As Double

            QtyMint = 0
            hargabru = 0
            diskonbrg = 0
            ' Each row's subtotal is qty × harga × (1 − diskonpc/100). For example, qty 10, harga
            ' 5,000 and diskon 10 give a gross of 50,000, a discount of 5,000 and a subtotal of
            ' 45,000. totallama adds up the net amounts and totaldiskon adds up the discounts.
            Do While i <= found.Length

                QtyMint = CDbl(found(i - 1)("qtyminta"))
                hargabru = CDbl(found(i - 1)("harga"))
                diskonbrg = CDbl(found(i - 1)("diskonpc"))
                totallama = totallama + (QtyMint * hargabru) * (1 - (diskonbrg / 100))
                totaldiskon = totaldiskon + (hargabru * QtyMint) * (diskonbrg / 100)

                subtotal = ((QtyMint * hargabru) * (1 - (diskonbrg / 100)))
                found(i - 1)("subTotal") = subtotal
                i = i + 1
            Loop
        End If

        ' newdiskonppn is fixed at 0, so newHrgbrgDiskon is 0 and the after-discount total equals
        ' totallama.
        ppnbrg = False
        newdiskonppn = 0

        Dim newHrgbrgDiskon As Double = 0
        Dim dblNewDiskPPN As Double = 0

        newHrgbrgDiskon = (totallama * newdiskonppn) / 100

        dblNewDiskPPN = totallama + newHrgbrgDiskon
        ' The first label shows net plus discount, which is the gross sum; in the example, 45,000
        ' + 5,000 shows 50,000.00.
        lblTotal.Text = Format(totallama + totaldiskon, "#,##0.00")
        lblDiskon.Text = Format(totaldiskon, "#,##0.00")
        lblTotalAftDisc.Text = Format(dblNewDiskPPN, "#,##0.00")
        gridPermintaan.DataSource = sqlDt.DefaultView
        gridPermintaan.DataBind()


        ' BindDataGrid sorts and rebinds this stored view, so sorting does not read the database
        ' again.
        Session("DictatedDV") = sqlDt.DefaultView
    End Sub

    ''' <summary>
    ''' Fills the side panel from an item code: name, units, factor, stock info, default supplier,
    ''' price, discount and a quantity of 1. Discontinued items (Disctn) clear the panel instead.
    ''' </summary>
    Private Sub _OpenItem(ByVal recStatus As DRAVANIX.BussinessRules.DRAVANIXRecStatus)

        If Len(Permintaan_AddNewRow_txtKodeItem.Text.Trim) = 0 Then
            clearAddNewRow()
            Exit Sub
        End If
        _faktorSatuanbs = 0

        Dim objBR As New DRAVANIX.BussinessRules.inventoryItem
        With objBR
            .KdBarang = Trim(Permintaan_AddNewRow_txtKodeItem.Text)
            If .SelectOne(recStatus).Rows.Count > 0 Then
                If .Disctn.Value Then
                    clearAddNewRow()
                    objBR.Dispose()
                    Exit Sub
                End If
                If Not recStatus = DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord Then
                    Permintaan_AddNewRow_txtKodeItem.Text = .KdBarang.Value
                End If

                Permintaan_AddNewRow_lblNamaItem.Text = .Nmdesc1.Value.Trim

                If Permintaan_AddNewRow_ddlSatuan.Items.Count > 0 Then Permintaan_AddNewRow_ddlSatuan.Items.Clear()
                ' The base-unit factor is read from the item code alone, so emptying the unit list
                ' just before does not affect it.
                _faktorSatuanbs = _OpenFaktorSatuanBs()

                Info_txtSatuan.Text = .Satuankc.Value.Trim
                Dim objItemROP As New DRAVANIX.BussinessRules.itemROP
                With objItemROP
                    .KdBarang = Permintaan_AddNewRow_txtKodeItem.Text.Trim
                    .KdGudang = txtKodeGudang.Text.Trim
                    .KdLokasi = ddlLokasi.SelectedItem.Value
                    ' The ROP text shows "Stokmin - Stokmax" for the selected gudang and lokasi,
                    ' or blank when no row exists.
                    If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                        Info_txtROP.Text = CStr(.Stokmin) & " - " & CStr(.Stokmax)

                    Else
                        Info_txtROP.Text = String.Empty
                    End If
                End With
                objItemROP.Dispose()

                Dim objBRQOHdesc1 As New DRAVANIX.BussinessRules.inventoryItem
                With objBRQOHdesc1
                    ' QOH is set only when a saldo row exists; otherwise the earlier text stays.
                    If .CountSaldoByGdLokasi(Me.Permintaan_AddNewRow_txtKodeItem.Text.Trim, Me.txtKodeGudang.Text.Trim, ddlLokasi.SelectedItem.Value).Rows.Count > 0 Then
                        Info_txtQOH.Text = CStr(.Saldo.Value)
                    End If
                End With
                objBRQOHdesc1.Dispose()
                Permintaan_AddNewRow_txtJenisitem.Text = CommonFunction.GetNmUserFromSTDFIELDDT("JNITEMFM", .Jenis.ToSqlString)

                ' The unit list is built, the item's Satuanbs unit is selected, and then
                ' _OpenFaktor reads the factor for that selection; _OpenFaktor exits when no unit
                ' is selected.
                CommonFunction.SetDropDownLisToSatuan(Permintaan_AddNewRow_ddlSatuan, Trim(Permintaan_AddNewRow_txtKodeItem.Text), False)
                CommonFunction.SelectListItem(Permintaan_AddNewRow_ddlSatuan, Trim(.Satuanbs.Value))

                _OpenFaktor(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)

                ' A default supplier is chosen before pricing so that the discount step below can
                ' use it.
                _OpenSupplierItem(Permintaan_AddNewRow_txtKodeItem.Text)

                ' Items whose tender value differs from the fldtender setting are priced from the
                ' item list prices. Otherwise the tender price is used and the supplier is locked.
                If Not Trim(.tender.Value) = Methods.GetSettingParameter("fldtender", HisConfiguration.AppId) Then

                    Permintaan_AddNewRow_txtKodeSupplier.Enabled = True

                    Dim Satuan As String = Permintaan_AddNewRow_ddlSatuan.SelectedItem.Value.Trim
                    ' The small unit (Satuankc) uses Hargadsr and Satuanbs uses Hargadsrb. Any
                    ' other unit uses Hargadsr times its factor, so Hargadsr 2,000 with factor 12
                    ' gives 24,000.00. If both unit names are equal, the first case wins.
                    Select Case Satuan
                        Case .Satuankc.Value.Trim
                            Permintaan_AddNewRow_txtharga.Text = Format(.Hargadsr.Value, "#,##0.00")
                        Case .Satuanbs.Value.Trim
                            Permintaan_AddNewRow_txtharga.Text = Format(.Hargadsrb.Value, "#,##0.00")
                        Case Else
                            Permintaan_AddNewRow_txtharga.Text = Format(CDbl(.Hargadsr.Value) * CDbl(Permintaan_AddNewRow_txtFaktor.Text), "#,##0.00")
                    End Select

                    ' Without a supplier the item's own Discount applies; with one, the supplier
                    ' discount table decides, and 0.00 is used when there is no match.
                    If Permintaan_AddNewRow_txtKodeSupplier.Text = String.Empty Then
                        Permintaan_AddNewRow_txtDiskon.Text = Format(.Discount.Value, "#,##0.00")
                    Else
                        _diskonsupplier(Permintaan_AddNewRow_txtKodeSupplier.Text, Permintaan_AddNewRow_txtKodeItem.Text)
                    End If

                Else

                    Permintaan_AddNewRow_txtKodeSupplier.Enabled = False
                    ' hrgTender is divided by the base factor to get a per-small-unit price, then
                    ' multiplied by the selected factor. hrgTender 120,000 with base factor 10
                    ' gives 12,000 per unit, and a factor of 10 gives 120,000.00. A zero base
                    ' factor gives 0.00 instead of dividing.
                    If _faktorSatuanbs = 0 Then
                        Permintaan_AddNewRow_txtharga.Text = "0.00"
                    Else
                        Permintaan_AddNewRow_txtharga.Text = Format((CDbl(.hrgTender.Value) / _faktorSatuanbs) * CDbl(Permintaan_AddNewRow_txtFaktor.Text), "#,##0.00")
                    End If
                    Permintaan_AddNewRow_txtDiskon.Text = Format(.discTender.Value, "#,##0.00")

                End If

                Permintaan_AddNewRow_txtKuantitas.Text = "1"
                Permintaan_AddNewRow_txtOPO.Text = Format(.Qtyoo.Value, "#,##0.00")



            ElseIf Not recStatus = DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord Then
                Exit Sub
            Else
                Permintaan_AddNewRow_lblNamaItem.Text = String.Empty
                Permintaan_AddNewRow_ddlSatuan.Items.Clear()
                Permintaan_AddNewRow_txtKuantitas.Text = "0.00"
                Permintaan_AddNewRow_txtharga.Text = "0.00"
                Permintaan_AddNewRow_txtDiskon.Text = "0.00"
                Permintaan_AddNewRow_txtOPO.Text = "0.00"
            End If

        End With

        objBR.Dispose()
        objBR = Nothing

    End Sub

    ''' <summary>
    ''' Reprices after a unit change, following the same tender and unit rules as _OpenItem without
    ''' touching supplier, discount or quantity.
    ''' </summary>
    Private Sub _PilihSatuan(ByVal recStatus As DRAVANIX.BussinessRules.DRAVANIXRecStatus)

        If Len(Trim(Permintaan_AddNewRow_txtKodeItem.Text)) = 0 Then Exit Sub
        _faktorSatuanbs = _OpenFaktorSatuanBs()

        Dim objBR As New DRAVANIX.BussinessRules.inventoryItem
        With objBR
            .KdBarang = Trim(Permintaan_AddNewRow_txtKodeItem.Text)
            If .SelectOne(recStatus).Rows.Count > 0 Then

                If Not recStatus = DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord Then
                    Permintaan_AddNewRow_txtKodeItem.Text = .KdBarang.Value
                End If

                ' The factor for the newly chosen unit must be in the textbox before the Case Else
                ' price and the tender price read it.
                _OpenFaktor(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
                If Not .tender.Value = Methods.GetSettingParameter("fldtender", HisConfiguration.AppId) Then

                    Dim Satuan As String
                    Satuan = Permintaan_AddNewRow_ddlSatuan.SelectedItem.Value.Trim
                    Select Case Satuan
                        Case .Satuankc.Value.Trim
                            Permintaan_AddNewRow_txtharga.Text = Format(.Hargadsr.Value, "#,##0.00")
                        Case .Satuanbs.Value.Trim
                            Permintaan_AddNewRow_txtharga.Text = Format(.Hargadsrb.Value, "#,##0.00")
                        Case Else
                            Permintaan_AddNewRow_txtharga.Text = Format(CDbl(.Hargadsr.Value) * CDbl(Permintaan_AddNewRow_txtFaktor.Text), "#,##0.00")
                    End Select


                Else
                    If _faktorSatuanbs = 0 Then
                        Permintaan_AddNewRow_txtharga.Text = "0.00"
                    Else
                        Permintaan_AddNewRow_txtharga.Text = Format((CDbl(.hrgTender.Value) / _faktorSatuanbs) * CDbl(Permintaan_AddNewRow_txtFaktor.Text), "#,##0.00")
                    End If
                End If


            End If

        End With

        objBR.Dispose()
        objBR = Nothing

    End Sub
    ''' <summary>
    ''' Writes the conversion factor for the item and the selected unit, falling back to opfaktor
    ''' (default 1) when no faktor row exists. Nothing happens without an item code or a selected
    ''' unit.
    ''' </summary>
    Private Sub _OpenFaktor(ByVal recStatus As DRAVANIX.BussinessRules.DRAVANIXRecStatus, Optional ByVal opfaktor As Double = 1)

        If Len(Trim(Permintaan_AddNewRow_txtKodeItem.Text)) = 0 Then Exit Sub
        If IsNothing(Permintaan_AddNewRow_ddlSatuan.SelectedItem) Then Exit Sub

        Dim objBR As New DRAVANIX.BussinessRules.faktor
        With objBR
            .KdBarang = Permintaan_AddNewRow_txtKodeItem.Text.Trim
            .Satuanalt = Permintaan_AddNewRow_ddlSatuan.SelectedItem.Value.Trim
            If .SelectOne(recStatus).Rows.Count > 0 Then
                Permintaan_AddNewRow_txtFaktor.Text = Format(.Faktor.Value, "#,##0.00")
            Else
                Permintaan_AddNewRow_txtFaktor.Text = opfaktor
            End If
        End With

        objBR.Dispose()
        objBR = Nothing

    End Sub

    ''' <summary>
    ''' Returns the factor of the item's Satuanbs unit. A blank item code returns 0, the default for
    ''' Double, and so does a missing faktor row.
    ''' </summary>
    Private Function _OpenFaktorSatuanBs() As Double
        If Len(Trim(Permintaan_AddNewRow_txtKodeItem.Text)) = 0 Then Exit Function
        Dim objBR As New DRAVANIX.BussinessRules.faktor
        Dim stsatuanbs As String
        With objBR
            Dim objInventoryItem As New DRAVANIX.BussinessRules.inventoryItem
            With objInventoryItem
                .KdBarang = Permintaan_AddNewRow_txtKodeItem.Text.Trim
                .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
                stsatuanbs = .Satuanbs.Value.Trim
            End With
            objInventoryItem.Dispose()
            .KdBarang = Permintaan_AddNewRow_txtKodeItem.Text.Trim
            .Satuanalt = stsatuanbs
            If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                _OpenFaktorSatuanBs = .Faktor.Value
            Else
                _OpenFaktorSatuanBs = 0
            End If
        End With
        objBR.Dispose()
        objBR = Nothing
    End Function

    ''' <summary>
    ''' Returns qtysisakcl from the first CekQtyOnOrder row, read through ProcessNull, or 0 when no
    ''' rows come back.
    ''' </summary>
    Private Function _QtyOnOrder() As Double
        Dim objBR As New DRAVANIX.BussinessRules.inventoryItem
        Dim qtyOnOrder As Double
        With objBR
            .KdBarang = Permintaan_AddNewRow_txtKodeItem.Text.Trim
            Dim dtInventoryItem As DataTable
            dtInventoryItem = .CekQtyOnOrder()
            Dim drFoundInventoryItem As DataRow() = dtInventoryItem.Select
            If drFoundInventoryItem.Length > 0 Then
                qtyOnOrder = ProcessNull.GetDouble(drFoundInventoryItem(0).Item("qtysisakcl"))
            Else
                qtyOnOrder = 0
            End If
        End With
        objBR.Dispose()
        objBR = Nothing
        Return qtyOnOrder
    End Function

    ''' <summary>
    ''' Rebuilds the unit list only when the item exists; for an unknown code the list stays as it
    ''' was.
    ''' </summary>
    Private Sub loadSatuanItem(ByVal recStatus As DRAVANIX.BussinessRules.DRAVANIXRecStatus)
        Dim objBR As New DRAVANIX.BussinessRules.inventoryItem
        With objBR
            .KdBarang = Trim(Permintaan_AddNewRow_txtKodeItem.Text)
            If .SelectOne(recStatus).Rows.Count > 0 Then
                If Permintaan_AddNewRow_ddlSatuan.Items.Count > 0 Then Permintaan_AddNewRow_ddlSatuan.Items.Clear()
                CommonFunction.SetDropDownLisToSatuan(Permintaan_AddNewRow_ddlSatuan, Trim(Permintaan_AddNewRow_txtKodeItem.Text), False)
            End If
        End With

        objBR.Dispose()
        objBR = Nothing
    End Sub

    ''' <summary>
    ''' Stops an item from appearing twice in one document. A blank document number skips the check,
    ''' because a new document has no saved rows yet.
    ''' </summary>
    Private Sub _CekPerItem()
        If Len(Trim(txtNoBukti.Text)) = 0 Then Exit Sub
        Dim objBRDt As New DRAVANIX.BussinessRules.permintaanDT
        Dim sqlDt As DataTable
        With objBRDt
            .nominta = Trim(txtNoBukti.Text)
            .Kdbarang = Trim(Permintaan_AddNewRow_txtKodeItem.Text)
            sqlDt = .SelectByKdBarang()
        End With
        objBRDt.Dispose()
        objBRDt = Nothing
        Dim found As DataRow() = sqlDt.Select

        If found.Length > 0 Then
            ' New row: when exactly one saved row already has this item, the loop throws on its
            ' first pass and the exception message is shown to the user.
            If Len(Trim(Permintaan_AddNewRow_txtCounter.Text)) = 0 Then
                If found.Length < 2 Then
                    Dim itemIndex As Integer = 1
                    Do While itemIndex <= found.Length
                        Throw New Exception("Anda telah memasukkan Item Permintaan Pembelian untuk Kode Item ini!")
                        itemIndex = itemIndex + 1
                    Loop
                End If
            Else
                ' Edited row: any saved row with this item and a different counter throws. Editing
                ' row A for item X while row B also holds X is rejected.
                Dim xx As Integer = 1
                Dim Countr As String = String.Empty
                Do While xx <= found.Length
                    Countr = found(xx - 1)("counter").ToString

                    If Not Countr = Trim(Permintaan_AddNewRow_txtCounter.Text) Then
                        Throw New Exception("Anda telah memasukkan Item Permintaan Pembelian untuk Kode Item ini!")
                    End If
                    xx = xx + 1
                Loop
            End If
        End If

    End Sub
#Region "Function Externe"
    ''' <summary>
    ''' Looks up the gudang name for the code in txtKodeGudang, blanking the label when there is no
    ''' match.
    ''' </summary>
    Private Sub _openGudang()
        Dim objBR As New DRAVANIX.BussinessRules.gudang
        With objBR
            .KdGudang = Trim(txtKodeGudang.Text)
            If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                lblNamaGudang.Text = Trim(.NmGudang.Value)
            Else
                lblNamaGudang.Text = String.Empty
            End If
            .Dispose()
        End With
    End Sub

    ''' <summary>
    ''' Shows the supplier's name, or blank, then reloads the row discount for this supplier and
    ''' item pair.
    ''' </summary>
    Private Sub _openSupplier(ByVal recStatus As DRAVANIX.BussinessRules.DRAVANIXRecStatus)
        Dim objBR As New DRAVANIX.BussinessRules.supplier
        With objBR
            .KdSupplier = Permintaan_AddNewRow_txtKodeSupplier.Text
            If objBR.SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                Permintaan_AddNewRow_lblNamaSupplier.Text = .NamaSupplier.Value.Trim
            Else
                Permintaan_AddNewRow_lblNamaSupplier.Text = String.Empty
            End If
        End With

        _diskonsupplier(Permintaan_AddNewRow_txtKodeSupplier.Text, Permintaan_AddNewRow_txtKodeItem.Text)
        objBR.Dispose()
        objBR = Nothing
    End Sub

    ''' <summary>
    ''' Sets the row discount from the supplier discount table for the supplier and item, or 0.00
    ''' when no entry matches.
    ''' </summary>
    Private Sub _diskonsupplier(ByVal kdsupplier As String, ByVal kdbarang As String)
        Dim objBR As New DRAVANIX.BussinessRules.diskonSupplier
        With objBR
            .KdSupplier = Trim(kdsupplier)
            .KdBarang = Trim(kdbarang)
            If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                Permintaan_AddNewRow_txtDiskon.Text = Format(.Diskon.Value, "#,##0.00")
            Else
                Permintaan_AddNewRow_txtDiskon.Text = "0.00"
            End If
        End With
        objBR.Dispose()
        objBR = Nothing
    End Sub

    ''' <summary>
    ''' Picks a default supplier for the item. SelectForMatriksItemMaxDiskon is tried first, then
    ''' SelectOneByItem; if both return nothing, the supplier fields are cleared.
    ''' </summary>
    Private Sub _OpenSupplierItem(ByVal kdbarang As String)
        Dim objBR As New DRAVANIX.BussinessRules.supplier
        With objBR
            .KdSupplier = Permintaan_AddNewRow_txtKodeSupplier.Text
            .kdBarang = kdbarang.Trim
            If .SelectForMatriksItemMaxDiskon().Rows.Count > 0 Then
                Permintaan_AddNewRow_txtKodeSupplier.Text = .KdSupplier.Value.Trim
                Permintaan_AddNewRow_lblNamaSupplier.Text = .NamaSupplier.Value.Trim
            Else
                If .SelectOneByItem(kdbarang).Rows.Count > 0 Then
                    Permintaan_AddNewRow_txtKodeSupplier.Text = .KdSupplier.Value.Trim
                    Permintaan_AddNewRow_lblNamaSupplier.Text = .NamaSupplier.Value.Trim
                Else
                    Permintaan_AddNewRow_txtKodeSupplier.Text = String.Empty
                    Permintaan_AddNewRow_lblNamaSupplier.Text = String.Empty
                End If
            End If
        End With
        objBR.Dispose()
        objBR = Nothing
    End Sub


#End Region

    ''' <summary>
    ''' Clicking a new column sorts ascending, and clicking the same column again flips the
    ''' direction; clicking harga twice gives "harga asc" and then "harga desc". The state is kept
    ''' in Session between clicks.
    ''' </summary>
    Private Sub gridPermintaan_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridPermintaan.SortCommand
        Dim SortExp, SortDir As String

        SortExp = Session("SortExp")
        SortDir = Session("SortDir")

        If Not SortExp = e.SortExpression Then
            SortExp = e.SortExpression
            SortDir = "asc"
        Else
            If SortDir = "asc" Then
                SortDir = "desc"
            Else
                SortDir = "asc"
            End If
        End If

        Session("SortExp") = SortExp
        Session("SortDir") = SortDir

        BindDataGrid(SortExp & " " & SortDir)

    End Sub

    ''' <summary>
    ''' Sorts and rebinds the view saved by UpdateViewGridPermintaan. A non-empty sort is stored
    ''' back so later binds keep the order.
    ''' </summary>
    Private Sub BindDataGrid(ByVal sortExpression As String)
        Dim objDV As DataView = Session("DictatedDV")
        If sortExpression.Length > 0 Then
            objDV.Sort = sortExpression
            Session("DictatedDV") = objDV
        End If

        gridPermintaan.DataSource = objDV
        gridPermintaan.DataBind()
    End Sub

#End Region
End Class
End Namespace
