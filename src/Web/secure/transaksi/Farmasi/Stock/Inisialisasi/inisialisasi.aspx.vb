' Maintains stock-initialisation rows for one warehouse and location, both taken from
' txtKodeGudang and ddlLokasi, which every query and write reads. Changing either control reloads
' the warehouse name, the location list, the not-posted grid and the search list, in that order.
' Items are added or updated one at a time through the add-row panel, or saved as a batch from the
' checked rows of gridCheckItem. Rows can be deleted only while unposted, and the approve button
' posts the whole warehouse and location. The last not-posted view is kept in
' Session("DictatedDV"), and the sort state in Session("SortExp") and Session("SortDir"), for
' re-sorting.
#Region "Imports"

Imports DRAVANIX.BusinessFacade
Imports DRAVANIX.BussinessRules
Imports System.Data.SqlClient
Imports DRAVANIX.Constanta
Imports Microsoft.VisualBasic
Imports DRAVANIX.Common

#End Region

Namespace Web.secure.transaksi.Farmasi.Stock.Inisialisasi
''' <summary>
''' Every data step below follows the same pattern: create a business object, set the warehouse,
''' location and item keys, call one select or write method, then dispose the object.
''' </summary>
Public Class inisialisasi
    Inherits PageBase

#Region "Controls"

    Protected WithEvents lbtnGudang As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents txtKodeGudang As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblNamaGudang As Global.System.Web.UI.WebControls.Label
    Protected WithEvents rfvGudang As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents ddlLokasi As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents rfvLokasi As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents btnItemStock As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnSave As Global.System.Web.UI.WebControls.Button
    Protected WithEvents pnlGrid As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lblMessage As Global.System.Web.UI.WebControls.Label
    Protected WithEvents pnlMesage As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents ValidationSummary As Global.System.Web.UI.WebControls.ValidationSummary
    Protected WithEvents lblTgl As Global.System.Web.UI.WebControls.Label
    Protected WithEvents CSSToolbar As Global.DRAVANIX.CSSToolbar
    Protected WithEvents gridCheckItem As Global.System.Web.UI.WebControls.DataGrid
    Protected WithEvents cvQtyGrid As Global.System.Web.UI.WebControls.CompareValidator
    Protected WithEvents listSearch As Global.System.Web.UI.WebControls.DataList
    Protected WithEvents pnlCheckItem As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents txtFldCounter As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblFldKdBarang As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents txtFldKdBarang As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents rfvFldKdBarang As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents txtFldNmItem As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents chkNonStock As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents txtFldQtyDist As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents rfvFldQtyDist As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents txtSatuan As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFldFaktor As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents btnAddNewRow As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnDone As Global.System.Web.UI.WebControls.Button
    Protected WithEvents panelAddNewRow As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents gridInisialisasi As Global.System.Web.UI.WebControls.DataGrid

#End Region

#Region "Property Listing"

    ''' <summary>
    ''' _kdgudang and _kdlokasi are read by PrepareScreen to preselect a warehouse and location; a
    ''' blank _kdgudang (after Trim) makes PrepareScreen clear the form instead.
    ''' </summary>
    Private _kdgudang As String = String.Empty
    Private _kdlokasi As String = String.Empty

    ''' <summary>
    ''' Used both for the rights check in Page_Load and as the toolbar's menu ID.
    ''' </summary>
    Dim MODULE_ID As String = "83033"

#End Region

#Region "Component Designer"
    '''<summary>
    '''Required method for Designer support - do not modify
    '''the contents of this method with the code editor.
    '''</summary>
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

#End Region

#Region "Events Handler"


    'Page Initializor. Event handler
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        InitializeComponent()
    End Sub

    'Page Loadable. Event Handler
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' This throws for users without rights to MODULE_ID, postbacks included, so nothing below
        ' runs and no data is loaded for them.
        If Not Me(MODULE_ID) Then Throw New Exception("ACCESS DENIED<br/>You might not have permission to view this directory or page.<br/>If you believe you should be able to view this directory or page, please contact your System Administrator.")

        ' Setup runs only on the first request; on postbacks the controls keep their state and the
        ' event handlers do the refreshing.
        If IsPostBack Then Exit Sub

        ' A blank sort key makes the first header click in gridInisialisasi_SortCommand differ
        ' from the stored key, so every column starts ascending.
        Session("SortExp") = ""
        Me.CSSToolbar.UserGroupID = LoggedOnUserGroupID.Trim
        Me.CSSToolbar.MenuID = MODULE_ID.Trim
        setToolbarVisibleButton()

        ' All three panels start hidden; the handlers that load a warehouse show pnlGrid again.
        ShowPanel(pnlGrid, False)
        ShowPanel(panelAddNewRow, False)
        ShowPanel(pnlCheckItem, False)

        ' A True result skips PrepareScreen, the client dialog hookups and the page DataBind.
        Dim _bool As Boolean = Me.ReadQueryString()
        If _bool Then Exit Sub
        PrepareScreen()

        ' The dialogs get each text box's rendered ClientID so the picked code can be written into
        ' that box in the browser.
        lbtnGudang.Attributes.Add("OnClick", "ShowDialogGudang('" & txtKodeGudang.ClientID & "');")
        lblFldKdBarang.Attributes.Add("OnClick", "ShowDialogItem('" & txtFldKdBarang.ClientID & "');")

        ' Binds the whole page, including any data-binding expressions in the markup.
        Me.DataBind()
    End Sub

#Region "Toolbar"

    ''' <summary>
    ''' Only these six buttons are hidden here; the others keep whatever visibility the toolbar
    ''' gives them for this user group and menu.
    ''' </summary>
    Private Sub setToolbarVisibleButton()
        With Me.CSSToolbar
            .VisibleButton(CSSToolbarItem.tidVoid) = False
            .VisibleButton(CSSToolbarItem.tidPrint) = False
            .VisibleButton(CSSToolbarItem.tidDelete) = False
            .VisibleButton(CSSToolbarItem.tidPrevious) = False
            .VisibleButton(CSSToolbarItem.tidNext) = False
            .VisibleButton(CSSToolbarItem.tidSave) = False
        End With
    End Sub

    ''' <summary>
    ''' Dispatches toolbar clicks; every branch that changes data ends by reloading the not-posted
    ''' grid.
    ''' </summary>
    Private Sub mdlToolbar_commandBarClick(ByVal sender As Object, ByVal e As CSSToolbarItem) Handles CSSToolbar.CSSToolbarItemClick
        Select Case e
            Case CSSToolbarItem.tidNew
                'New Process 
                PrepareScreen()

            Case CSSToolbarItem.tidNew
                ShowPanel(pnlGrid, True)
                ShowPanel(panelAddNewRow, False)
                ShowPanel(pnlCheckItem, False)
                UpdateViewGridInisialisasi()

            ' SaveInisialisasi throws when no row is checked, so the refresh and panel changes run
            ' only after a save that got through.
            Case CSSToolbarItem.tidSave
                SaveInisialisasi()
                UpdateViewGridInisialisasi()
                ShowPanel(pnlGrid, True)
                ShowPanel(pnlCheckItem, False)

            ' The grid is reloaded through SelectByGudangLokasiNotPosted after posting, so it
            ' shows the state that remains once posting is done.
            Case CSSToolbarItem.tidApprove
                posting()
                UpdateViewGridInisialisasi()

            Case Else
        End Select
    End Sub

    Private Function ReadQueryString() As Boolean

    End Function

#End Region

#Region "View Change"

    Private Sub PrepareScreen()
        ' SaveInisialisasi parses lblTgl.Text back with the same "dd-MM-yyyy" pattern, so the two
        ' patterns must change together.
        lblTgl.Text = Format(Date.Now, "dd-MM-yyyy")

        ' Order matters: txtKodeGudang must be set before the location list is filled for it, and
        ' the list must be filled before SelectListItem can pick _kdlokasi.
        If Trim(_kdgudang).Length > 0 Then

            txtKodeGudang.Text = Trim(_kdgudang)
            _OpenGudang()

            SetDropDownLisToLokasi(ddlLokasi, txtKodeGudang.Text.Trim, False)
            SelectListItem(ddlLokasi, Trim(_kdlokasi))

            _GetSearchList()

            ShowPanel(pnlGrid, True)
            ShowPanel(panelAddNewRow, False)
            ShowPanel(pnlCheckItem, False)
        Else
            txtKodeGudang.Text = String.Empty
            lblNamaGudang.Text = String.Empty
            ' With no items, ddlLokasi.SelectedItem is Nothing, which the loaders below treat as
            ' an empty location code.
            ddlLokasi.Items.Clear()

        End If

        ' Runs in both branches; with the form cleared it queries with blank warehouse and
        ' location codes.
        UpdateViewGridInisialisasi()
    End Sub

#End Region

#Region "Entry Baru Tanpa Stok Opname"

    ''' <summary>
    ''' Only reloads the not-posted grid for the current warehouse and location.
    ''' </summary>
    Private Sub btnItemStock_Clicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnItemStock.Click
        UpdateViewGridInisialisasi()
    End Sub

    Private Sub btnSave_Clicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click

    End Sub

#End Region

#Region "User Change Event"

    ''' <summary>
    ''' The location list is refilled before the grid and search list reload, so those queries use
    ''' the new list's selection rather than a location from the previous warehouse.
    ''' </summary>
    Private Sub txtKodeGudang_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtKodeGudang.TextChanged
        _OpenGudang()
        SetDropDownLisToLokasi(ddlLokasi, Trim(txtKodeGudang.Text), False)
        UpdateViewGridInisialisasi()
        _GetSearchList()
        ShowPanel(pnlGrid, True)
        ShowPanel(panelAddNewRow, False)
        ShowPanel(pnlCheckItem, False)
    End Sub

    ''' <summary>
    ''' The add-row panel is left as it is; only the grid and search list follow the new location.
    ''' </summary>
    Private Sub ddlLokasi_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlLokasi.SelectedIndexChanged
        UpdateViewGridInisialisasi()
        _GetSearchList()
        ShowPanel(pnlGrid, True)
        ShowPanel(pnlCheckItem, False)
    End Sub

#End Region

#Region "Entry Stock Baru:Di Grid Check Item "
    ''' <summary>
    ''' ItemCreated fires again when the grid rebuilds its rows from view state on a postback, so
    ''' the colorRow handler is reattached on every request, not only after DataBind.
    ''' </summary>
    Private Sub gridCheckItem_ItemCreated(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridCheckItem.ItemCreated
        ' Header, footer and other row types are skipped because only data rows hold the _chkPesan
        ' checkbox.
        If (e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem) Then
            Dim _cbPesan As CheckBox
            _cbPesan = CType(e.Item.FindControl("_chkPesan"), CheckBox)
            _cbPesan.Attributes.Add("OnClick", "javascript:colorRow(this);")
        End If
    End Sub
#End Region

#Region "GridInisialisasi"

    ''' <summary>
    ''' The command names must match the CommandName values in the grid markup exactly, including
    ''' the two leading underscores of "__delete".
    ''' </summary>
    Private Sub gridInisialisasi_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles gridInisialisasi.ItemCommand
        Debug.WriteLine(e.CommandName)
        Select Case e.CommandName

            Case "_AddNewRow"
                ShowPanel(panelAddNewRow, True)
                ClearAddNewRow()

            ' The keys come from hidden labels in the clicked row; a row whose _chkPosting box is
            ' checked throws before _delete is called, so posted items stay.
            Case "__delete"

                Dim _cbPosting As CheckBox
                Dim _lblKdBarang As Label
                Dim _lblKdGudang As Label
                Dim _lblKdLokasi As Label

                _lblKdGudang = CType(e.Item.FindControl("_lblKdGudang"), Label)
                _lblKdLokasi = CType(e.Item.FindControl("_lblKdLokasi"), Label)
                _lblKdBarang = CType(e.Item.FindControl("_lblKdBarang"), Label)
                _cbPosting = CType(e.Item.FindControl("_chkPosting"), CheckBox)

                If _cbPosting.Checked Then
                    Throw New Exception("Maaf, Obat ini telah diposting")
                End If

                _delete(Trim(_lblKdGudang.Text), Trim(_lblKdLokasi.Text), Trim(_lblKdBarang.Text))

            ' Copies the row into the add-row panel and locks the item code, so the save in
            ' _addNewRow finds the same key and updates it; ClearAddNewRow unlocks the code again.
            Case "Edit"
                ShowPanel(panelAddNewRow, True)
                Dim LblKodeBarang As Label = CType(e.Item.FindControl("_lblKodeBarang"), Label)
                Dim LblNmItem As Label = CType(e.Item.FindControl("_lblNmItem"), Label)
                Dim LblQtyDist As Label = CType(e.Item.FindControl("_lblQtyDist"), Label)
                Dim LblSatuan As Label = CType(e.Item.FindControl("_lblSatuan"), Label)
                Dim LblCounter As Label = CType(e.Item.FindControl("_lblCounter"), Label)
                Dim LblFaktor As Label = CType(e.Item.FindControl("_lblFaktor"), Label)

                txtFldKdBarang.Enabled = False
                txtFldKdBarang.Text = Trim(LblKodeBarang.Text)
                txtFldNmItem.Text = Trim(LblNmItem.Text)
                txtFldQtyDist.Text = Trim(LblQtyDist.Text)
                txtFldCounter.Text = Trim(LblCounter.Text)
                txtFldFaktor.Text = Trim(LblFaktor.Text)
                txtSatuan.Text = Trim(LblSatuan.Text)

        End Select

    End Sub

    ''' <summary>
    ''' A non-empty code loads the item master; an empty one resets the fields to the same defaults
    ''' ClearAddNewRow uses, apart from chkNonStock.
    ''' </summary>
    Private Sub txtFldKdBarangChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFldKdBarang.TextChanged
        If Len(txtFldKdBarang.Text) > 0 Then
            _OpenItemFld(DRAVANIXRecStatus.CurrentRecord)
        Else
            txtFldNmItem.Text = String.Empty
            txtFldQtyDist.Text = "0.00"
            txtFldFaktor.Text = "1.00"
            txtSatuan.Text = String.Empty
            txtFldCounter.Text = String.Empty
        End If
    End Sub

#End Region

#Region "Buttons click"

    Private Sub btnDone_click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDone.Click
        ShowPanel(panelAddNewRow, False)
        ClearAddNewRow()
    End Sub

    ''' <summary>
    ''' Runs the page's validators on the server, so a request with a missing or invalid field never
    ''' reaches the database code.
    ''' </summary>
    Private Sub btnAddNewRow_click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddNewRow.Click
        Page.Validate()

        If Not Page.IsValid Then Exit Sub

        _addNewRow()
    End Sub

#End Region

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Restores the add-row defaults of quantity "0.00" and factor "1.00" and re-enables the code
    ''' box that an Edit disabled.
    ''' </summary>
    Private Sub ClearAddNewRow()
        txtFldKdBarang.Enabled = True
        txtFldKdBarang.Text = String.Empty
        chkNonStock.Checked = False
        txtFldNmItem.Text = String.Empty
        txtFldQtyDist.Text = "0.00"
        txtFldFaktor.Text = "1.00"
        txtSatuan.Text = String.Empty
        txtFldCounter.Text = String.Empty
    End Sub

    ''' <summary>
    ''' Steps run in a fixed order: the authorisation check returns early, CheckHistory throws to
    ''' abort, and only then is the row written. For example, an item already present for this
    ''' warehouse and location makes SelectOne return one row, so Update overwrites its quantity
    ''' instead of inserting a duplicate.
    ''' </summary>
    Private Sub _addNewRow()
        ' On failure a message box is shown and nothing is written.
        If Not OtorisasiUserGroupGudangLokasi(LoggedOnUserGroupID.Trim, txtKodeGudang.Text.Trim, ddlLokasi.SelectedItem.Value.Trim, "FM_") Then
            CommonFunction.MsgBox(Me, "Anda Tidak Memiliki Otorisasi Untuk Melakukan Transaksi Di Gudang " & lblNamaGudang.Text.Trim & " dan Lokasi " & ddlLokasi.SelectedItem.Text.Trim)
            Exit Sub
        End If


        Me.CheckHistory()

        Dim _oBussObject As DRAVANIX.BussinessRules.inisialisasi
        _oBussObject = New DRAVANIX.BussinessRules.inisialisasi()

        Dim _bool As Boolean = False
        Dim _boolIn As Boolean = False

        With _oBussObject
            .KdGudang = Trim(txtKodeGudang.Text)
            .KdLokasi = Trim(ddlLokasi.SelectedItem.Value)
            .KdBarang = Trim(txtFldKdBarang.Text)

            ' The keys are set again after the lookup, so the write always uses the form's values.
            _boolIn = (.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0)

            .KdGudang = Trim(txtKodeGudang.Text)
            .KdLokasi = Trim(ddlLokasi.SelectedItem.Value)
            .KdBarang = Trim(txtFldKdBarang.Text)
            ' CDbl parses with the current culture and throws on text it cannot read.
            .Qty = CDbl(txtFldQtyDist.Text)
            ' The stored unit code comes from the item master's "Satuankc" column, not from
            ' txtSatuan, which holds the unit's display name.
            .Satuan = CommonFunction.GetKdSatuanBarang(.KdBarang, "Satuankc")
            .lupdate1 = Date.Now
            .updater = Trim(LoggedOnUserID)

            If _boolIn Then
                _bool = .Update()
            Else
                _bool = .Insert()
            End If

            ' On a failed write the panel keeps the user's input so it can be corrected.
            If _bool Then
                UpdateViewGridInisialisasi()
                ClearAddNewRow()
            End If
        End With

        _oBussObject.Dispose()
        _oBussObject = Nothing

    End Sub

    ''' <summary>
    ''' Throws to stop _addNewRow: first when the item already has transactions at this warehouse
    ''' and location, then when it has no stock price. The Finally block disposes the object even
    ''' when one of these throws.
    ''' </summary>
    Private Sub CheckHistory()
        Dim _oBussObject As DRAVANIX.BussinessRules.inisialisasi
        _oBussObject = New DRAVANIX.BussinessRules.inisialisasi()

        Try
        With _oBussObject
            .KdGudang = Trim(Me.txtKodeGudang.Text)
            .KdLokasi = Trim(Me.ddlLokasi.SelectedItem.Value)
            .KdBarang = Trim(Me.txtFldKdBarang.Text)

            If ._IfHistoryExist Then Throw New Exception("Maaf, Barang ini telah pernah ada transaksi di gudang dan lokasi ini, lakukan penambahan stock dengan menu penyesuaian stock atau dengan stock opname")
            If ._IfHargaEmpty Then Throw New Exception("Maaf, Barang ini belum mempunyai harga stock")


        End With

        Finally
        _oBussObject.Dispose()
        _oBussObject = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Deletes by the full warehouse, location and item key; the grid is reloaded only when Delete
    ''' reports success.
    ''' </summary>
    Private Sub _delete(ByVal kdgudang As String, ByVal kdlokasi As String, ByVal kdbarang As String)
        Dim _oBussObject As DRAVANIX.BussinessRules.inisialisasi
        _oBussObject = New DRAVANIX.BussinessRules.inisialisasi()

        With _oBussObject
            .KdGudang = Trim(kdgudang)
            .KdLokasi = Trim(kdlokasi)
            .KdBarang = Trim(kdbarang)
            If .Delete() Then
                UpdateViewGridInisialisasi()
            End If
        End With

        _oBussObject.Dispose()
        _oBussObject = Nothing
    End Sub

    ''' <summary>
    ''' A missing location selection becomes an empty code rather than an error.
    ''' </summary>
    Private Sub UpdateViewGridInisialisasi()

        Dim _dtb As DataTable
        Dim _kdlokasi As String = String.Empty

        If IsNothing(ddlLokasi.SelectedItem) Then
            _kdlokasi = String.Empty
        Else
            _kdlokasi = ddlLokasi.SelectedItem.Value
        End If


        Dim _oBussObject As DRAVANIX.BussinessRules.inisialisasi
        _oBussObject = New DRAVANIX.BussinessRules.inisialisasi()

        With _oBussObject
            .KdGudang = Trim(txtKodeGudang.Text)
            .KdLokasi = Trim(_kdlokasi)

            _dtb = .SelectByGudangLokasiNotPosted()

        End With

        _oBussObject.Dispose()
        _oBussObject = Nothing

        gridInisialisasi.DataSource = _dtb.DefaultView
        gridInisialisasi.DataBind()

        ' The view is kept so BindDataGrid can re-sort it without querying again; the other grid
        ' loaders do not update it, so a header click afterwards shows this not-posted list again.
        Session("DictatedDV") = _dtb.DefaultView
    End Sub

    ''' <summary>
    ''' Fills gridInisialisasi with the rows matching a name for the current warehouse and location,
    ''' without touching the session view used for sorting.
    ''' </summary>
    Private Sub UpdateViewGridItemPostedByName(ByVal nama As String)
        Dim _dtb As DataTable
        Dim _kdlokasi As String = String.Empty

        If IsNothing(ddlLokasi.SelectedItem) Then
            _kdlokasi = String.Empty
        Else
            _kdlokasi = ddlLokasi.SelectedItem.Value
        End If


        Dim _oBussObject As DRAVANIX.BussinessRules.inisialisasi
        _oBussObject = New DRAVANIX.BussinessRules.inisialisasi()

        With _oBussObject
            .Nama = Trim(nama)
            .KdGudang = Trim(txtKodeGudang.Text)
            .KdLokasi = Trim(_kdlokasi)

            _dtb = .SelectForItemPostedByName()

        End With

        _oBussObject.Dispose()
        _oBussObject = Nothing

        gridInisialisasi.DataSource = _dtb.DefaultView
        gridInisialisasi.DataBind()
    End Sub

    ''' <summary>
    ''' Fills gridCheckItem, the grid whose checked rows SaveInisialisasi reads, with the items
    ''' matching a name.
    ''' </summary>
    Private Sub UpdateViewGridItemPerLokasi(ByVal nama As String)
        Dim _dtb As DataTable
        Dim _kdlokasi As String = String.Empty

        If IsNothing(ddlLokasi.SelectedItem) Then
            _kdlokasi = String.Empty
        Else
            _kdlokasi = ddlLokasi.SelectedItem.Value
        End If

        Dim _oBussObject As DRAVANIX.BussinessRules.inisialisasi
        _oBussObject = New DRAVANIX.BussinessRules.inisialisasi()

        With _oBussObject
            .Nama = Trim(nama)
            .KdGudang = Trim(txtKodeGudang.Text)
            .KdLokasi = Trim(_kdlokasi)

            _dtb = .SelectForGridCheckItem()

        End With

        _oBussObject.Dispose()
        _oBussObject = Nothing

        gridCheckItem.DataSource = _dtb.DefaultView
        gridCheckItem.DataBind()
    End Sub

    ''' <summary>
    ''' With CurrentRecord the typed code is kept; with any other status the code is replaced by the
    ''' found record's code. When nothing is found, only CurrentRecord clears the fields, and other
    ''' statuses leave the form as it was.
    ''' </summary>
    Private Sub _OpenItemFld(ByVal recStatus As DRAVANIXRecStatus)
        If Len(txtFldKdBarang.Text.Trim) = 0 Then Exit Sub

        Dim _oBussObject As New DRAVANIX.BussinessRules.inventoryItem
        With _oBussObject
            .KdBarang = txtFldKdBarang.Text

            If (.SelectOne(recStatus).Rows.Count > 0) Then

                If Not (recStatus = DRAVANIXRecStatus.CurrentRecord) Then txtFldKdBarang.Text = .KdBarang.Value
                txtFldNmItem.Text = .Nmdesc1.Value.Trim
                chkNonStock.Checked = .NonStock.Value

                ' A found item starts with quantity and factor "1", while an empty or unknown code
                ' falls back to "0.00" and "1.00".
                txtFldQtyDist.Text = "1"
                txtSatuan.Text = CommonFunction.GetNmUserFromSTDFIELDDT("SATUAN", .Satuankc)
                txtFldFaktor.Text = "1"

            Else
                If Not (recStatus = DRAVANIXRecStatus.CurrentRecord) Then Exit Sub
                txtFldKdBarang.Text = String.Empty
                chkNonStock.Checked = False
                txtFldNmItem.Text = String.Empty
                txtFldQtyDist.Text = "0.00"
                txtFldFaktor.Text = "1.00"
                txtSatuan.Text = String.Empty
                txtFldCounter.Text = String.Empty

            End If
        End With

        _oBussObject.Dispose()
        _oBussObject = Nothing
    End Sub

    ''' <summary>
    ''' Shows the warehouse name, or blanks it when no warehouse matches the code.
    ''' </summary>
    Private Sub _OpenGudang()
        Dim _oBussObject As New DRAVANIX.BussinessRules.gudang
        With _oBussObject
            .KdGudang = Trim(Me.txtKodeGudang.Text)

            If (.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count() > 0) Then

                Me.lblNamaGudang.Text = Trim(.NmGudang.Value)

            Else

                Me.lblNamaGudang.Text = String.Empty

            End If
        End With

        _oBussObject.Dispose()
        _oBussObject = Nothing
    End Sub

    ''' <summary>
    ''' Has no Handles clause; the clicked entry's CommandName is used as the name filter for
    ''' gridInisialisasi.
    ''' </summary>
    Public Sub HandleItemSearchCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataListCommandEventArgs)
        UpdateViewGridItemPostedByName(e.CommandName)

    End Sub

    ''' <summary>
    ''' Binds listSearch to the search list of the current warehouse and location, treating a
    ''' missing location selection as empty.
    ''' </summary>
    Private Sub _GetSearchList()
        Dim _dtb As DataTable
        Dim _kdlokasi As String = String.Empty

        If IsNothing(ddlLokasi.SelectedItem) Then
            _kdlokasi = String.Empty
        Else
            _kdlokasi = ddlLokasi.SelectedItem.Value
        End If

        Dim _oBussObject As DRAVANIX.BussinessRules.inisialisasi
        _oBussObject = New DRAVANIX.BussinessRules.inisialisasi()

        With _oBussObject
            .KdGudang = Trim(txtKodeGudang.Text)
            .KdLokasi = Trim(_kdlokasi)

            _dtb = .SelectForSearchList()

        End With

        _oBussObject.Dispose()
        _oBussObject = Nothing

        listSearch.DataSource = _dtb
        listSearch.DataBind()
    End Sub

    ''' <summary>
    ''' ByRef so the caller's variable receives the new table; SaveInisialisasi fills these five
    ''' columns, with qty typed Double.
    ''' </summary>
    Private Sub createTmpTable(ByRef tbl As DataTable)

        tbl = New DataTable
        With tbl
            .Columns.Add("kdgudang", Type.GetType("System.String"))
            .Columns.Add("kdlokasi", Type.GetType("System.String"))
            .Columns.Add("kdbarang", Type.GetType("System.String"))
            .Columns.Add("qty", Type.GetType("System.Double"))
            .Columns.Add("satuan", Type.GetType("System.String"))
        End With

    End Sub

    ''' <summary>
    ''' The location status check runs only when the "stlokasi" setting equals "1", and it runs
    ''' before any row is collected.
    ''' </summary>
    Private Sub SaveInisialisasi()

        If GetSettingParameter("stlokasi", HisConfiguration.AppId) = "1" Then
            Dim _modulessid As String = "1007"
            cekStatusLokasi(Trim(txtKodeGudang.Text), Trim(ddlLokasi.SelectedItem.Value), Trim(_modulessid))

        End If

        Dim i As Integer
        i = 0
        Dim _sb As New System.Text.StringBuilder
        Dim _dtb As DataTable
        Dim _chkPesan As CheckBox
        Dim _lblKdBarang As Label
        Dim _lblSatuan As Label
        Dim _txtQty As TextBox
        Dim _dlgItem As DataGridItem
        Dim _drow As DataRow

        createTmpTable(_dtb)

        ' Warehouse and location come from the form for every row; only the item, quantity and
        ' unit come from the checked grid rows. For example, five rows with two checked give two
        ' table rows and i = 2.
        For Each _dlgItem In gridCheckItem.Items

            _chkPesan = CType(_dlgItem.FindControl("_chkPesan"), CheckBox)
            _lblKdBarang = CType(_dlgItem.FindControl("_lblKdBarang"), Label)
            _txtQty = CType(_dlgItem.FindControl("txtQty"), TextBox)
            _lblSatuan = CType(_dlgItem.FindControl("_lblSatuan"), Label)

            If _chkPesan.Checked Then

                i = i + 1

                _drow = _dtb.NewRow

                _drow("kdgudang") = Trim(txtKodeGudang.Text)
                _drow("kdlokasi") = Trim(ddlLokasi.SelectedItem.Value)
                _drow("kdbarang") = Trim(_lblKdBarang.Text)
                ' A blank or non-numeric quantity in a checked row makes CDbl throw, so no row in
                ' the batch is written.
                _drow("qty") = CDbl(Trim(_txtQty.Text))
                _drow("satuan") = Trim(_lblSatuan.Text)

                _dtb.Rows.Add(_drow)

            End If
        Next

        ' Thrown before any write, so an empty selection leaves the database unchanged.
        If i = 0 Then
            Throw New Exception("Anda belum memilih item !")

        End If

        Dim _oBussObject As DRAVANIX.BussinessRules.inisialisasi
        _oBussObject = New DRAVANIX.BussinessRules.inisialisasi()

        ' The transaction date is the page's displayed date, parsed back with the pattern
        ' PrepareScreen used.
        _oBussObject.InsertInisialisasi(_dtb, CommonFunction.CDate(lblTgl.Text, "dd-MM-yyyy"), LoggedOnUserID)

        _oBussObject.Dispose()
        _oBussObject = Nothing

    End Sub

    ''' <summary>
    ''' Posts the whole warehouse and location at once, not single rows, using the
    ''' stock-initialisation transaction type and the code "001".
    ''' </summary>
    Private Sub posting()
        Dim _his As New DRAVANIX.BussinessRules.History

        _his.kdGudang = Trim(txtKodeGudang.Text)
        _his.kdLokasi = Trim(ddlLokasi.SelectedItem.Value)
        _his.DoPosting(transType.insialisasiStock, "001")
    End Sub

#End Region

#Region "Old Method For Sorting Column in Grid"

    ''' <summary>
    ''' The sort is applied to the stored view and saved back; an empty expression rebinds the view
    ''' in its current order.
    ''' </summary>
    Private Sub BindDataGrid(ByVal sortExpression As String)
        Dim dv As DataView = CType(Session("DictatedDV"), DataView)

        If Not (sortExpression.Length = 0) Then
            dv.Sort = sortExpression
            Session("DictatedDV") = dv
        End If

        gridInisialisasi.DataSource = dv
        gridInisialisasi.DataBind()
    End Sub

    ''' <summary>
    ''' The same column clicked again flips the direction, and a new column starts ascending. For
    ''' example, clicking "kdbarang" twice gives "kdbarang asc" and then "kdbarang desc", and
    ''' clicking "qty" next gives "qty asc".
    ''' </summary>
    Private Sub gridInisialisasi_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridInisialisasi.SortCommand
        Dim sortExpression As String = CStr(Session("SortExp"))
        Dim sortDirection As String = CStr(Session("SortDir"))


        If Not (sortExpression = e.SortExpression) Then
            sortExpression = e.SortExpression
            sortDirection = "asc"
        Else
            If (sortDirection = "asc") Then
                sortDirection = "desc"
            Else
                sortDirection = "asc"
            End If
        End If
        Session("SortExp") = sortExpression
        Session("SortDir") = sortDirection


        Dim sortExp As String
        Dim sortDir As String
        sortExp = CStr(Session("SortExp"))
        sortDir = CStr(Session("SortDir"))
        BindDataGrid(sortExp & " " & sortDir)
    End Sub

#End Region

End Class
End Namespace
