' Runs a web page that records distributions of stock items from an origin warehouse and location
' to a destination warehouse and location, using a header record (DistribusiHd) and detail rows
' (distribusiDt). Page_Load checks the module permission, then either opens the record named by
' the ID query string or prepares a blank header. After that, toolbar clicks, grid commands and
' text-change events call _Open, _save, AddNewDistribusi and the delete helpers, and each of these
' re-reads the record or rebinds the detail grid. Detail rows come in one at a time through the
' add-row panel, or in bulk from a checklist grid of stock at the origin, whose checked rows
' SaveDistribusi collects into a table. Once the header's Posting flag is set, every changing
' command first confirms it through IsPosting against the database, and the grid views and sort
' state are carried between postbacks in Session.
#Region "Imports"
Imports System.Text
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports System.Data
Imports System.Data.SqlTypes

Imports DRAVANIX.BussinessRules
Imports Microsoft.VisualBasic
Imports System.Web.Services
Imports System.Web

Imports DRAVANIX.Common

#End Region

Namespace Web.secure.transaksi.Farmasi.DistribusiBarang
Partial Public Class Distribusi : Inherits PageBase
    Private _searchKey As Boolean
    Private _posting As Boolean
    Private _currentBrowseType As String
    ''' <summary>
    ''' Module id used in Page_Load as the access check, given to the toolbar as its menu id, and
    ''' passed to AllowEdit and AllowDelete to decide which toolbar buttons show.
    ''' </summary>
    Private MODULE_ID As String = "83022"
    Private _kdlokasi As String
    Private _kdgudang As String

#Region "CONTROL STANDAR"

    ''' <summary>
    ''' Runs InitializeComponent during the Init event, before Page_Load.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init

        'CODEGEN: Required by ASP.NET Web Form Designer.
        InitializeComponent()

    End Sub

#End Region


    'ditambahkan untuk mengurangi tumpang tindih antar class
    <DebuggerStepThrough()> _
    Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The page's default property, given the module id, must return True; otherwise the
        ' request ends in an exception, so no other code on the page runs for a user without
        ' access.
        If Not Me(MODULE_ID.Trim) Then
            Throw New Exception("ACCESS DENIED<br/>You might not have permission to view this directory or page.<br/>If you believe you should be able to view this directory or page, please contact your System Administrator.")
        End If

        ' The client attributes below are set only on the first request; postbacks do not repeat
        ' them.
        If IsPostBack Then Return
        Dim recordFound As Boolean

        ' The toolbar gets the user group and menu id before setToolbarVisibleButton, because the
        ' visibility rules apply to that toolbar.
        CSSToolbar.UserGroupID = LoggedOnUserGroupID
        CSSToolbar.MenuID = MODULE_ID.Trim

        setToolbarVisibleButton()

        '***** CONTROL VISIBLE *****
        CommonFunction.ShowPanel(panelHeader, True)
        ' Starting layout: only the header panel is visible, and the add-row and checklist panels
        ' open later through grid commands.
        CommonFunction.ShowPanel(panelDistribusiAddNewRow, False)
        CommonFunction.ShowPanel(PanelCLDistribusi, False)

        '***** read query string *****
        recordFound = ReadQueryString()

        ' prepareScreen resets every field first. The number from the query string is then put
        ' into the textbox, because _Open reads the number to load from there.
        If recordFound Then
            '***** Rencana Menunggu Record *****
            ' normal state
            prepareScreen()
            txtNodistribusi.Text = Trim(Request.QueryString("ID"))
            _Open(DRAVANIXRecStatus.CurrentRecord)

        Else
            ' new Record state
            prepareScreen()
        End If


        ' Each dialog receives the client id of the textbox it fills, so the picked value lands in
        ' that textbox and its TextChanged handler runs on the next postback.
        lbtnNoDistribusi.Attributes.Add("OnClick", "ShowDialogDistribusi('" & txtNodistribusi.ClientID & "');")
        lbtnGudang1.Attributes.Add("OnClick", "ShowDialogGudang('" & txtGudang1.ClientID & "');")
        lbtnGudang2.Attributes.Add("OnClick", "ShowDialogGudang('" & txtGudang2.ClientID & "');")

        ' The item picker reads the origin warehouse and location from the browser at click time,
        ' so it gets the values the user has chosen on screen, not the values from when the page
        ' was rendered.
        lblFldKdBarang.Attributes.Add("OnClick", "sDlgBrgByGL('" & txtFldKdBarang.ClientID & "',document.getElementById('" & txtGudang1.ClientID & "').value,document.getElementById('" & ddlLokasi1.ClientID & "').value);")
        ' The expiry picker also gets the item code typed in the add-row panel, along with the
        ' origin warehouse and location.
        lbtnExpired.Attributes.Add("OnClick", "sDlgBrgByGLE('" & txtFldExpired.ClientID & "',document.getElementById('" & txtGudang1.ClientID & "').value,document.getElementById('" & ddlLokasi1.ClientID & "').value,document.getElementById('" & txtFldKdBarang.ClientID & "').value);")

        ' The button's client handler returns the result of konfirmasi(), and a false result stops
        ' the postback, so btnSaveDistribusi_Click runs only after the user confirms.
        btnSaveDistribusi.Attributes.Add("onclick", "return konfirmasi()")
        Me.DataBind()
    End Sub

    ''' <summary>
    ''' A new number hides the add-row panel and reloads the header with CurrentRecord; when no
    ''' header matches, _Open resets the screen to a blank record.
    ''' </summary>
    Private Sub txtNoDistribusiChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNodistribusi.TextChanged
        CommonFunction.ShowPanel(panelDistribusiAddNewRow, False)
        _Open(DRAVANIXRecStatus.CurrentRecord)
    End Sub

    ''' <summary>
    ''' Refreshes the warehouse name and reloads the location list for the new code, so any location
    ''' chosen before is dropped.
    ''' </summary>
    Private Sub txtGudang1Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGudang1.TextChanged
        _OpenGudang(txtGudang1, lblGudang1)
        CommonFunction.SetDropDownLisToLokasi(ddlLokasi1, Trim(txtGudang1.Text))
    End Sub

    Private Sub ddlLokasi1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ddlLokasi1.SelectedIndexChanged
    End Sub

    Private Sub txtGudang2Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGudang2.TextChanged
        _OpenGudang(txtGudang2, lblGudang2)
        CommonFunction.SetDropDownLisToLokasi(ddlLokasi2, Trim(txtGudang2.Text))
    End Sub

    ''' <summary>
    ''' A non-blank code loads the item's defaults. A blank code clears the add-row fields like
    ''' clearAddNewRow does, except that chkNonStock and the code textbox's enabled state are left
    ''' as they were.
    ''' </summary>
    Private Sub txtFldKdBarangChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFldKdBarang.TextChanged
        If Len(txtFldKdBarang.Text) > 0 Then
            _OpenItemFld(DRAVANIXRecStatus.CurrentRecord)
        Else
            txtFldNmItem.Text = String.Empty
            txtFldQtyDist.Text = "0.00"
            AddNewRow_QtyStock.Text = "0.00"
            lblError.Text = String.Empty
            txtFldFaktor.Text = "1.00"
            ddlSatuan.Items.Clear()
            txtFldExpired.Text = String.Empty
            txtFldCounter.Text = String.Empty
            ' The add button stays disabled while the loaded record shows as posted.
            If chkPosting.Checked Then
                DistribusiDt_btnAddNewRow.Enabled = False
            Else
                DistribusiDt_btnAddNewRow.Enabled = True
            End If
        End If
    End Sub

    Private Sub gridDistribusiDt_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles gridDistribusiDt.ItemCommand
        Debug.WriteLine(e.CommandName)
        Select Case e.CommandName

            ' Before opening the add-row panel, the header's posted state is read from the
            ' database, not from the checkbox. On a posted record the header is reloaded so the
            ' screen switches to its locked state.
            Case "_AddNewRow"
                If IsPosting() Then
                    CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa ditambah lagi.")
                    _Open(DRAVANIXRecStatus.CurrentRecord)
                    Return
                End If

                CommonFunction.ShowPanel(panelDistribusiAddNewRow, True)
                clearAddNewRow()
            ' Same flow as btnCLDistribusi_Click: after validation, the header is swapped for the
            ' checklist panel, which is filled with stock at the origin warehouse and location
            ' plus the search list.
            Case "_QuickPicks"
                Page.Validate()
                If Not Page.IsValid Then
                    Return
                End If
                CommonFunction.ShowPanel(panelHeader, False)
                CommonFunction.ShowPanel(panelDistribusiAddNewRow, False)
                CommonFunction.ShowPanel(PanelCLDistribusi, True)
                UpdateViewGridCLDistribusi()
                _GetSearchList()
            ' Deletion is blocked on a posted header. Otherwise the row is identified by the
            ' distribution number and counter taken from hidden labels in the grid row.
            Case "__delete"
                If IsPosting() Then
                    CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa dihapus.")
                    _Open(DRAVANIXRecStatus.CurrentRecord)
                    Return
                End If

                Dim lbl As Label = CType(e.Item.FindControl("_lblNodistribusi"), Label)
                Dim lblCounter As Label = CType(e.Item.FindControl("_lblCounter"), Label)
                If Not lbl Is Nothing Then
                    _deleteDistribusiDt(lbl.Text, lblCounter.Text)
                End If
            ' Edit loads the row into the add-row panel. Because txtFldCounter gets the row's
            ' counter, AddNewDistribusi later updates this row instead of inserting a new one.
            Case "Edit"
                If IsPosting() Then
                    CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa diubah.")
                    _Open(DRAVANIXRecStatus.CurrentRecord)
                    Return
                End If
                CommonFunction.ShowPanel(panelDistribusiAddNewRow, True)

                Dim lblKodeBarang As Label = CType(e.Item.FindControl("_lblKodeBarang"), Label)
                Dim lblNmItem As Label = CType(e.Item.FindControl("_lblNmItem"), Label)
                Dim lblQtyDist As Label = CType(e.Item.FindControl("_lblQtyDist"), Label)
                Dim lblSatuan As Label = CType(e.Item.FindControl("_lblSatuan"), Label)
                Dim lblCounter As Label = CType(e.Item.FindControl("_lblCounter"), Label)
                Dim lblFaktor As Label = CType(e.Item.FindControl("_lblFaktor"), Label)
                Dim lblExpired As Label = CType(e.Item.FindControl("_lblExpired"), Label)

                ' The item code is locked while editing, so an update keeps the same item and
                ' changes only the quantity, unit, factor and expiry.
                txtFldKdBarang.Enabled = False
                txtFldKdBarang.Text = Trim(lblKodeBarang.Text)
                ' _OpenItemFld first fills the unit list and sets defaults (quantity 1, the factor
                ' for the small unit) from the item master. The lines after it then overwrite
                ' those defaults with the row's stored values, so this call has to come first.
                _OpenItemFld(DRAVANIXRecStatus.CurrentRecord)
                txtFldNmItem.Text = Trim(lblNmItem.Text)
                txtFldQtyDist.Text = Trim(lblQtyDist.Text)
                txtFldCounter.Text = Trim(lblCounter.Text)
                txtFldFaktor.Text = Trim(lblFaktor.Text)

                ' The stored unit can only be selected after _OpenItemFld has filled ddlSatuan
                ' with the item's units.
                CommonFunction.SelectListItem(ddlSatuan, Trim(lblSatuan.Text))
                ' The stored expiry is parsed as dd-MM-yyyy and written back in the same format,
                ' the format AddNewDistribusi expects when it saves; a blank expiry stays blank.
                If Len(Trim(lblExpired.Text.Trim())) > 0 Then
                    txtFldExpired.Text = Format(CommonFunction.CDate(lblExpired.Text.Trim(), "dd-MM-yyyy"), "dd-MM-yyyy")
                Else
                    txtFldExpired.Text = String.Empty
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Delete buttons in data rows call dlgDeleteRecordInGrid() in the browser, and a false result
    ''' stops the "__delete" postback.
    ''' </summary>
    Private Sub gridDistribusiDt_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridDistribusiDt.ItemCreated
        Select Case e.Item.ItemType
            Case ListItemType.Item, ListItemType.AlternatingItem
                Dim imgDelete As ImageButton = CType(e.Item.FindControl("__ibtnDelete"), ImageButton)
                If Not imgDelete Is Nothing Then
                    imgDelete.Attributes.Add("OnClick", "javascript:return dlgDeleteRecordInGrid();")
                End If
        End Select

    End Sub

    Private Sub DistribusiDt_btnDone_click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles DistribusiDt_btnDone.Click
        CommonFunction.ShowPanel(panelDistribusiAddNewRow, False)
    End Sub

    ''' <summary>
    ''' Validates the page, checks stock for stock items, then saves the header and the row through
    ''' AddNewDistribusi.
    ''' </summary>
    Private Sub DistribusiDt_btnAddNewRow_click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles DistribusiDt_btnAddNewRow.Click
        Page.Validate()
        If Not Page.IsValid Then
            Return
        End If
        ' Items flagged as non-stock skip the stock check.
        If chkNonStock.Checked = False Then
            ' Quantity in the chosen unit times its factor gives the base quantity checked against
            ' stock; for example 3 in a unit whose factor is 10.00 checks 30 at the origin
            ' warehouse and location.
            Dim tempqty As Double = txtFldQtyDist.Text
            Dim tempfaktor As Double = txtFldFaktor.Text
            Dim qty As Double = tempqty * tempfaktor
            CommonFunction.cekStock(Trim(txtFldKdBarang.Text), _
                                    Trim(txtGudang1.Text), _
                                    Trim(ddlLokasi1.SelectedItem.Value), _
                                    qty)
        End If
        AddNewDistribusi()
    End Sub

    ''' <summary>
    ''' Opens the checklist of stock at the origin; the page must validate first because the list is
    ''' read for the selected warehouse and location.
    ''' </summary>
    Private Sub btnCLDistribusi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles btnCLDistribusi.Click
        Page.Validate()
        If Not Page.IsValid Then
            Return
        End If
        CommonFunction.ShowPanel(panelHeader, False)
        CommonFunction.ShowPanel(panelDistribusiAddNewRow, False)
        CommonFunction.ShowPanel(PanelCLDistribusi, True)
        UpdateViewGridCLDistribusi()
        _GetSearchList()
    End Sub

    Private Sub btnCLDistribusi2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles btnCLDistribusi2.Click
        Page.Validate()
        If Not Page.IsValid Then
            Return
        End If
        CommonFunction.ShowPanel(panelHeader, False)
        CommonFunction.ShowPanel(panelDistribusiAddNewRow, False)
        CommonFunction.ShowPanel(PanelCLDistribusi, True)
        UpdateViewGridCLDistribusi()
        _GetSearchList()
    End Sub

    ''' <summary>
    ''' Creates detail rows from the checked checklist rows. The logged-on user group must be
    ''' authorised for the origin warehouse and location under the "FM_" prefix; if not, a message
    ''' is shown and the panels stay as they are.
    ''' </summary>
    Private Sub btnSaveDistribusi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles btnSaveDistribusi.Click
        Page.Validate()
        If Not Page.IsValid Then
            Return
        End If
        If Not DRAVANIX.Common.Methods.OtorisasiUserGroupGudangLokasi(Me.LoggedOnUserGroupID.Trim, txtGudang1.Text.Trim, ddlLokasi1.SelectedItem.Value.Trim, "FM_") Then
            CommonFunction.MsgBox(Me, "Anda Tidak Memiliki Otorisasi Untuk Melakukan Transaksi Dari Gudang Asal " & lblGudang1.Text.Trim & " dan Lokasi Asal " & ddlLokasi1.SelectedItem.Text.Trim)
            Exit Sub
        End If
        ' SaveDistribusi throws when no row is checked or a quantity is zero, so in those cases
        ' the panel switch below does not run.
        SaveDistribusi()
        CommonFunction.ShowPanel(panelHeader, True)
        CommonFunction.ShowPanel(panelDistribusiAddNewRow, False)
        CommonFunction.ShowPanel(PanelCLDistribusi, False)
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles btnCancel.Click
        CommonFunction.ShowPanel(panelHeader, True)
        CommonFunction.ShowPanel(panelDistribusiAddNewRow, False)
        CommonFunction.ShowPanel(PanelCLDistribusi, False)
    End Sub

    ''' <summary>
    ''' Rows rebuilt from view state on postback have no DataItem. The colorRow click handler is
    ''' therefore attached only while the checklist is being data-bound.
    ''' </summary>
    Private Sub gridCLDistribusi_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles GridCLDistribusi.ItemCreated
        If e.Item.ItemType = ListItemType.Item Or _
            e.Item.ItemType = ListItemType.AlternatingItem Then

            Dim chkPesan As CheckBox = CType(e.Item.FindControl("_chkPesan"), CheckBox)
            Dim txtQtySisa As TextBox = CType(e.Item.FindControl("txtQtySisa"), TextBox)
            Dim txtQtySisaCek As TextBox = CType(e.Item.FindControl("txtQtySisaCek"), TextBox)
            Dim lblSatuanKc As Label = CType(e.Item.FindControl("_lblSatuanKc"), Label)

            Dim drv As DataRowView = CType(e.Item.DataItem, DataRowView)
            If (drv Is Nothing) Then
                Return
            End If
            chkPesan.Attributes.Add("OnClick", "javascript:colorRow(this);")
        End If
    End Sub

    ''' <summary>
    ''' A new unit reloads that unit's conversion factor for the current item.
    ''' </summary>
    Private Sub ddlSatuan_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlSatuan.SelectedIndexChanged
        _OpenFaktor(DRAVANIXRecStatus.CurrentRecord)
    End Sub

    ''' <summary>
    ''' Rebinds the checklist with no name filter, showing all stock at the origin again.
    ''' </summary>
    Private Sub lbtnAll_Clicked(ByVal sender As Object, ByVal e As EventArgs) Handles lbtnAll.Click
        UpdateViewGridCLDistribusi()
    End Sub

#Region "Toolbar"

    ''' <summary>
    ''' Void and Print are always hidden. Save and Approve follow the edit right and Delete follows
    ''' the delete right, all for this module.
    ''' </summary>
    Private Sub setToolbarVisibleButton()
        With CSSToolbar
            .VisibleButton(CSSToolbarItem.tidVoid) = False
            .VisibleButton(CSSToolbarItem.tidPrint) = False
            .VisibleButton(CSSToolbarItem.tidSave) = Me.AllowEdit(MODULE_ID.Trim)
            .VisibleButton(CSSToolbarItem.tidApprove) = Me.AllowEdit(MODULE_ID.Trim)
            .VisibleButton(CSSToolbarItem.tidDelete) = Me.AllowDelete(MODULE_ID.Trim)
        End With
    End Sub

    Private Sub mdlToolbar_commandBarClick(ByVal sender As Object, ByVal e As CSSToolbarItem) Handles CSSToolbar.CSSToolbarItemClick
        Select Case e
            ' Deleting a posted record is refused, and the toolbar and grid are put back into
            ' their locked state.
            Case CSSToolbarItem.tidDelete
                If IsPosting() Then
                    CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa dihapus.")
                    _initToolbarAfterPosting()
                    Return
                End If
                _deleteDistribusi()
            Case CSSToolbarItem.tidNew
                prepareScreen()
            ' Next and Previous move relative to the number in the textbox; when no record lies in
            ' that direction, _Open leaves the screen unchanged.
            Case CSSToolbarItem.tidNext
                _Open(DRAVANIXRecStatus.NextRecord)
            Case CSSToolbarItem.tidPrevious
                _Open(DRAVANIXRecStatus.PreviousRecord)
            Case CSSToolbarItem.tidSave
                ' Saving a posted record is refused and the record is reloaded from the database.
                If IsPosting() Then
                    CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa disimpan lagi.")
                    _Open(DRAVANIXRecStatus.CurrentRecord)
                    Return
                End If
                _save()
            ' Approve saves the header and then posts it through _save(True), but only when the
            ' database does not already show the record as posted.
            Case CSSToolbarItem.tidApprove
                If IsPosting() Then
                    CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa diposting lagi.")
                    _initToolbarAfterPosting()
                    Return
                End If
                _save(True)
        End Select
    End Sub

#End Region

#Region "ALL PROCEDURE"

    ''' <summary>
    ''' Returns True only when the ID query value is non-blank; a missing ID gives Nothing, which
    ''' Trim and Len treat as empty.
    ''' </summary>
    Private Function ReadQueryString() As Boolean
        Dim query As String = Request.QueryString("ID")
        If Len(Trim(query)) > 0 Then
            ReadQueryString = True
        Else
            ReadQueryString = False
        End If
    End Function

    ''' <summary>
    ''' Puts the page into new-record state: blank number, today's date, empty warehouse and
    ''' location fields, refreshed dropdowns, an empty detail grid and the unposted toolbar.
    ''' </summary>
    Private Sub prepareScreen()


        txtNodistribusi.Text = String.Empty
        ' The date is written as dd-MM-yyyy, the same format _save parses back with
        ' CommonFunction.CDate.
        txtTanggal.Text = Format(Now(), "dd-MM-yyyy")
        txtTipe.Text = "1"
        chkPosting.Checked = False

        txtGudang1.Text = Trim(_kdgudang)
        _OpenGudang(txtGudang1, lblGudang1)
        CommonFunction.SetDropDownLisToLokasi(ddlLokasi1, txtGudang1.Text.Trim)
        CommonFunction.SelectListItem(ddlLokasi1, Trim(_kdlokasi))

        txtGudang1.Text = String.Empty
        txtGudang2.Text = String.Empty

        ddlLokasi1.Items.Clear()
        ddlLokasi2.Items.Clear()
        ddlKeterangan.Items.Clear()

        lblGudang1.Text = String.Empty
        lblGudang2.Text = String.Empty

        initField()

        ' Columns 0 and 1 are shown for unposted records; _Open and _initToolbarAfterPosting hide
        ' them once the record is posted.
        gridDistribusiDt.Columns(0).Visible = True
        gridDistribusiDt.Columns(1).Visible = True

        ' Column 8 starts hidden; _Open shows it only for records whose tipe is not "1".
        gridDistribusiDt.Columns(8).Visible = False
        ' With the number now blank, the detail grid is rebound to the rows for an empty number.
        UpdateViewGridDistribusi()

        CommonFunction.ShowPanel(pnlPosting, False)

        setToolbarVisibleButton()

        btnCLDistribusi.Enabled = True
        btnCLDistribusi2.Enabled = True

    End Sub

    ''' <summary>
    ''' Resets the add-row panel for a new row. The blank counter makes the next AddNewDistribusi
    ''' insert, and the unlocked code field lets the user pick any item.
    ''' </summary>
    Private Sub clearAddNewRow()
        txtFldKdBarang.Enabled = True
        txtFldKdBarang.Text = String.Empty
        chkNonStock.Checked = False
        txtFldNmItem.Text = String.Empty
        txtFldQtyDist.Text = "0.00"
        AddNewRow_QtyStock.Text = "0.00"
        lblError.Text = String.Empty
        txtFldFaktor.Text = "1.00"
        ddlSatuan.Items.Clear()

        txtFldExpired.Text = String.Empty

        txtFldCounter.Text = String.Empty
        If chkPosting.Checked Then
            DistribusiDt_btnAddNewRow.Enabled = False
        Else
            DistribusiDt_btnAddNewRow.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Fills the keterangan and tipe lists from standard-data sets whose ids come from setting
    ''' parameters, then preselects the tipe named by the "tpdistuser" setting.
    ''' </summary>
    Private Sub initField()
        '<stdata id="0002" value="Permintaan Ke Instalasi" lang="id" />
        CommonFunction.SetDropDownLisToStdData(ddlKeterangan, Methods.GetSettingParameter("fldktdist", HisConfiguration.AppId))

        '<stdata id="0009" value="User Entry" lang="id" />
        '<stdata id="0003" value="Generate Reorder / Permintaan" lang="id" />
        CommonFunction.SetDropDownLisToStdData(ddlTipe, Methods.GetSettingParameter("fldtpdist", HisConfiguration.AppId))
        CommonFunction.SelectListItem(ddlTipe, Methods.GetSettingParameter("tpdistuser", HisConfiguration.AppId))

    End Sub

    <Obsolete("This method is not implemented")> _
    Private Sub cekStatusLokasi()
        '-------------------------------------
        'modul untuk mengecek status lokasi
        'kdstock(0) = belum diterima
        'stock(4) = di kembalikan ke gudang
        'msgok = false berarti tidak boleh diakses

    End Sub

    ''' <summary>
    ''' Reads the header again from the database by the number on screen. A header that is not found
    ''' counts as not posted, so a record that has not been saved yet passes every posting guard.
    ''' </summary>
    Private Function IsPosting() As Boolean
        Dim objdist As New DistribusiHd
        Dim isPosted As Boolean
        With objdist
            .nodistribusi = New SqlTypes.SqlString(txtNodistribusi.Text.Trim())
            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                isPosted = .Posting.Value
            Else
                isPosted = False
            End If
        End With
        objdist.Dispose()
        objdist = Nothing
        Return isPosted
    End Function

    ''' <summary>
    ''' Applies the same locked layout as the posted branch of _Open: no adding rows, no checklist,
    ''' columns 0 and 1 hidden, and no Approve, Delete or Save.
    ''' </summary>
    Private Sub _initToolbarAfterPosting()
        '********************** Posting ********************
        DistribusiDt_btnAddNewRow.Enabled = False
        CommonFunction.ShowPanel(pnlPosting, True)

        gridDistribusiDt.Columns(0).Visible = False
        gridDistribusiDt.Columns(1).Visible = False
        '*********************************************
        btnCLDistribusi.Enabled = False
        btnCLDistribusi2.Enabled = False
        With CSSToolbar
            .VisibleButton(CSSToolbarItem.tidApprove) = False
            .VisibleButton(CSSToolbarItem.tidDelete) = False
            .VisibleButton(CSSToolbarItem.tidSave) = False
        End With
    End Sub

    ''' <summary>
    ''' Loads a header and its detail grid. A non-blank Max replaces the textbox number as the key,
    ''' which lets _save open a record it has just numbered automatically.
    ''' </summary>
    Private Sub _Open(ByVal recStatus As DRAVANIXRecStatus, Optional ByVal Max As String = "")
        Dim objdist As New DistribusiHd
        With objdist
            If Len(Trim(Max)) = 0 Then
                .nodistribusi = New SqlTypes.SqlString(Trim(txtNodistribusi.Text))
            Else
                .nodistribusi = New SqlTypes.SqlString(Trim(Max))
            End If

            ' SelectOne fills the object's properties from the row it finds; with NextRecord or
            ' PreviousRecord that can be a different record, so the textbox is refreshed from the
            ' loaded number.
            If .SelectOne(recStatus).Rows.Count > 0 Then
                txtNodistribusi.Text = .nodistribusi.Value
                txtTanggal.Text = Format(.tgldistribusi.Value.Date, "dd-MM-yyyy")
                ' Tipe "1" is shown as User Entry with column 8 hidden; any other tipe is shown as
                ' generated from reorder or request, with column 8 visible.
                If .tipe.Value = "1" Then
                    txtTipe.Text = "User Entry"
                    gridDistribusiDt.Columns(8).Visible = False
                Else
                    txtTipe.Text = "Generate Reorder / Permintaan"
                    gridDistribusiDt.Columns(8).Visible = True
                End If
                CommonFunction.SelectListItem(ddlTipe, Trim(.tipe.Value))
                chkPosting.Checked = .Posting.Value
                If chkPosting.Checked = True Then
                    '********************** Posting ********************
                    DistribusiDt_btnAddNewRow.Enabled = False
                    CommonFunction.ShowPanel(pnlPosting, True)

                    gridDistribusiDt.Columns(0).Visible = False
                    gridDistribusiDt.Columns(1).Visible = False
                    '*********************************************
                    btnCLDistribusi.Enabled = False
                    btnCLDistribusi2.Enabled = False
                    With CSSToolbar
                        .VisibleButton(CSSToolbarItem.tidApprove) = False
                        .VisibleButton(CSSToolbarItem.tidDelete) = False
                        .VisibleButton(CSSToolbarItem.tidSave) = False
                    End With
                Else
                    DistribusiDt_btnAddNewRow.Enabled = True
                    gridDistribusiDt.Columns(0).Visible = True
                    gridDistribusiDt.Columns(1).Visible = True
                    setToolbarVisibleButton()
                    CommonFunction.ShowPanel(pnlPosting, False)
                    btnCLDistribusi.Enabled = True
                    btnCLDistribusi2.Enabled = True
                End If

                ' Each warehouse code is set and its location list loaded before the stored
                ' locations are selected at the lines below, because selecting needs the list to
                ' be filled.
                txtGudang1.Text = .gudangid.Value.Trim()
                _OpenGudang(txtGudang1, lblGudang1)
                CommonFunction.SetDropDownLisToLokasi(ddlLokasi1, txtGudang1.Text)

                txtGudang2.Text = .gudangid2.Value.Trim()
                _OpenGudang(txtGudang2, lblGudang2)
                CommonFunction.SetDropDownLisToLokasi(ddlLokasi2, txtGudang2.Text)

                CommonFunction.SelectListItem(ddlLokasi1, Trim(.lokasiid.Value))
                CommonFunction.SelectListItem(ddlLokasi2, Trim(.lokasiid2.Value))
                CommonFunction.SelectListItem(ddlKeterangan, Trim(.Keterangan.Value))

            Else
                ' When nothing is found, Next and Previous keep the current screen; a miss on
                ' CurrentRecord clears the screen to the same blank state prepareScreen sets up.
                If recStatus <> DRAVANIXRecStatus.CurrentRecord Then
                    objdist.Dispose()
                    Return
                End If
                txtNodistribusi.Text = String.Empty
                txtTanggal.Text = Format(Now(), "dd-MM-yyyy")
                txtTipe.Text = "1"
                chkPosting.Checked = False
                txtGudang1.Text = String.Empty
                txtGudang2.Text = String.Empty
                ddlLokasi1.Items.Clear()
                ddlLokasi2.Items.Clear()
                ddlKeterangan.Items.Clear()
                lblGudang1.Text = String.Empty
                lblGudang2.Text = String.Empty

                initField()
                gridDistribusiDt.Columns(0).Visible = True
                gridDistribusiDt.Columns(1).Visible = True

                gridDistribusiDt.Columns(8).Visible = False
                UpdateViewGridDistribusi()

                CommonFunction.ShowPanel(pnlPosting, False)

                setToolbarVisibleButton()

                btnCLDistribusi.Enabled = True
                btnCLDistribusi2.Enabled = True
            End If
        End With
        objdist.Dispose()
        objdist = Nothing
        ' The detail grid is rebound for whatever number the textbox holds now.
        UpdateViewGridDistribusi()
    End Sub

    ''' <summary>
    ''' Does nothing when the number is blank. Otherwise all detail rows are deleted first, and the
    ''' header is deleted and the screen reset only when that detail delete reports success.
    ''' </summary>
    Private Sub _deleteDistribusi()

        If Len(txtNodistribusi.Text.Trim()) = 0 Then
            Return
        End If
        If Me._DeleteByNoDistribsi Then


            Dim objdist As New DistribusiHd
            With objdist
                .nodistribusi = New SqlTypes.SqlString(txtNodistribusi.Text.Trim())
                If .Delete() = True Then

                    prepareScreen()
                End If
            End With
            objdist.Dispose()
            objdist = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Saves the header, inserting or updating, and when fPosting is True also posts it. Any failed
    ''' check below throws before anything is written.
    ''' </summary>
    Private Sub _save(Optional ByVal fPosting As Boolean = False)
        Page.Validate()
        If Not Page.IsValid Then
            Return
        End If
        'modul untuk mengecek status lokasi
        'kdstock(0) = belum diterima
        'stock(1) = disimpan
        'stock(2) = di approved
        'stock(3) = di retur ke apotik
        'stock(4) = di kembalikan ke gudang
        If Methods.GetSettingParameter("stlokasi", HisConfiguration.AppId) = "1" Then
            Dim msgStatusLokasi As String = "1005"
            CommonFunction.cekStatusLokasi(Trim(txtGudang1.Text), Trim(ddlLokasi1.SelectedItem.Value), Trim(msgStatusLokasi))
        End If

        If Methods.GetSettingParameter("stlokasi", HisConfiguration.AppId) = "1" Then
            Dim msgStatusLokasi As String = "1006"
            CommonFunction.cekStatusLokasi(Trim(txtGudang2.Text), Trim(ddlLokasi2.SelectedItem.Value), Trim(msgStatusLokasi))
        End If

        ' The logged-on user's authority is checked for the origin warehouse and location only.
        CommonFunction.cekUserAuthority(Trim(txtGudang1.Text), Trim(ddlLokasi1.SelectedItem.Value), Trim(LoggedOnUserID))

        ' Origin and destination may share a warehouse only if their locations differ; the same
        ' warehouse and location on both sides is rejected.
        If Trim(txtGudang1.Text) = Trim(txtGudang2.Text) Then
            If Trim(ddlLokasi1.SelectedItem.Value) = Trim(ddlLokasi2.SelectedItem.Value) Then
                Throw New Exception("Gudang & Lokasi Asal dan Gudang & Lokasi Tujuan tidak boleh sama !")
            End If
        End If

        Dim AutoNum As String = ""
        Dim cnt As Integer = 1

        Dim objdist As New DistribusiHd
        Dim isDataExist As Boolean = False
        With objdist
            .nodistribusi = New SqlTypes.SqlString(txtNodistribusi.Text)
            ' Existence is checked before a number is assigned, so a blank number is never found
            ' and leads to an insert under a new automatic number.
            isDataExist = (.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0)

            If Len(Trim(txtNodistribusi.Text)) = 0 Then
                ' The object's default property, given the current time, produces the new
                ' distribution number; AutoNum keeps it so the record can be reopened afterwards.
                AutoNum = objdist(DateTime.Now).ToString.Trim
                .nodistribusi = New SqlTypes.SqlString(Trim(AutoNum))
            Else
                .nodistribusi = New SqlTypes.SqlString(Trim(txtNodistribusi.Text))
            End If

            .tgldistribusi = New SqlTypes.SqlDateTime(CommonFunction.CDate(txtTanggal.Text, "dd-MM-yyyy"))
            .tipe = New SqlTypes.SqlString(Trim(ddlTipe.SelectedItem.Value))
            .gudangid = New SqlTypes.SqlString(txtGudang1.Text)
            .lokasiid = New SqlTypes.SqlString(ddlLokasi1.SelectedItem.Value)
            .gudangid2 = New SqlTypes.SqlString(txtGudang2.Text)
            .lokasiid2 = New SqlTypes.SqlString(ddlLokasi2.SelectedItem.Value)
            .Keterangan = New SqlTypes.SqlString(ddlKeterangan.SelectedItem.Value)
            .lupdate1 = New SqlTypes.SqlDateTime(DateTime.Now)
            .updater = New SqlTypes.SqlString(LoggedOnUserID)
            ' The tax rate stored on the header comes from HisConfiguration.SetVar_PPn at the time
            ' of saving.
            .Fppn = New SqlTypes.SqlDouble(HisConfiguration.SetVar_PPn)

            If isDataExist Then
                .Update()
            Else
                .Insert()
            End If

            ' Posting is refused when SelectItemTanpaFaktor returns any row; the message names the
            ' item whose code and name that query filled in. The header has already been saved by
            ' then.
            If fPosting Then
                If .SelectItemTanpaFaktor().Rows.Count > 0 Then
                    Throw New Exception("Maaf, Proses tidak bisa dilanjutkan. Cek lagi Konversi Satuan untuk Item " & _
                                        .kdbarang.Value.Trim & " - " & .nmbarang.Value.Trim)
                End If

                ' History.DoPosting posts the distribution under the distribution transaction
                ' type, recording the logged-on user as updater.
                Dim myMut As New History
                myMut.updater = Trim(LoggedOnUserID)
                myMut.DoPosting(transType.txDistribusi, .nodistribusi.Value)
            End If
        End With
        objdist.Dispose()
        objdist = Nothing
        ' Reopens the saved record; AutoNum is blank when the record already had a number, and
        ' then _Open uses the textbox number.
        _Open(DRAVANIXRecStatus.CurrentRecord, AutoNum)
    End Sub

    ''' <summary>
    ''' Deletes every detail row for the number on screen and returns whether the delete reported
    ''' success; _deleteDistribusi deletes the header only on True.
    ''' </summary>
    Private Function _DeleteByNoDistribsi() As Boolean
        Dim objDistribusiDt As New distribusiDt
        Dim isDeleted As Boolean
        With objDistribusiDt
            .nodistribusi = New SqlTypes.SqlString(txtNodistribusi.Text.Trim())
            isDeleted = .DeleteByNoDistribusi()
        End With
        objDistribusiDt.Dispose()
        objDistribusiDt = Nothing
        Return isDeleted
    End Function

    ''' <summary>
    ''' Deletes one detail row by number and counter; the counter text must be a GUID for the
    ''' SqlGuid conversion, then the grid is rebound.
    ''' </summary>
    Private Sub _deleteDistribusiDt(ByVal nodistribusi As String, ByVal counter As String)

        Dim objDistribusiDt As New distribusiDt
        With objDistribusiDt
            .nodistribusi = New SqlTypes.SqlString(nodistribusi)
            .Counter = New SqlTypes.SqlGuid(counter)
            .Delete()
        End With
        objDistribusiDt.Dispose()
        objDistribusiDt = Nothing
        UpdateViewGridDistribusi()
    End Sub

    ''' <summary>
    ''' Calls _save first so that a new distribution gets a header and a number. _save ends by
    ''' reopening the record, which puts that number in txtNodistribusi before the detail row reads
    ''' it.
    ''' </summary>
    Private Sub AddNewDistribusi()
        Page.Validate()
        If Not Page.IsValid Then
            Return
        End If
        _save()
        Dim result As Boolean = False
        Dim isDataExist As Boolean = False
        Dim objdistdt As New distribusiDt
        With objdistdt
            .nodistribusi = New SqlTypes.SqlString(Trim(txtNodistribusi.Text))
            ' A blank counter means a new row; otherwise the row is looked up by number and
            ' counter to choose between update and insert.
            If Len(Trim(txtFldCounter.Text)) = 0 Then
                isDataExist = False
            Else
                .nodistribusi = New SqlTypes.SqlString(Trim(txtNodistribusi.Text))
                .Counter = New SqlTypes.SqlGuid(Trim(txtFldCounter.Text))
                isDataExist = (.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0)
            End If
            .nodistribusi = New SqlTypes.SqlString(Trim(txtNodistribusi.Text))

            If Len(txtFldCounter.Text.ToString.Trim()) > 0 Then
                .Counter = New SqlTypes.SqlGuid(Trim(txtFldCounter.Text))
            End If
            ' The requested quantity is written to both Qty and QtyMinta.
            .Qty = New SqlTypes.SqlDouble(CDbl(txtFldQtyDist.Text))
            .QtyMinta = New SqlTypes.SqlDouble(CDbl(txtFldQtyDist.Text))
            .satuan = New SqlTypes.SqlString(Trim(ddlSatuan.SelectedItem.Value))
            .KdBarang = New SqlTypes.SqlString(Trim(txtFldKdBarang.Text))

            If Len(Trim(txtFldExpired.Text)) > 0 Then
                ' A typed expiry is parsed as dd-MM-yyyy and converted by CommonFunction.DStr
                ' before it is stored; a blank one is stored as an empty string.
                .expired = New SqlTypes.SqlString(CommonFunction.DStr(CommonFunction.CDate(Trim(txtFldExpired.Text), "dd-MM-yyyy")))
            Else
                .expired = New SqlTypes.SqlString(String.Empty)

            End If

            .faktor = New SqlTypes.SqlDouble(CDbl(txtFldFaktor.Text))

            ' An update closes the add-row panel. An insert leaves it open, and once the insert
            ' succeeds it is cleared for the next item.
            If isDataExist Then
                result = .Update()
                CommonFunction.ShowPanel(panelDistribusiAddNewRow, False)
            Else
                result = .Insert()
            End If
            If (result = True) Then
                UpdateViewGridDistribusi()
                clearAddNewRow()
            End If
        End With
        objdistdt.Dispose()
        objdistdt = Nothing
    End Sub

    ''' <summary>
    ''' Rebinds the detail grid for the number on screen and keeps its view in Session so
    ''' BindDataGrid can sort it on later postbacks.
    ''' </summary>
    Private Sub UpdateViewGridDistribusi()
        Dim dt As DataTable
        Dim distributionDt As New distribusiDt

        With distributionDt
            .nodistribusi = New SqlTypes.SqlString(Trim(txtNodistribusi.Text))
            dt = .SelectByNoDist(DRAVANIXRecStatus.CurrentRecord)
        End With

        distributionDt.Dispose()
        distributionDt = Nothing

        gridDistribusiDt.DataSource = dt.DefaultView
        gridDistribusiDt.DataBind()

        'DV = tabel Distribusi
        'DVCL = tabel Barang
        Session("DictatedDV") = dt.DefaultView

    End Sub

    ''' <summary>
    ''' Fills the add-row panel from the item master for the typed code; a blank code does nothing.
    ''' </summary>
    Private Sub _OpenItemFld(ByVal recStatus As DRAVANIXRecStatus)
        If Len(txtFldKdBarang.Text.Trim()) = 0 Then
            Return
        End If

        Dim objinv As New inventoryItem
        With objinv
            .KdBarang = New SqlTypes.SqlString(txtFldKdBarang.Text)
            If .SelectOne(recStatus).Rows.Count > 0 Then
                ' With Next or Previous the lookup can land on a different item, so the code field
                ' takes the loaded code; with CurrentRecord the typed code stays.
                If recStatus <> DRAVANIXRecStatus.CurrentRecord Then
                    txtFldKdBarang.Text = .KdBarang.Value
                End If
                txtFldNmItem.Text = .Nmdesc1.Value.Trim()

                chkNonStock.Checked = .NonStock.Value
                ' A found item starts at quantity 1 in its small unit (Satuankc). The factor for
                ' that unit is then looked up, falling back to 1 when no factor row exists.
                txtFldQtyDist.Text = "1"

                CommonFunction.SetDropDownLisToSatuan(ddlSatuan, Trim(txtFldKdBarang.Text))
                CommonFunction.SelectListItem(ddlSatuan, .Satuankc.Value.Trim())
                _OpenFaktor(DRAVANIXRecStatus.CurrentRecord, 1)
            Else
                ' An unknown code under CurrentRecord clears the whole panel, including the code
                ' itself; under Next or Previous the panel is left unchanged.
                If recStatus <> DRAVANIXRecStatus.CurrentRecord Then
                    Return
                End If
                txtFldKdBarang.Text = String.Empty
                chkNonStock.Checked = False
                txtFldNmItem.Text = String.Empty
                txtFldQtyDist.Text = "0.00"
                AddNewRow_QtyStock.Text = "0.00"
                lblError.Text = String.Empty
                txtFldFaktor.Text = "1.00"
                ddlSatuan.Items.Clear()

                txtFldExpired.Text = String.Empty

                txtFldCounter.Text = String.Empty
                If chkPosting.Checked Then
                    DistribusiDt_btnAddNewRow.Enabled = False
                Else
                    DistribusiDt_btnAddNewRow.Enabled = True
                End If
            End If
        End With
        objinv.Dispose()
        objinv = Nothing
    End Sub

    ''' <summary>
    ''' Rebuilds the unit list from the item master: one entry when the small and big units are
    ''' equal, otherwise the small unit followed by the big unit.
    ''' </summary>
    Private Sub loadSatuanItem(ByVal recStatus As DRAVANIXRecStatus)
        Dim objinv As New inventoryItem
        With objinv
            .KdBarang = New SqlTypes.SqlString(Trim(txtFldKdBarang.Text))
            If .SelectOne(recStatus).Rows.Count > 0 Then
                If ddlSatuan.Items.Count > 0 Then
                    ddlSatuan.Items.Clear()
                End If
                If .Satuanbs.Value.Trim() = .Satuankc.Value.Trim() Then
                    ddlSatuan.Items.Add(.Satuankc.Value.Trim())
                Else
                    ddlSatuan.Items.Add(.Satuankc.Value.Trim())
                    ddlSatuan.Items.Add(.Satuanbs.Value.Trim())
                End If
            End If
        End With
        objinv.Dispose()
        objinv = Nothing
    End Sub

    ''' <summary>
    ''' Shows the conversion factor for the current item and selected unit. Nothing happens without
    ''' an item code or a selected unit.
    ''' </summary>
    Private Sub _OpenFaktor(ByVal recStatus As DRAVANIXRecStatus, Optional ByVal opfaktor As Double = 1)
        If Len(Trim(txtFldKdBarang.Text)) = 0 Then
            Return
        End If
        If IsNothing(ddlSatuan.SelectedItem) Then
            Return
        End If
        Dim objfaktor As New faktor
        With objfaktor
            .KdBarang = New SqlTypes.SqlString(Trim(txtFldKdBarang.Text))
            .Satuanalt = New SqlTypes.SqlString(ddlSatuan.SelectedItem.Value.Trim)
            If .SelectOne(recStatus).Rows.Count > 0 Then
                ' A found factor is formatted with thousands separators and two decimals, e.g. 12
                ' becomes "12.00" and 1500 becomes "1,500.00".
                txtFldFaktor.Text = Format(.Faktor.Value, "#,##0.00")
            Else
                ' With no factor row, opfaktor is written as is, so the default 1 shows as "1".
                txtFldFaktor.Text = opfaktor
            End If

        End With
        objfaktor.Dispose()
        objfaktor = Nothing
    End Sub

    Private Sub _cekStock()

    End Sub

    ''' <summary>
    ''' Shows the warehouse name for the code in txt, or clears lbl when the code is not found.
    ''' </summary>
    Private Sub _OpenGudang(ByVal txt As TextBox, ByVal lbl As TextBox)
        Dim objGudang As New gudang
        With objGudang
            .KdGudang = New SqlTypes.SqlString(Trim(txt.Text))
            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                lbl.Text = Trim(.NmGudang.Value)
            Else
                lbl.Text = String.Empty
            End If
        End With
        objGudang.Dispose()
        objGudang = Nothing
    End Sub

    ''' <summary>
    ''' Binds the checklist to stock at the origin warehouse and location, filtered by nmbarang, and
    ''' stores the view in Session for sorting.
    ''' </summary>
    Private Sub UpdateViewGridCLDistribusi(Optional ByVal nmbarang As String = "")
        Dim objinvItem As New inventoryItem
        With objinvItem
            Dim dt As DataTable
            dt = .SelectInventoryByGdLokasiAll(Trim(txtGudang1.Text), _
                                               Trim(ddlLokasi1.SelectedItem.Value), _
                                               Trim(nmbarang))
            ' When the query returns 1000 or more rows the table is emptied, so the checklist
            ' stays blank until a narrower name filter is used, for example through
            ' HandleItemSearchCommand.
            If .SelectInventoryByGdLokasiAll(Trim(txtGudang1.Text),
                                             Trim(ddlLokasi1.SelectedItem.Value),
                                             Trim(nmbarang)).Rows.Count >= 1000 Then
                dt.Clear()
            End If
            GridCLDistribusi.DataSource = dt.DefaultView
            GridCLDistribusi.DataBind()

            Session("DictatedDVCL") = dt.DefaultView
        End With
        objinvItem.Dispose()
        objinvItem = Nothing

    End Sub

    ''' <summary>
    ''' Builds the three-column table (kdbarang, qty, satuan) that SaveDistribusi fills and hands to
    ''' distribusiDt.InsertDistribusi.
    ''' </summary>
    Private Sub createTmpTable(ByRef tbl As DataTable)
        tbl = New DataTable
        With tbl
            .Columns.Add("kdbarang", Type.GetType("System.String"))
            .Columns.Add("qty", Type.GetType("System.Double"))
            .Columns.Add("satuan", Type.GetType("System.String"))
        End With
    End Sub

    ''' <summary>
    ''' Collects the checked checklist rows and inserts them as detail rows. Every stock check and
    ''' zero-quantity check runs in the loop before _save, so a failure there throws before the
    ''' header or any row is written.
    ''' </summary>
    Private Sub SaveDistribusi()
        Dim cnt As Integer = 0
        Dim sb As New StringBuilder()
        Dim dt As DataTable = Nothing
        createTmpTable(dt)

        Dim itm As DataGridItem
        For Each itm In GridCLDistribusi.Items
            Dim chk As CheckBox = CType(itm.FindControl("_chkPesan"), CheckBox)
            Dim lblKdBarang As Label = CType(itm.FindControl("_lblKdBarang"), Label)
            Dim txtQtySisa As TextBox = CType(itm.FindControl("txtQtySisa"), TextBox)
            Dim lblSatuan As Label = CType(itm.FindControl("_lblSatuan"), Label)

            If chk.Checked Then
                cnt += 1
                Dim dr As DataRow = dt.NewRow()

                CommonFunction.cekStock(Trim(lblKdBarang.Text), _
                                        Trim(txtGudang1.Text), _
                                        Trim(ddlLokasi1.SelectedItem.Value), _
                                        CDbl(Trim(txtQtySisa.Text)))

                dr("kdbarang") = Trim(lblKdBarang.Text)
                ' The quantity text goes into a Double column, so the DataRow converts it; text
                ' that cannot be converted fails here.
                dr("qty") = Trim(txtQtySisa.Text)
                If CDbl(dr("qty")) = 0 Then
                    Throw New Exception("Maaf, Qty barang yang dipilih ada yang sama dengan 0")
                End If
                dr("satuan") = Trim(lblSatuan.Text)
                dt.Rows.Add(dr)
            End If
        Next

        If cnt = 0 Then
            Throw New Exception("Maaf, Anda belum memilih barang yang akan didistribusikan !")
        End If

        CommonFunction.ShowPanel(panelHeader, True)
        CommonFunction.ShowPanel(panelDistribusiAddNewRow, False)
        CommonFunction.ShowPanel(PanelCLDistribusi, False)

        ' The header is saved before the bulk insert, so a new distribution already has its number
        ' in the textbox when InsertDistribusi reads it.
        _save()

        Dim objDist As New distribusiDt
        With objDist
            .InsertDistribusi(dt, Trim(txtNodistribusi.Text))
        End With
        objDist.Dispose()
        objDist = Nothing
        UpdateViewGridDistribusi()
    End Sub

    ''' <summary>
    ''' Returns the fixed list "Group", "Pelayanan".
    ''' </summary>
    Public Function CreateDataSource() As ArrayList
        Dim items As ArrayList = New ArrayList()
        items.Add("Group")
        items.Add("Pelayanan")
        Return items
    End Function

    ''' <summary>
    ''' The command name of the clicked search entry is used as the name filter for the checklist.
    ''' </summary>
    Public Sub HandleItemSearchCommand(ByVal sender As Object, ByVal e As DataListCommandEventArgs)
        UpdateViewGridCLDistribusi(e.CommandName)
    End Sub

    ''' <summary>
    ''' Binds listSearch to the search entries from inventoryItem.SelectForSearchList.
    ''' </summary>
    Private Sub _GetSearchList()
        Dim dt As DataTable
        Dim objinvItem As New inventoryItem
        With objinvItem
            dt = .SelectForSearchList()
        End With
        objinvItem.Dispose()
        objinvItem = Nothing

        listSearch.DataSource = dt
        listSearch.DataBind()

    End Sub

    ''' <summary>
    ''' Clicking the same column again flips between asc and desc, and a new column starts at asc.
    ''' SortExp and SortDir are shared with the checklist grid's sort handler, so the two grids use
    ''' one sort state.
    ''' </summary>
    Private Sub gridDistribusiDt_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridDistribusiDt.SortCommand
        Dim strSortExpression, strSortDirection As String
        strSortExpression = CType(Session("SortExp"), String)
        strSortDirection = CType(Session("SortDir"), String)

        If strSortExpression <> e.SortExpression Then
            strSortExpression = e.SortExpression
            strSortDirection = "asc"
        Else
            If strSortDirection = "asc" Then
                strSortDirection = "desc"
            Else
                strSortDirection = "asc"
            End If
        End If

        ' store the current sort information in session vars
        Session("SortExp") = strSortExpression
        Session("SortDir") = strSortDirection

        BindDataGrid(strSortExpression & " " & strSortDirection, "DT")

    End Sub

    ''' <summary>
    ''' Re-sorts the DataView kept in Session for the grid named "DT" (detail) or "CL" (checklist)
    ''' and rebinds that grid; any other value does nothing.
    ''' </summary>
    Private Sub BindDataGrid(ByVal sortExpression As String, ByVal grid As String)
        If grid = "DT" Then
            Dim dv As DataView = CType(Session("DictatedDV"), DataView)
            If (sortExpression.Length > 0) Then
                dv.Sort = sortExpression
                Session("DictatedDV") = dv
            End If
            gridDistribusiDt.DataSource = dv
            gridDistribusiDt.DataBind()
        ElseIf grid = "CL" Then
            Dim dv As DataView = CType(Session("DictatedDVCL"), DataView)
            If (sortExpression.Length > 0) Then
                dv.Sort = sortExpression
                Session("DictatedDVCL") = dv
            End If
            GridCLDistribusi.DataSource = dv
            GridCLDistribusi.DataBind()
        End If

    End Sub

    ''' <summary>
    ''' Uses the same toggle as the detail grid and the same Session keys, then re-sorts the
    ''' checklist view.
    ''' </summary>
    Private Sub GridCLDistribusi_SortCommand(ByVal source As Object, ByVal e As DataGridSortCommandEventArgs) Handles GridCLDistribusi.SortCommand
        Dim strSortExpression, strSortDirection As String
        strSortExpression = CType(Session("SortExp"), String)
        strSortDirection = CType(Session("SortDir"), String)

        If strSortExpression <> e.SortExpression Then
            strSortExpression = e.SortExpression
            strSortDirection = "asc"
        Else
            If strSortDirection = "asc" Then
                strSortDirection = "desc"
            Else
                strSortDirection = "asc"
            End If
        End If

        ' store the current sort information in session vars
        Session("SortExp") = strSortExpression
        Session("SortDir") = strSortDirection

        BindDataGrid(strSortExpression & " " & strSortDirection, "CL")
    End Sub

#End Region


#Region " RIGHT PANEL PRINT"
    ''' <summary>
    ''' Only the "ctkRincianTransaksi" choice prints: report "89022" gets the distribution number
    ''' and user id, and the preview URL it builds for the current host is written to the response.
    ''' </summary>
    Private Sub btnRightPanelPrint_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles btnRightPanelPrint.Click
        Select Case rdbCetakan.SelectedValue
            Case "ctkRincianTransaksi"
                Dim myReport As New DRAVANIX.Common.BussinessRules.MyReport

                With myReport
                    .ReportCode = "89022"
                    .AddParameters(txtNodistribusi.Text.Trim)
                    .AddParameters(LoggedOnUserID.Trim)
                    Response.Write(.UrlPrintPreview(Context.Request.Url.Host, "medicalrecord"))
                End With
                myReport.Dispose()
                myReport = Nothing

        End Select
    End Sub
#End Region
End Class
End Namespace
