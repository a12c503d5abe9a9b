' Code-behind for an ASP.NET Web Forms page that edits one inventory item record and the item's
' two child lists, shown in dgZatAktif and dgIndikasi. Page_Load checks access. On the first
' request it resets the form and, when query key i carries an item code, loads that item through
' _Open. On postbacks, toolbar clicks go to _Open, _update and _delete, and TextChanged handlers
' show the names for typed codes. Nearly every method reads the current item key from txtKodeItem,
' so loading, grid refreshes and child-row saves all depend on that box holding the code the user
' sees. _update writes the record, logs price or markup changes for items that already exist, then
' reloads the item through _Open.
#Region " Imports "

Imports System
Imports System.Data
Imports System.Data.SqlTypes



Imports DRAVANIX.BussinessRules
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports DRAVANIX.UI.Web.UI.WebControls
Imports DRAVANIX.Common.Utility
Imports DRAVANIX.Common

#End Region

Namespace Web.secure.master.InventoryItem.MasterItem
''' <summary>
''' Holds almost no state of its own between postbacks. The working state lives in control values,
''' chiefly txtKodeItem, because _kodeItem is refilled only from the query string.
''' </summary>
Public Class masterItem
    Inherits PageBase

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

#Region " Declaration "
    ''' <summary>
    ''' Item code copied from query key i by ReadQueryString. It is not kept across postbacks, so
    ''' later handlers take the key from txtKodeItem instead.
    ''' </summary>
    Dim _kodeItem As String
#End Region
    ''' <summary>
    ''' Menu id given to the toolbar. It is also the key for the Me.Item permission check in
    ''' Page_Load.
    ''' </summary>
    Private MODULE_ID As String = "81011"

#Region " Page Event Handlers "

    ''' <summary>
    ''' Toolbar setup and the permission check run on every request, postbacks included, because
    ''' they come before the IsPostBack exit. Loading and the client-side script wiring run only on
    ''' the first request.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CSSToolbar.UserGroupID = LoggedOnUserGroupID
        CSSToolbar.MenuID = MODULE_ID.Trim
        setToolbarVisibleButton()
        ' Me.Item(MODULE_ID) must be True. Otherwise the exception ends the request before any
        ' data is read or any handler runs.
        If Me.Item(MODULE_ID) = False Then
            Throw New Exception("ACCESS DENIED<br/>You might not have permission to view this directory or page.<br/>If you believe you should be able to view this directory or page, please contact your System Administrator.")
        End If
        ' On postbacks the controls keep their posted and viewstate values, and the event handlers
        ' do the work. Nothing below runs again.
        If IsPostBack Then Exit Sub

        Dim fRead As Boolean
        fRead = ReadQueryString()

        CommonFunction.ShowPanel(panelZatAktifAddNewRow, False)
        CommonFunction.ShowPanel(panelIndikasiAddNewRow, False)

        ' Both branches call prepareScreen, which empties txtKodeItem. That is why the
        ' query-string code is written back afterwards: _Open later reads it from the box.
        If fRead Then
            prepareScreen()
            txtKodeItem.Text = _kodeItem.Trim
        Else
            prepareScreen()
        End If

        ' Client-side lookup wiring. Each link opens a search dialog and each text box gets a key
        ' handler, and both receive the target box ClientID so the chosen code is written into
        ' that box.
        lbtnKodeItem.Attributes.Add("OnClick", "ShowDialogItemAll('" & txtKodeItem.ClientID & "');")
        txtKodeItem.Attributes.Add("OnKeyDown", "HookKeyCode(urlbitemall,document.getElementById('" & txtKodeItem.ClientID & "').value,'" & txtKodeItem.ClientID & "');")

        lbtnKodeGudang.Attributes.Add("OnClick", "ShowDialogGudang('" & txtKodeGudang.ClientID & "');")
        txtKodeGudang.Attributes.Add("OnKeyDown", "HookKeyCode(urlbgudang,document.getElementById('" & txtKodeGudang.ClientID & "').value,'" & txtKodeGudang.ClientID & "','kode');")

        lbtnProdusen.Attributes.Add("OnClick", "ShowDialogSupplierProd('" & txtKodeProdusen.ClientID & "');")
        txtKodeProdusen.Attributes.Add("OnKeyDown", "HookKeyCode(urlbsupplierprod,document.getElementById('" & txtKodeProdusen.ClientID & "').value,'" & txtKodeProdusen.ClientID & "','kode');")

        lbtnPBF1.Attributes.Add("OnClick", "ShowDialogSupplierSome('" & txtPBF1.ClientID & "');")
        txtPBF1.Attributes.Add("OnKeyDown", "HookKeyCode(urlbsuppliersome,document.getElementById('" & txtPBF1.ClientID & "').value,'" & txtPBF1.ClientID & "','kode');")

        lbtnPBF2.Attributes.Add("OnClick", "ShowDialogSupplierSome('" & txtPBF2.ClientID & "');")
        txtPBF2.Attributes.Add("OnKeyDown", "HookKeyCode(urlbsuppliersome,document.getElementById('" & txtPBF2.ClientID & "').value,'" & txtPBF2.ClientID & "','kode');")

        lbtnTherapi.Attributes.Add("OnClick", "ShowDialogTherapi('" & txtKodeTherapi.ClientID & "');")
        txtKodeTherapi.Attributes.Add("OnKeyDown", "HookKeyCode(urltherapi,document.getElementById( '" & txtKodeTherapi.ClientID & "').value,'" & txtKodeTherapi.ClientID & "','kode');")

        ' The therapy detail lookup also sends the current txtKodeTherapi value, directly to the
        ' dialog and as a kdl argument in the key handler. Detail codes are therefore looked up
        ' together with the chosen therapy.
        lbtnDtTherapi.Attributes.Add("OnClick", "ShowDialogTherapiDetail('" & txtKodeDtTherapi.ClientID & "', document.getElementById('" & txtKodeTherapi.ClientID & "').value);")
        txtKodeDtTherapi.Attributes.Add("OnKeyDown", "HookKeyCode(urltherapidet,document.getElementById('" & txtKodeDtTherapi.ClientID & "').value,'" & txtKodeDtTherapi.ClientID & "','kode', '&kdl='+document.getElementById('" & txtKodeTherapi.ClientID & "').value);")

        lbtnKodeZatAktif.Attributes.Add("OnClick", "ShowDialogZatAktif('" & AddNewRow_txtKodeZatAktif.ClientID & "');")
        AddNewRow_txtKodeZatAktif.Attributes.Add("OnKeyDown", "HookKeyCode(urlzataktif,document.getElementById('" & AddNewRow_txtKodeZatAktif.ClientID & "').value,'" & AddNewRow_txtKodeZatAktif.ClientID & "','kode');")

        lbtnKodeIndikasi.Attributes.Add("OnClick", "ShowDialogIndikasi('" & AddNewRow_txtKodeIndikasi.ClientID & "');")
        AddNewRow_txtKodeIndikasi.Attributes.Add("OnKeyDown", "HookKeyCode(urlindikasi,document.getElementById('" & AddNewRow_txtKodeIndikasi.ClientID & "').value,'" & AddNewRow_txtKodeIndikasi.ClientID & "','kditem');")

        ' ddlJenisItem is filled here and not in initField, so the initField call inside _Open
        ' does not rebuild it. It must be filled before _Open so the stored Jenis can be selected.
        CommonFunction.SetDropDownLisToStdData(ddlJenisItem, "JNITEMFM", False)
        ' Loads the item only when the query string supplied a code. With no code the form stays
        ' as prepareScreen left it.
        If fRead Then _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)

        ' Binds the page's data expressions. The two grids are bound separately inside _Open and
        ' the child-row methods.
        DataBind()
        CommonFunction.Focus(Me, txtKodeItem.ClientID)
    End Sub

    ''' <summary>
    ''' Hides the zat aktif entry panel without saving. A row is stored only through btnAddNewRow.
    ''' </summary>
    Private Sub btnDone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDone.Click
        CommonFunction.ShowPanel(panelZatAktifAddNewRow, False)
    End Sub

    ''' <summary>
    ''' Hides the indikasi entry panel without saving. A row is stored only through btnAddNewRow1.
    ''' </summary>
    Private Sub btnDone1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDone1.Click
        CommonFunction.ShowPanel(panelIndikasiAddNewRow, False)
    End Sub

    ''' <summary>
    ''' Saves the indikasi code typed in the entry panel for the current item, then clears the boxes
    ''' and rebinds the grid.
    ''' </summary>
    Private Sub btnAddNewRow1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddNewRow1.Click
        _updateIndikasi()
    End Sub

    ''' <summary>
    ''' Saves the zat aktif code typed in the entry panel for the current item, then clears the
    ''' boxes and rebinds the grid.
    ''' </summary>
    Private Sub btnAddNewRow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddNewRow.Click
        _updateZatAktif()
    End Sub

    ''' <summary>
    ''' Fills the name box for a typed zat aktif code. An unknown code empties the name box.
    ''' </summary>
    Private Sub AddNewRow_txtKodeZatAktif_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNewRow_txtKodeZatAktif.TextChanged
        _openZatAktif()
    End Sub

    Private Sub AddNewRow_txtKodeIndikasi_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNewRow_txtKodeIndikasi.TextChanged
        _OpenIndikasi(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
    End Sub

    ''' <summary>
    ''' Leaving the code box after typing posts back and loads that code as the current record.
    ''' Focus then moves to the name box.
    ''' </summary>
    Private Sub txtKodeItem_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKodeItem.TextChanged

        _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
        CommonFunction.Focus(Me, txtNamaItem.ClientID)
    End Sub

    ''' <summary>
    ''' Shows the warehouse name, then rebuilds ddlLokasi from the new warehouse code. Any location
    ''' chosen earlier is lost and must be chosen again.
    ''' </summary>
    Private Sub txtKodeGudang_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKodeGudang.TextChanged
        _openGudang(txtKodeGudang.Text)
        CommonFunction.SetDropDownLisToLokasi(ddlLokasi, txtKodeGudang.Text, False)
    End Sub

    ''' <summary>
    ''' One handler serves the three supplier boxes and picks the label by the sender's ID. That is
    ''' why _Open can call it directly with a box as sender. An ID outside the three leaves every
    ''' label unchanged.
    ''' </summary>
    Private Sub supplier_OnTextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKodeProdusen.TextChanged, txtPBF1.TextChanged, txtPBF2.TextChanged
        Dim myTb As TextBox = sender
        Select Case myTb.ID
            Case "txtKodeProdusen" : _openSupplier(myTb.Text, lblNamaProdusen)
            Case "txtPBF1" : _openSupplier(myTb.Text, lblPBF1)
            Case "txtPBF2" : _openSupplier(myTb.Text, lblPBF2)
        End Select
    End Sub

    Private Sub ddlTender_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlTender.SelectedIndexChanged
        ' When the selected tender value equals the fldtender setting, the tender fields stay as
        ' they are. Any other choice clears txtPBF2 and lblPBF2 and sets the tender price and
        ' discount to 0.00.
        If ddlTender.SelectedItem.Value = DRAVANIX.Common.Methods.GetSettingParameter("fldtender", DRAVANIX.Common.HisConfiguration.AppId) Then
            Exit Sub
        End If

        txtPBF2.Text = String.Empty
        lblPBF2.Text = String.Empty
        txtHargaTender.Text = "0.00"
        txtDiscountTender.Text = "0.00"
    End Sub

    ''' <summary>
    ''' Shows the therapy name for the typed code. The sender is cast to TextBox, so only a text box
    ''' may raise this handler.
    ''' </summary>
    Private Sub txtKodeTherapi_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKodeTherapi.TextChanged
        Dim myTb As TextBox = sender
        _openTherapi(myTb.Text, lblNamaTherapi)
    End Sub

    ''' <summary>
    ''' The detail name lookup also uses txtKodeTherapi, so the therapy code should be set before
    ''' the detail code for the detail name to resolve.
    ''' </summary>
    Private Sub txtKodeDtTherapi_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKodeDtTherapi.TextChanged
        Dim myTb As TextBox = sender
        _openDtTherapi(myTb.Text, lblNamaDtTherapi)
    End Sub

    ''' <summary>
    ''' Handles dgZatAktif commands. _AddNewRow opens an empty entry panel, select loads the clicked
    ''' row's code into the panel, and __delete removes the link. The code comes from the row's
    ''' _lblKdZatAktif label, and a row without that label is ignored.
    ''' </summary>
    Private Sub grid_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgZatAktif.ItemCommand
        Dim cmdname As String
        cmdname = e.CommandName

        Dim myLbl As Label
        If cmdname = "_AddNewRow" Then
            CommonFunction.ShowPanel(panelZatAktifAddNewRow, True)
            clearAddNewRow()
            CommonFunction.Focus(Me, AddNewRow_txtKodeZatAktif.ClientID)

        ElseIf cmdname = "select" Then
            CommonFunction.ShowPanel(panelZatAktifAddNewRow, True)
            ' select shows both entry panels, the indikasi panel as well as the zat aktif one.
            CommonFunction.ShowPanel(panelIndikasiAddNewRow, True)
            myLbl = e.Item.FindControl("_lblKdZatAktif")
            If Not myLbl Is Nothing Then
                ' The label text is trimmed and upper-cased before the name lookup, so the code
                ' box shows the normalised code.
                AddNewRow_txtKodeZatAktif.Text = Trim(myLbl.Text.Trim.ToUpper)
                _openZatAktif()
            End If

        ElseIf cmdname = "__delete" Then
            myLbl = e.Item.FindControl("_lblKdZatAktif")
            If Not myLbl Is Nothing Then
                _deleteZatAktif(myLbl.Text)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same pattern for dgIndikasi, with its own command names _AddNewRow1, select and __delete1,
    ''' and the row label _lblKdIndikasi.
    ''' </summary>
    Private Sub dgIndikasi_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgIndikasi.ItemCommand
        Dim cmdname As String
        cmdname = e.CommandName

        Dim myLbl As Label
        If cmdname = "_AddNewRow1" Then
            CommonFunction.ShowPanel(panelIndikasiAddNewRow, True)
            clearAddNewRow1()
            CommonFunction.Focus(Me, AddNewRow_txtKodeIndikasi.ClientID)

        ElseIf cmdname = "select" Then
            CommonFunction.ShowPanel(panelIndikasiAddNewRow, True)
            myLbl = e.Item.FindControl("_lblKdIndikasi")
            If Not myLbl Is Nothing Then
                AddNewRow_txtKodeIndikasi.Text = Trim(myLbl.Text.Trim.ToUpper)
                _OpenIndikasi(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
            End If

        ElseIf cmdname = "__delete1" Then
            myLbl = e.Item.FindControl("_lblKdIndikasi")
            If Not myLbl Is Nothing Then
                _deleteIndikasi(myLbl.Text)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only data rows get the confirmation script on their delete image button. If
    ''' dlgDeleteRecordInGrid returns false, the browser cancels the submit and the __delete command
    ''' never reaches the server. Header and footer rows are left alone.
    ''' </summary>
    Private Sub grid_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles dgZatAktif.ItemCreated
        Select Case e.Item.ItemType
            Case ListItemType.Footer
            Case ListItemType.Item, ListItemType.AlternatingItem
                Dim myImgButton As ImageButton = e.Item.FindControl("__ibtnDelete")
                If Not myImgButton Is Nothing Then
                    myImgButton.Attributes.Add("OnClick", "javascript:return dlgDeleteRecordInGrid();")
                End If
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Same confirmation wiring for dgIndikasi, on the button named __ibtnDelete1.
    ''' </summary>
    Private Sub dgIndikasi_ItemCreated1(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles dgIndikasi.ItemCreated
        Select Case e.Item.ItemType
            Case ListItemType.Footer
            Case ListItemType.Item, ListItemType.AlternatingItem
                Dim myImgButton As ImageButton = e.Item.FindControl("__ibtnDelete1")
                If Not myImgButton Is Nothing Then
                    myImgButton.Attributes.Add("OnClick", "javascript:return dlgDeleteRecordInGrid();")
                End If
            Case Else
        End Select
    End Sub

#End Region

#Region " Prepare Screen "
    ''' <summary>
    ''' Copies query key i into _kodeItem and returns True only when it is non-empty. Len treats a
    ''' missing key, which comes back as Nothing, as length 0, so an absent key returns False.
    ''' </summary>
    Private Function ReadQueryString() As Boolean
        _kodeItem = Request.QueryString("i")
        Return Len(_kodeItem) > 0
    End Function

    ''' <summary>
    ''' Makes an item code fit for a single-quoted JavaScript string inside a URL. It first
    ''' percent-encodes the code as a URL data component, then escapes the result for a JavaScript
    ''' literal, and Nothing becomes an empty string. Example: A B&amp;C becomes A%20B%26C.
    ''' </summary>
    Private Shared Function ItemCodeArg(ByVal value As String) As String
        Return System.Web.HttpUtility.JavaScriptStringEncode(Uri.EscapeDataString(If(value, String.Empty)))
    End Function


    ''' <summary>
    ''' Resets the form to new-item defaults. Text boxes are emptied, amounts become 0.00, lead time
    ''' 1, safety time 7, safety stock 0. The item is marked active, with rbtnStatis chosen and
    ''' every other radio cleared.
    ''' </summary>
    Private Sub prepareScreen()
        txtKodeItem.Text = String.Empty
        chkApproval.Checked = False
        chkStatusAktif.Checked = True
        chkdiskontrans.Checked = False
        txtNamaItem.Text = String.Empty
        txtNamaItem2.Text = String.Empty
        txtBarcodeID.Text = String.Empty

        txtKadar.Text = "0.00"
        rbtnSK.Checked = False
        rbtnSP.Checked = False
        rbtnPSK.Checked = False
        rbtnPSP.Checked = False
        rbtnDinamis.Checked = False
        rbtnStatis.Checked = True

        txtMarkupSatuan.Text = String.Empty
        txtHET.Text = "0.00"
        txtDiscount.Text = "0.00"
        txtDiscPasien.Text = "0.00"
        txtHJStandart.Text = "0.00"
        txtToleransiQty.Text = "0.00"
        txtToleransiNilai.Text = "0.00"
        chkPPn.Checked = False
        lblHargaSatuanBesar.Text = "0.00"
        lblHargaSatuanKecil.Text = "0.00"
        lblHargaSatuanKecilPPn.Text = "0.00"
        lblHargaRata2.Text = "0.00"
        lblHargaLama.Text = "0.00"
        lblABCStatus.Text = String.Empty
        txtKodeGudang.Text = String.Empty
        txtKodeProdusen.Text = String.Empty
        txtKodeTherapi.Text = String.Empty
        txtKodeDtTherapi.Text = String.Empty
        txtPBF1.Text = String.Empty
        txtPBF2.Text = String.Empty
        txtLeadTime.Text = "1"
        txtSafetyStock.Text = "0"
        txtSafetyTime.Text = "7"
        chkCekExpired.Checked = False
        chkFormalium.Checked = False
        lblQtyOnOrder.Text = "0"

        txtUserPJ.Text = String.Empty
        txtBackward.Text = "0"
        txtForward.Text = "0"

        chkNonStock.Checked = False

        lblNamaGudang.Text = String.Empty
        lblNamaProdusen.Text = String.Empty
        lblNamaTherapi.Text = String.Empty
        lblNamaDtTherapi.Text = String.Empty
        lblPBF1.Text = String.Empty
        lblPBF2.Text = String.Empty

        ' Removing the OnClick scripts of the five popup buttons stops them opening pages for the
        ' previous item. _Open or _update adds the scripts back once an item is loaded or saved.
        btnKonversiSatuan.Attributes.Remove("OnClick")

        btnZatAktif.Attributes.Remove("OnClick")
        btnSubstitusi.Attributes.Remove("OnClick")
        btnUbahHarga.Attributes.Remove("OnClick")
        btnKontrakPembelian.Attributes.Remove("OnClick")

        txtHargaTender.Text = "0.00"
        txtDiscountTender.Text = "0.00"

        CommonFunction.Focus(Me, txtKodeItem.ClientID)
        ddlLokasi.Items.Clear()
        ' initField rebuilds the dropdowns so their selections reset too. It clears ddlLokasi as
        ' well, which stays empty until a warehouse code is entered.
        initField()
        CommonFunction.Focus(Me, txtKodeItem.ClientID)

        chkDiscountGetVoucher.Checked = False
        chkVoucher.Checked = False
    End Sub


    ''' <summary>
    ''' Empties and re-enables both zat aktif entry boxes so a fresh row can be typed.
    ''' </summary>
    Private Sub clearAddNewRow()
        AddNewRow_txtKodeZatAktif.Text = String.Empty
        AddNewRow_txtKodeZatAktif.Enabled = True
        AddNewRow_txtNamaZatAktif.Text = String.Empty
        AddNewRow_txtNamaZatAktif.Enabled = True
    End Sub

    ''' <summary>
    ''' Empties and re-enables both indikasi entry boxes so a fresh row can be typed.
    ''' </summary>
    Private Sub clearAddNewRow1()
        AddNewRow_txtKodeIndikasi.Text = String.Empty
        AddNewRow_txtKodeIndikasi.Enabled = True
        AddNewRow_txtNamaIndikasi.Text = String.Empty
        AddNewRow_txtNamaIndikasi.Enabled = True
    End Sub

    ''' <summary>
    ''' Fills a dropdown with markup groups: text from Nmmarkup, value from Kdmarkup, with nulls
    ''' turned into strings by ProcessNull.GetString. With fIncludeSep, an entry of three spaces
    ''' with value none comes first, but only when at least one row exists, so an empty table leaves
    ''' the list empty. The method is Shared and uses no page state.
    ''' </summary>
    Public Shared Sub SetDropDownLisToMarkup(ByVal list As DropDownList, Optional ByVal fIncludeSep As Boolean = True)
        Dim markup As New DRAVANIX.BussinessRules.markupHD
        ' Select with no filter turns the whole table into a DataRow array in table order.
        Dim _dt() As DataRow = markup.SelectAll.Select

        With list
            .Items.Clear()
            Dim i As Integer
            If _dt.Length > 0 Then
                If fIncludeSep Then
                    .Items.Add(New ListItem("   ", "none"))
                End If
                ' The loop counts from 1, so each row is read at index i - 1.
                For i = 1 To _dt.Length
                    .Items.Add(New ListItem(ProcessNull.GetString(_dt(i - 1)("Nmmarkup")), ProcessNull.GetString(_dt(i - 1)("Kdmarkup"))))
                Next

            End If
        End With
    End Sub


    ''' <summary>
    ''' Rebuilds every lookup dropdown except ddlJenisItem from its standard-data group, passing
    ''' True each time, and empties ddlLokasi, which txtKodeGudang_TextChanged refills per
    ''' warehouse. _Open calls this first so the lists exist before SelectListItem picks the stored
    ''' values.
    ''' </summary>
    Private Sub initField()
        CommonFunction.SetDropDownLisToStdData(ddlSatuanBesar, "SATUAN", True)
        CommonFunction.SetDropDownLisToStdData(ddlSatuanKecil, "SATUAN", True)
        CommonFunction.SetDropDownLisToStdData(ddlSatuanKadar, "SATKADAR", True)
        CommonFunction.SetDropDownLisToProductAccount(ddlProductAccount, True)
        ddlLokasi.Items.Clear()
        CommonFunction.SetDropDownLisToStdDataDouble(ddlLaporanDKK, "LAPDKK", True)
        CommonFunction.SetDropDownLisToStdData(ddlGroup, "GROUP", True)
        CommonFunction.SetDropDownLisToStdData(ddlKelompok, "KELOMPOK", True)
        CommonFunction.SetDropDownLisToStdData(ddlType, "TYPE", True)
        CommonFunction.SetDropDownLisToStdData(ddlVEN, "VEN", True)
        CommonFunction.SetDropDownLisToStdData(ddlTender, "TENDER", True)
        SetDropDownLisToMarkup(ddlMarkupGroup, True)


        ' ---- labeling obat
        CommonFunction.SetDropDownLisToLabel(ddlLabel1, "LABELING", True)
        CommonFunction.SetDropDownLisToLabel(ddlLabel2, "LABELING", True)
        CommonFunction.SetDropDownLisToLabel(ddlLabel3, "LABELING", True)
        CommonFunction.SetDropDownLisToLabel(ddlLabel4, "LABELING", True)
    End Sub

    ''' <summary>
    ''' Hides the print, void and approve buttons on every request. This runs before the permission
    ''' check in Page_Load.
    ''' </summary>
    Private Sub setToolbarVisibleButton()
        With Me.CSSToolbar
            .VisibleButton(CSSToolbarItem.tidPrint) = False
            .VisibleButton(CSSToolbarItem.tidVoid) = False
            .VisibleButton(CSSToolbarItem.tidApprove) = False
        End With
    End Sub
#End Region

#Region " Toolbar Command Bar "

    ''' <summary>
    ''' Routes toolbar clicks: Delete, New, Next, Previous and Save. Other buttons have no branch
    ''' here. Next and Previous start from the code currently in txtKodeItem.
    ''' </summary>
    Private Sub mdlToolbar_commandBarClick(ByVal sender As Object, ByVal e As CSSToolbarItem) Handles CSSToolbar.CSSToolbarItemClick
        Select Case e
            Case CSSToolbarItem.tidDelete
                _delete()
            Case CSSToolbarItem.tidNew
                prepareScreen()
            Case CSSToolbarItem.tidNext
                _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.NextRecord)
            Case CSSToolbarItem.tidPrevious
                _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.PreviousRecord)
            Case CSSToolbarItem.tidSave
                _update()

        End Select
    End Sub

#End Region

#Region " Query "
    ''' <summary>
    ''' Looks up the warehouse by its trimmed code and shows NmGudang, read from the object after
    ''' SelectOne returns rows. With no row the label is emptied.
    ''' </summary>
    Private Sub _openGudang(ByVal kdGudang As String)
        Dim _l As New DRAVANIX.BussinessRules.gudang
        With _l
            .KdGudang = Trim(kdGudang)
            If _l.SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                lblNamaGudang.Text = .NmGudang.Value
            Else
                lblNamaGudang.Text = String.Empty
            End If
        End With
    End Sub

    ''' <summary>
    ''' Resolves AddNewRow_txtKodeIndikasi to an upper-cased name, or empties the name box when no
    ''' row matches. Every caller here passes CurrentRecord.
    ''' </summary>
    Private Sub _OpenIndikasi(ByVal recStatus As DRAVANIX.BussinessRules.DRAVANIXRecStatus)
        Dim _h As New DRAVANIX.BussinessRules.Indikasi
        Dim _a As New SqlTypes.SqlString(AddNewRow_txtKodeIndikasi.Text.Trim)
        With _h
            .kdIndikasi = _a
            If _h.SelectOne(recStatus).Rows.Count > 0 Then
                AddNewRow_txtNamaIndikasi.Text = _h.nmIndikasi.Value.Trim.ToUpper
            Else
                AddNewRow_txtNamaIndikasi.Text = String.Empty
            End If
            _h.Dispose()
        End With
    End Sub

    ''' <summary>
    ''' Resolves AddNewRow_txtKodeZatAktif to an upper-cased name, or empties the name box when no
    ''' row matches. The business object is disposed in both cases.
    ''' </summary>
    Private Sub _openZatAktif()
        Dim _h As New DRAVANIX.BussinessRules.masterzataktif
        Dim _a As New SqlTypes.SqlString(AddNewRow_txtKodeZatAktif.Text.Trim)
        With _h
            .kdZatAktif = _a
            If _h.SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                AddNewRow_txtNamaZatAktif.Text = _h.nmZatAktif.Value.Trim.ToUpper
            Else
                AddNewRow_txtNamaZatAktif.Text = String.Empty
            End If
            _h.Dispose()
        End With
    End Sub

    ''' <summary>
    ''' Shared by the three supplier boxes. The caller chooses which label receives NamaSupplier,
    ''' and an unknown code empties that label.
    ''' </summary>
    Private Sub _openSupplier(ByVal kdSupplier As String, ByVal lbl As Label)
        Dim _l As New DRAVANIX.BussinessRules.supplier
        With _l
            .KdSupplier = Trim(kdSupplier)
            If _l.SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                lbl.Text = .NamaSupplier.Value
            Else
                lbl.Text = String.Empty
            End If
        End With
    End Sub

    ''' <summary>
    ''' Looks up the therapy by its trimmed code and writes nmTherapi into the given box, or empties
    ''' the box when no row matches.
    ''' </summary>
    Private Sub _openTherapi(ByVal kdTherapi As String, ByVal txt As TextBox)
        Dim _l As New DRAVANIX.BussinessRules.TherapiHD
        With _l
            .kdTherapi = Trim(kdTherapi)
            If _l.SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                txt.Text = .nmTherapi.Value
            Else
                txt.Text = String.Empty
            End If
        End With
    End Sub

    ''' <summary>
    ''' The lookup key combines the detail code with the therapy code taken from txtKodeTherapi.
    ''' With an empty therapy box the search runs with an empty therapy key.
    ''' </summary>
    Private Sub _openDtTherapi(ByVal kdDtTherapi As String, ByVal txt As TextBox)
        Dim _l As New DRAVANIX.BussinessRules.TherapiDT
        With _l
            .kdDTTherapi = Trim(kdDtTherapi)
            .kdTherapi = New SqlTypes.SqlString(txtKodeTherapi.Text.Trim)
            If _l.SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                txt.Text = .nmDTTherapi.Value
            Else
                txt.Text = String.Empty
            End If
        End With
    End Sub

    ''' <summary>
    ''' Deletes the link between the item in txtKodeItem and one indikasi code.
    ''' prepareScreenIndikasi also runs after the With block whether or not DeleteBykdIndikasi
    ''' returned True, so the grid is always rebound from the table.
    ''' </summary>
    Private Sub _deleteIndikasi(ByVal kdIndikasi As String)
        Dim _h As New DRAVANIX.BussinessRules.IndikasiItem
        Dim _a As New SqlTypes.SqlString(Trim(txtKodeItem.Text.Trim))
        Dim _b As New SqlTypes.SqlString(Trim(kdIndikasi))

        With _h
            .kdItem = _a
            .kdIndikasi = _b

            If .DeleteBykdIndikasi Then
                prepareScreenIndikasi()
            End If
            .Dispose()

        End With
        ' Clearing SelectedIndex stops the deleted row's position from staying highlighted on
        ' another row.
        dgIndikasi.SelectedIndex = -1
        _h = Nothing
        Call prepareScreenIndikasi()
    End Sub

    ''' <summary>
    ''' Deletes the link between the item in txtKodeItem and one zat aktif code. As with indikasi,
    ''' the grid is rebound after the With block even when DeleteBykdZatAktif returns False.
    ''' </summary>
    Private Sub _deleteZatAktif(ByVal kdZatAktif As String)
        Dim _h As New DRAVANIX.BussinessRules.zataktifDEM
        Dim _a As New SqlTypes.SqlString(Trim(txtKodeItem.Text.Trim))
        Dim _b As New SqlTypes.SqlString(Trim(kdZatAktif))

        With _h
            .kdItem = _a
            .kdZatAktif = _b

            If .DeleteBykdZatAktif Then

                prepareScreenZatAktif()
            End If
            .Dispose()

        End With
        dgZatAktif.SelectedIndex = -1
        _h = Nothing
        Call prepareScreenZatAktif()
    End Sub

    ''' <summary>
    ''' Loads an item into the form. CurrentRecord reads the code in txtKodeItem, while NextRecord
    ''' and PreviousRecord use it as the starting point. An empty box returns at once without
    ''' touching the form.
    ''' </summary>
    Private Sub _Open(ByVal recStatus As DRAVANIX.BussinessRules.DRAVANIXRecStatus)
        If txtKodeItem.Text.Trim.Length = 0 Then Return
        ' Lists are rebuilt before reading so the SelectListItem calls below find their entries.
        ' This also empties ddlLokasi until the warehouse handler refills it.
        initField()

        Dim _h As New DRAVANIX.BussinessRules.inventoryItem
        With _h
            .KdBarang = txtKodeItem.Text.Trim
            If _h.SelectOne_MasterItem(recStatus).Rows.Count > 0 Then

                ' For Next or Previous the row found has a different code, so it is written into
                ' the box. The grids and popup scripts further down read the code from the box.
                If recStatus <> DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord Then Me.txtKodeItem.Text = Trim(_h.KdBarang.Value)
                ' The active checkbox is the negation of Disctn, the same mapping _update uses
                ' when writing.
                chkStatusAktif.Checked = Not _h.Disctn.Value
                chkdiskontrans.Checked = _h.fdiskontrans.Value
                chkApproval.Checked = _h.isApproval.Value
                txtNamaItem.Text = _h.Nmdesc1.Value.Trim
                txtNamaItem2.Text = _h.Nmdesc2.Value.Trim
                txtBarcodeID.Text = _h.BarcodeID.Value.Trim
                CommonFunction.SelectListItem(ddlSatuanKecil, _h.Satuankc.Value.Trim)
                CommonFunction.SelectListItem(ddlSatuanBesar, _h.Satuanbs.Value.Trim)
                txtKadar.Text = Format(_h.Kadar.Value, "#,##0.00")
                CommonFunction.SelectListItem(ddlSatuanKadar, _h.Kdsatuan.Value.Trim)
                ' Potong 2 checks rbtnSP and Potong 1 checks rbtnSK, and any other value leaves
                ' both unchecked. Pakai maps to rbtnPSP and rbtnPSK the same way, matching
                ' _update, which writes 2 only for the second radio and 1 otherwise.
                rbtnSK.Checked = (_h.Potong.Value = 1.0)
                rbtnSP.Checked = (_h.Potong.Value = 2.0)
                rbtnPSK.Checked = (_h.Pakai.Value = 1)
                rbtnPSP.Checked = (_h.Pakai.Value = 2)
                ' srop True checks rbtnDinamis and False checks rbtnStatis, so exactly one of the
                ' two ends up checked.
                rbtnDinamis.Checked = _h.srop.Value
                rbtnStatis.Checked = Not (_h.srop.Value)
                txtUserPJ.Text = _h.userPJ.Value.Trim
                ' Jenis and Gol are numeric, so their ToString text is matched against the list
                ' values. A stored Jenis of 1 selects the entry whose value is 1.
                CommonFunction.SelectListItem(ddlJenisItem, _h.Jenis.ToString)
                CommonFunction.SelectListItem(ddlLaporanDKK, _h.Gol.ToString)
                CommonFunction.SelectListItem(ddlProductAccount, _h.kdLine.Value.Trim)
                CommonFunction.SelectListItem(ddlGroup, _h.Kdgroup.Value.Trim)
                CommonFunction.SelectListItem(ddlKelompok, _h.Kelompok.Value.Trim)
                CommonFunction.SelectListItem(ddlType, _h.Kdtype.Value.Trim)
                CommonFunction.SelectListItem(ddlVEN, _h.VEN.Value.Trim)
                CommonFunction.SelectListItem(ddlTender, _h.tender.Value.Trim)

                txtMarkupSatuan.Text = _h.Markup.ToString
                CommonFunction.SelectListItem(ddlMarkupGroup, _h.Kdmarkup.ToString.Trim)
                txtDiscount.Text = _h.Discount.ToString
                txtHargaTender.Text = Format(_h.hrgTender.Value, "#,##0.00")
                Me.txtDiscountTender.Text = _h.discTender.ToString
                ' Called with Nothing arguments to apply the tender rule to the loaded values.
                ' When the stored tender differs from fldtender, the tender price and discount
                ' just loaded become 0.00, while txtPBF2 is refilled from Kdsupplier3 further
                ' down.
                ddlTender_SelectedIndexChanged(Nothing, Nothing)

                txtDiscPasien.Text = _h.DiscPasien.ToString
                txtHJStandart.Text = Format(_h.Hrgjual.Value, "#,##0.00")
                txtHET.Text = Format(_h.Het.Value, "#,##0.00")
                txtToleransiQty.Text = _h.Tlrqty.ToString
                txtToleransiNilai.Text = _h.Tlramount.ToString
                chkPPn.Checked = _h.Ppn.Value


                lblHargaSatuanBesar.Text = Format(_h.Hargadsrb.Value, "#,##0.00")
                lblHargaSatuanKecil.Text = Format(_h.Hargadsr.Value, "#,##0.00")
                ' Adds SetVar_PPn percent to the small-unit base price. Example: Hargadsr 10,000
                ' with SetVar_PPn 11 gives 10,000 times 1.11, shown as 11,100.00.
                lblHargaSatuanKecilPPn.Text = Format(Convert.ToDouble(_h.Hargadsr.Value) * (1 + HisConfiguration.SetVar_PPn / 100), "#,##0.00")
                lblHargaRata2.Text = Format(_h.Hargastock.Value, "#,##0.00")
                lblHargaLama.Text = Format(_h.Hargaakh.Value, "#,##0.00")
                ' Abc is checked for null before .Value is read. The other fields are read without
                ' that check.
                If _h.Abc.IsNull = True Then
                    lblABCStatus.Text = String.Empty
                Else
                    lblABCStatus.Text = _h.Abc.Value.Trim
                End If
                chkNonStock.Checked = _h.NonStock.Value
                chkFormalium.Checked = _h.formalium.Value
                txtKodeGudang.Text = _h.Kdgudang.Value.Trim
                ' Calls the warehouse handler directly so lblNamaGudang and ddlLokasi are filled
                ' for the stored warehouse before the stored location is selected on the next
                ' line.
                txtKodeGudang_TextChanged(Nothing, Nothing)

                CommonFunction.SelectListItem(ddlLokasi, _h.Kdlokasi.Value.Trim)
                txtKodeProdusen.Text = _h.Kdsupplier1.Value.Trim
                ' Passing the text box as sender lets supplier_OnTextChanged choose the matching
                ' label.
                supplier_OnTextChanged(txtKodeProdusen, Nothing)
                txtPBF1.Text = _h.Kdsupplier2.Value.Trim
                supplier_OnTextChanged(txtPBF1, Nothing)
                txtPBF2.Text = _h.Kdsupplier3.Value.Trim
                supplier_OnTextChanged(txtPBF2, Nothing)
                txtKodeTherapi.Text = _h.kdTherapi.Value.Trim
                ' The therapy is loaded before the detail because the detail lookup reads
                ' txtKodeTherapi.
                txtKodeTherapi_TextChanged(txtKodeTherapi, Nothing)
                txtKodeDtTherapi.Text = _h.kdDTTherapi.Value.Trim
                txtKodeDtTherapi_TextChanged(txtKodeDtTherapi, Nothing)
                txtLeadTime.Text = _h.Leadtime.ToString
                txtSafetyStock.Text = _h.SafetyStock.ToString
                txtSafetyTime.Text = _h.SafetyTime.ToString
                chkCekExpired.Checked = _h.Cekexpired.Value
                lblQtyOnOrder.Text = _h.Qtyoo.ToString
                CommonFunction.SelectListItem(ddlLabel1, _h.label1.Value.Trim)
                CommonFunction.SelectListItem(ddlLabel2, _h.label2.Value.Trim)
                CommonFunction.SelectListItem(ddlLabel3, _h.label3.Value.Trim)
                CommonFunction.SelectListItem(ddlLabel4, _h.label4.Value.Trim)
                ' Rebinds both child grids for the item now in the box.
                Call UpdateViewGridZatAktif(txtKodeItem.Text.Trim)
                Call UpdateViewGridIndikasi(txtKodeItem.Text.Trim)
                ReadQueryString()
                ' Each popup button gets a script that opens the related page for this item, with
                ' the code passed through ItemCodeArg as query key i. Setting
                ' window.event.returnValue to false cancels the button's own postback where
                ' window.event exists.
                btnKonversiSatuan.Attributes.Add("OnClick", "javascript:hwnd=window.open('konversi_satuan.aspx?i=" & ItemCodeArg(txtKodeItem.Text.Trim) & "', '_konvsat', 'height=550,width=800, status=no,toolbar=no,menubar=no,location=no,resizable=no,scrollbars=yes');hwnd.focus();window.event.returnValue=false;")
                btnZatAktif.Attributes.Add("OnClick", "javascript:hwnd=window.open('zataktif.aspx?i=" & ItemCodeArg(txtKodeItem.Text.Trim) & "', '_zataktif', 'height=550,width=800, status=no,toolbar=no,menubar=no,location=no,resizable=no,scrollbars=yes');hwnd.focus();window.event.returnValue=false;")
                btnUbahHarga.Attributes.Add("OnClick", "javascript:hwnd=window.open('ubahharga.aspx?i=" & ItemCodeArg(txtKodeItem.Text.Trim) & "', '_ubahharga', 'height=550,width=800, status=no,toolbar=no,menubar=no,location=no,resizable=no,scrollbars=yes');hwnd.focus();window.event.returnValue=false;")
                btnKontrakPembelian.Attributes.Add("OnClick", "javascript:hwnd=window.open('KontrakSupplierItem.aspx?i=" & ItemCodeArg(txtKodeItem.Text.Trim) & "', '_kontrakPembelian', 'height=550,width=800, status=no,toolbar=no,menubar=no,location=no,resizable=no,scrollbars=yes');hwnd.focus();window.event.returnValue=false;")
                btnSubstitusi.Attributes.Add("OnClick", "javascript:hwnd=window.open('SubstitusiObat.aspx?i=" & ItemCodeArg(txtKodeItem.Text.Trim) & "', '_substitusi', 'height=550,width=800, status=no,toolbar=no,menubar=no,location=no,resizable=no,scrollbars=yes');hwnd.focus();window.event.returnValue=false;")

                chkDiscountGetVoucher.Checked = _h.DiscountVoucher.Value
                chkVoucher.Checked = _h.Voucher.Value
                txtBackward.Text = _h.BackwardDays.ToString.Trim
                txtForward.Text = _h.ForwardDays.ToString.Trim
            Else
                ' When Next or Previous finds nothing, the form keeps the current item. The object
                ' is disposed before Exit Sub because the Dispose at the end is skipped.
                If recStatus <> DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord Then
                    .Dispose()
                    Exit Sub
                End If

                ' A CurrentRecord lookup with an unknown code clears the fields, the typed code
                ' included. The dropdown lists were already rebuilt by initField at the start.
                txtKodeItem.Text = String.Empty
                chkStatusAktif.Checked = True
                chkApproval.Checked = False
                chkdiskontrans.Checked = False
                txtNamaItem.Text = String.Empty
                txtNamaItem2.Text = String.Empty
                txtBarcodeID.Text = String.Empty
                txtKodeTherapi.Text = String.Empty
                txtKodeDtTherapi.Text = String.Empty
                txtUserPJ.Text = String.Empty
                txtKadar.Text = "0.00"
                rbtnSK.Checked = False
                rbtnSP.Checked = False
                rbtnPSK.Checked = False
                rbtnPSP.Checked = False
                txtMarkupSatuan.Text = String.Empty
                txtDiscount.Text = "0.00"
                txtDiscPasien.Text = "0.00"
                txtHJStandart.Text = "0.00"
                txtHET.Text = "0.00"
                txtToleransiQty.Text = "0.00"
                txtToleransiNilai.Text = "0.00"
                txtHargaTender.Text = "0.00"
                txtDiscountTender.Text = "0.00"
                chkPPn.Checked = False
                lblHargaSatuanBesar.Text = "0.00"
                lblHargaSatuanKecil.Text = "0.00"
                lblHargaSatuanKecilPPn.Text = "0.00"
                lblHargaRata2.Text = "0.00"
                lblHargaLama.Text = "0.00"
                lblABCStatus.Text = String.Empty
                txtKodeGudang.Text = String.Empty
                txtKodeProdusen.Text = String.Empty
                txtPBF1.Text = String.Empty
                txtPBF2.Text = String.Empty
                txtLeadTime.Text = "1"
                txtSafetyStock.Text = "0"
                txtSafetyTime.Text = "7"
                chkCekExpired.Checked = False
                lblQtyOnOrder.Text = "0"
                chkNonStock.Checked = False
                chkFormalium.Checked = False
                lblNamaGudang.Text = String.Empty
                lblNamaProdusen.Text = String.Empty
                lblNamaTherapi.Text = String.Empty
                lblNamaDtTherapi.Text = String.Empty
                lblPBF1.Text = String.Empty
                lblPBF2.Text = String.Empty
                txtBackward.Text = "0"
                txtForward.Text = "0"
                chkDiscountGetVoucher.Checked = False
                chkVoucher.Checked = False
                ddlLokasi.Items.Clear()
            End If

            .Dispose()
        End With

    End Sub
    ''' <summary>
    ''' Deletes the item in txtKodeItem and resets the form only when Delete returns True. Otherwise
    ''' the form is left as it was.
    ''' </summary>
    Private Sub _delete()
        If Len(txtKodeItem.Text.Trim) = 0 Then Exit Sub

        Dim _h As New DRAVANIX.BussinessRules.inventoryItem
        With _h
            .KdBarang = Trim(txtKodeItem.Text)

            If .Delete() Then
                prepareScreen()
            End If

            .Dispose()
        End With
    End Sub

    ''' <summary>
    ''' Saves the form in this order: tender checks, barcode uniqueness, stock checks, then Update
    ''' of an existing item (plus a history row when price or markup changed) or Insert with a
    ''' generated code, and finally a reload through _Open. A failed rule either throws or shows a
    ''' MsgBox and returns before anything is written.
    ''' </summary>
    Private Sub _update()
        ' With the tender value equal to fldtender, PBF2 must be filled and the tender price text
        ' must differ from exactly 0.00, the text prepareScreen and the tender handler write.
        If ddlTender.SelectedItem.Value = DRAVANIX.Common.Methods.GetSettingParameter("fldtender", DRAVANIX.Common.HisConfiguration.AppId) Then
            If txtPBF2.Text = String.Empty Then
                Throw New Exception("Supplier Tender harus diisi !")
            End If

            If txtHargaTender.Text = "0.00" Then
                Throw New Exception("Harga Tender harus lebih dari 0 !")
            End If
        End If

        ' A non-empty barcode is searched with both BarcodeID and this item's KdBarang set. Any
        ' returned row stops the save with a message.
        If txtBarcodeID.Text.Trim <> "" Then
            Dim _h As New DRAVANIX.BussinessRules.inventoryItem
            With _h
                .BarcodeID = New SqlTypes.SqlString(txtBarcodeID.Text.Trim)
                .KdBarang = New SqlTypes.SqlString(txtKodeItem.Text.Trim)

                If .SelectAllByBarcodeID().Rows.Count > 0 Then
                    CommonFunction.MsgBox(Me, "Barcode ID yang Anda Masukan sudah ada di item lain")
                    Exit Sub
                End If
                .Dispose()
            End With
        End If

        ' fExist records whether the code is already stored. fNew stays True for an existing item
        ' and becomes False for a new one, and both the capture of old values and the history
        ' logging below run only when it is True.
        Dim _h1 As New DRAVANIX.BussinessRules.inventoryItem
        Dim fNeedUpd As Boolean = False
        Dim fExist As Boolean = False
        Dim fNew As Boolean = True
        Dim kdBrg As String = String.Empty
        Dim sKc As String = String.Empty
        Dim sBs As String = String.Empty

        'cek dulu di sini, kalau tidak ada kriteria end transaction kita batalkan update...

        With _h1
            .KdBarang = New SqlTypes.SqlString(txtKodeItem.Text.Trim)
            ' Stock on hand (QtySaldo above 0) blocks making the item non-stock or inactive. The
            ' inactive case also ticks the active box again before returning.
            If .SelectQtyByKdBarang.Rows.Count > 0 Then
                If .QtySaldo.Value > 0 And chkNonStock.Checked Then
                    CommonFunction.MsgBox(Me, "Item Masih ada Stok, tidak bisa dijadikan Non Stok")
                    Exit Sub
                End If
                If .QtySaldo.Value > 0 And (chkStatusAktif.Checked = False) Then
                    CommonFunction.MsgBox(Me, "Item Masih ada Stok, tidak bisa di Non-aktifkan")
                    chkStatusAktif.Checked = True
                    Exit Sub
                End If
            End If

            ' SelectOne fills the object with the stored values. That is where the old units sKc
            ' and sBs and the old price and markup read below come from.
            fExist = (.SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0)

            If Not fExist Then
                ' A new item gets a code from NewNoBarang, given the upper-cased name, in place of
                ' whatever was typed.
                .KdBarang = New SqlTypes.SqlString(.NewNoBarang(txtNamaItem.Text.Trim.ToUpper).ToString.Trim)
                kdBrg = .KdBarang.ToString.Trim
                fNew = False
            Else 'Edit record and increment
                sKc = .Satuankc.Value.Trim
                sBs = .Satuanbs.Value.Trim
            End If

            ' The label texts, for example 1,250.00, are converted to Decimal under the current
            ' culture. History stores them unchanged as both the old and new values.
            Dim hargaSatuanKecil As Decimal = Me.lblHargaSatuanKecil.Text.Trim
            Dim hargaSatuanBesar As Decimal = Me.lblHargaSatuanBesar.Text.Trim
            Dim hargaRataRata As Decimal = Me.lblHargaRata2.Text.Trim

            Dim fOldKdBrg As String = Nothing
            Dim fOldKdMarkup As String = Nothing
            Dim fOldPrice As Double = Nothing
            Dim fOldMarkup As Double = Nothing
            Dim kdMarkupBaru As String
            Dim fNewPrice As Double
            Dim fNewMarkup As Double
            ' Old code, markup group, selling price and markup are saved before the form values
            ' overwrite the object, for the comparison in the history step.
            If fNew Then
                fOldKdBrg = .KdBarang.Value
                fOldKdMarkup = .Kdmarkup.Value
                fOldPrice = .Hrgjual.Value
                fOldMarkup = .Markup.Value
            End If

            .Disctn = Not chkStatusAktif.Checked  'Disctn is Inactive status
            .isApproval = chkApproval.Checked
            .fdiskontrans = chkdiskontrans.Checked
            .Nmdesc1 = New SqlTypes.SqlString(Me.txtNamaItem.Text.Trim.ToUpper)
            .Nmdesc2 = New SqlTypes.SqlString(Me.txtNamaItem2.Text.Trim.ToUpper)
            .BarcodeID = New SqlTypes.SqlString(Me.txtBarcodeID.Text.Trim.ToUpper)

            ' A unit list whose selected value is a single space counts as unset and throws. Some
            ' properties are already set on the object by then, but nothing has been written.
            If ddlSatuanKecil.SelectedItem.Value = " " Then
                Throw New Exception("Satuan Kecil harus diisi !")
            End If
            .Satuankc = New SqlTypes.SqlString(ddlSatuanKecil.SelectedItem.Value)

            If ddlSatuanBesar.SelectedItem.Value = " " Then
                Throw New Exception("Satuan Besar harus diisi !")
            End If
            .Satuanbs = New SqlTypes.SqlString(ddlSatuanBesar.SelectedItem.Value)
            ' Numeric fields fall back to 0 when IsNumeric rejects the text. IIf returns Object,
            ' so the chosen text or 0 is converted when passed to the constructor.
            .Kadar = New SqlTypes.SqlDouble(IIf(IsNumeric(Me.txtKadar.Text), Me.txtKadar.Text, 0))
            .Kdsatuan = New SqlTypes.SqlString(ddlSatuanKadar.SelectedItem.Value)
            ' A form with neither radio checked saves Potong and Pakai as 1.
            .Potong = New SqlTypes.SqlDouble(IIf(rbtnSP.Checked = True, 2, 1))
            .Pakai = New SqlTypes.SqlInt16(IIf(rbtnPSP.Checked = True, 2, 1))
            .Jenis = New SqlTypes.SqlDouble(ddlJenisItem.SelectedItem.Value)
            .Gol = New SqlTypes.SqlDouble(ddlLaporanDKK.SelectedItem.Value)
            .kdLine = New SqlTypes.SqlString(Me.ddlProductAccount.SelectedItem.Value.Trim.ToUpper)
            .Kdgroup = New SqlTypes.SqlString(ddlGroup.SelectedItem.Value.Trim.ToUpper)
            .Kelompok = New SqlTypes.SqlString(ddlKelompok.SelectedItem.Value)
            .Kdtype = New SqlTypes.SqlString(Me.ddlType.SelectedItem.Value)
            .VEN = New SqlTypes.SqlString(Me.ddlVEN.SelectedItem.Value)
            .tender = New SqlTypes.SqlString(Me.ddlTender.SelectedItem.Value)
            .hrgTender = New SqlTypes.SqlMoney(CDec(IIf(IsNumeric(Me.txtHargaTender.Text), Me.txtHargaTender.Text, 0)))
            .discTender = New SqlTypes.SqlDouble(IIf(IsNumeric(Me.txtDiscountTender.Text), Me.txtDiscountTender.Text, 0))
            .srop = New SqlTypes.SqlBoolean(rbtnDinamis.Checked)
            .Markup = New SqlTypes.SqlDouble(IIf(IsNumeric(Me.txtMarkupSatuan.Text), Me.txtMarkupSatuan.Text, 0))

            ' An empty selected value saves an empty markup code. The separator value none from
            ' SetDropDownLisToMarkup is not empty and is saved as it is.
            If ddlMarkupGroup.SelectedValue <> "" Then
                .Kdmarkup = New SqlTypes.SqlString(ddlMarkupGroup.SelectedItem.Value)
            Else
                .Kdmarkup = New SqlTypes.SqlString(String.Empty)
            End If
            .Discount = New SqlTypes.SqlDouble(IIf(IsNumeric(Me.txtDiscount.Text), Me.txtDiscount.Text, 0))
            .DiscPasien = New SqlTypes.SqlDouble(IIf(IsNumeric(Me.txtDiscPasien.Text), Me.txtDiscPasien.Text, 0))
            .Hrgjual = New SqlTypes.SqlDouble(IIf(IsNumeric(Me.txtHJStandart.Text), Me.txtHJStandart.Text, 0))
            .Het = New SqlTypes.SqlDecimal(CDec(IIf(IsNumeric(Me.txtHET.Text), Me.txtHET.Text, 0)))
            .Tlrqty = New SqlTypes.SqlDouble(IIf(IsNumeric(Me.txtToleransiQty.Text), Me.txtToleransiQty.Text, 0))
            .Tlramount = New SqlTypes.SqlDouble(IIf(IsNumeric(Me.txtToleransiNilai.Text), Me.txtToleransiNilai.Text, 0))
            .Ppn = New SqlTypes.SqlBoolean(Me.chkPPn.Checked)
            .NonStock = New SqlTypes.SqlBoolean(Me.chkNonStock.Checked)
            .formalium = New SqlTypes.SqlBoolean(Me.chkFormalium.Checked)
            .Kdgudang = New SqlTypes.SqlString(txtKodeGudang.Text)
            .Kdsupplier1 = New SqlTypes.SqlString(txtKodeProdusen.Text.Trim.ToUpper)
            .Kdsupplier2 = New SqlTypes.SqlString(txtPBF1.Text.Trim.ToUpper)
            .Kdsupplier3 = New SqlTypes.SqlString(txtPBF2.Text.Trim.ToUpper)
            .kdTherapi = New SqlTypes.SqlString(txtKodeTherapi.Text.Trim.ToUpper)
            .kdDTTherapi = New SqlTypes.SqlString(txtKodeDtTherapi.Text.Trim.ToUpper)
            .Leadtime = New SqlTypes.SqlDouble(IIf(IsNumeric(Me.txtLeadTime.Text), Me.txtLeadTime.Text, 0))
            .SafetyStock = New SqlTypes.SqlDouble(IIf(IsNumeric(Me.txtSafetyStock.Text), Me.txtSafetyStock.Text, 0))
            .SafetyTime = New SqlTypes.SqlInt16(IIf(IsNumeric(Me.txtSafetyTime.Text), Me.txtSafetyTime.Text, 0))
            .Cekexpired = New SqlTypes.SqlBoolean(chkCekExpired.Checked)
            .label1 = New SqlTypes.SqlString(ddlLabel1.SelectedItem.Value.Trim)
            .label2 = New SqlTypes.SqlString(ddlLabel2.SelectedItem.Value.Trim)
            .label3 = New SqlTypes.SqlString(ddlLabel3.SelectedItem.Value.Trim)
            .label4 = New SqlTypes.SqlString(ddlLabel4.SelectedItem.Value.Trim)
            .updater = New SqlTypes.SqlString(LoggedOnUserID.Trim.ToUpper)
            ' The new markup code, selling price and markup are copied out for comparison with the
            ' values saved earlier.
            kdMarkupBaru = .Kdmarkup.Value
            fNewPrice = .Hrgjual.Value
            fNewMarkup = .Markup.Value
            .Voucher = New SqlTypes.SqlBoolean(chkVoucher.Checked)
            .DiscountVoucher = New SqlTypes.SqlBoolean(chkDiscountGetVoucher.Checked)
            ' CInt rounds a fractional entry to the nearest even integer, so 2.5 becomes 2.
            .BackwardDays = CInt(IIf(IsNumeric(txtBackward.Text.Trim), txtBackward.Text.Trim, 0))
            .ForwardDays = CInt(IIf(IsNumeric(txtForward.Text.Trim), txtForward.Text.Trim, 0))

            If fExist Then

                ' Only the small unit is compared. Changing it on an existing item is refused
                ' while CountSaldo reports a positive Saldo, and an unchanged unit skips the
                ' check.
                If sKc <> .Satuankc.Value.Trim Then
                    Dim _l As New DRAVANIX.BussinessRules.inventoryItem
                    If _l.CountSaldo(txtKodeItem.Text.Trim).Rows.Count > 0 Then
                        If _l.Saldo.Value > 0 Then
                            Throw New Exception("Item " & txtNamaItem.Text.Trim & " masih mempunyai saldo stock, satuan tidak bisa diubah.")
                        End If
                    End If
                    _l.Dispose()
                    _l = Nothing
                End If

                .Update()
                If fNew Then 'Just increament
                    ' A change to the markup group, selling price or markup writes one history
                    ' row. Example: price 5,000 changed to 5,500 with the same markup gives a row
                    ' with HargaJual 5000 and HargaJualBaru 5500.
                    If kdMarkupBaru.Trim <> fOldKdMarkup.Trim Then fNeedUpd = True
                    If fOldPrice <> fNewPrice Then fNeedUpd = True
                    If fOldMarkup <> fNewMarkup Then fNeedUpd = True

                    If fNeedUpd Then 'Insert History
                        Dim _l1 As New DRAVANIX.BussinessRules.itemHistory
                        With _l1
                            .KdBarang = New SqlTypes.SqlString(fOldKdBrg.Trim)
                            .HargaDsrKc = New SqlTypes.SqlMoney(hargaSatuanKecil)
                            .HargaDsrKcBaru = New SqlTypes.SqlMoney(hargaSatuanKecil)
                            .HargaDsrBs = New SqlTypes.SqlMoney(hargaSatuanBesar)
                            .HargaDsrBsBaru = New SqlTypes.SqlMoney(hargaSatuanBesar)
                            .HargaJual = New SqlTypes.SqlMoney(fOldPrice)
                            .HargaJualBaru = New SqlTypes.SqlMoney(fNewPrice)
                            .HargaStock = New SqlTypes.SqlMoney(hargaRataRata)
                            .HargaStockBaru = New SqlTypes.SqlMoney(hargaRataRata)
                            .KdMarkUp = New SqlTypes.SqlString(fOldKdMarkup.Trim)
                            .KdMarkUpBaru = New SqlTypes.SqlString(kdMarkupBaru.Trim)
                            .MarkUp = New SqlTypes.SqlDouble(fOldMarkup)
                            .MarkUpBaru = New SqlTypes.SqlDouble(fNewMarkup)
                            .Updater = New SqlTypes.SqlString(LoggedOnUserID)
                            .Insert()
                            .Dispose()
                        End With
                        _l1 = Nothing
                    End If
                End If
            Else
                ' A new item starts with Qtyoo 0. The generated code is written back to
                ' txtKodeItem so the _Open call below loads the new record.
                .Qtyoo = New SqlTypes.SqlDouble(0.0)
                .Insert()
                txtKodeItem.Text = .KdBarang.ToString
            End If

            ' The popup scripts are rebuilt with the saved code, so a newly generated code is used
            ' at once.
            Me.btnKonversiSatuan.Attributes.Add("OnClick", "javascript:hwnd=window.open('konversi_satuan.aspx?i=" & ItemCodeArg(Trim(Me.txtKodeItem.Text)) & "', '_konvsat', 'height=550,width=800, status=no,toolbar=no,menubar=no,location=no,resizable=no,scrollbars=yes');hwnd.focus();window.event.returnValue=false;")
            Me.btnZatAktif.Attributes.Add("OnClick", "javascript:hwnd=window.open('zataktif.aspx?i=" & ItemCodeArg(Trim(Me.txtKodeItem.Text)) & "', '_zataktif', 'height=550,width=800, status=no,toolbar=no,menubar=no,location=no,resizable=no,scrollbars=yes');hwnd.focus();window.event.returnValue=false;")
            Me.btnUbahHarga.Attributes.Add("OnClick", "javascript:hwnd=window.open('ubahharga.aspx?i=" & ItemCodeArg(txtKodeItem.Text.Trim) & "', '_ubahharga', 'height=550,width=800, status=no,toolbar=no,menubar=no,location=no,resizable=no,scrollbars=yes');hwnd.focus();window.event.returnValue=false;")
            Me.btnKontrakPembelian.Attributes.Add("OnClick", "javascript:hwnd=window.open('KontrakSupplierItem.aspx?i=" & ItemCodeArg(Trim(Me.txtKodeItem.Text)) & "', '_kontrakPembelian', 'height=550,width=800, status=no,toolbar=no,menubar=no,location=no,resizable=no,scrollbars=yes');hwnd.focus();window.event.returnValue=false;")
            Me.btnSubstitusi.Attributes.Add("OnClick", "javascript:hwnd=window.open('SubstitusiObat.aspx?i=" & ItemCodeArg(Trim(Me.txtKodeItem.Text)) & "', '_substitusi', 'height=550,width=800, status=no,toolbar=no,menubar=no,location=no,resizable=no,scrollbars=yes');hwnd.focus();window.event.returnValue=false;")
            .Dispose()
        End With
        ' Reloading shows the stored values and rebinds both grids for the saved item.
        _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
        ' For a newly created item only, a startup script opens the unit conversion page and then
        ' the price page as modal dialogs for that item.
        If fExist = False Then
            RegisterStartupScript("_Satuan", "<script language=javascript>window.showModalDialog('konversi_satuan.aspx?i=" & ItemCodeArg(Trim(Me.txtKodeItem.Text)) & "', '_konvsat', 'dialogWidth: 800px; dialogHeight: 550px; edge: Raised; center: Yes; help: No; resizable: Yes; status: No;');" & _
            "window.showModalDialog('ubahharga.htm?i=" & ItemCodeArg(txtKodeItem.Text.Trim) & "', '_ubahharga', 'dialogWidth: 800px; dialogHeight: 550px; edge: Raised; center: Yes; help: No; resizable: Yes; status: No;')</script>;")
        End If
    End Sub

    ''' <summary>
    ''' Adds or refreshes the link between the current item and the code typed in
    ''' AddNewRow_txtKodeZatAktif. A missing link is inserted. An existing one is updated with only
    ''' a new lupdate time and updater. Afterwards the entry boxes are cleared and the grid is
    ''' rebound.
    ''' </summary>
    Private Sub _updateZatAktif()
        Dim _h As New DRAVANIX.BussinessRules.zataktifDEM
        Dim _kdZatAktif As New SqlTypes.SqlString(Trim(AddNewRow_txtKodeZatAktif.Text))
        Dim fNew As Boolean = True

        With _h
            .kdItem = New SqlTypes.SqlString(Trim(txtKodeItem.Text.Trim.ToUpper))
            .kdZatAktif = _kdZatAktif
            ' fNew is True when SelectOne finds no row for this item and code pair.
            fNew = (.SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count = 0)
            If fNew Then
                .kdItem = New SqlTypes.SqlString(Trim(txtKodeItem.Text.Trim.ToUpper))
                .kdZatAktif = _kdZatAktif
                .lupdate = New SqlTypes.SqlDateTime(Date.Now)
                .updater = New SqlTypes.SqlString(LoggedOnUserID)
                .Insert()
            Else
                .kdItem = New SqlTypes.SqlString(Trim(txtKodeItem.Text.Trim.ToUpper))
                .lupdate = New SqlTypes.SqlDateTime(Date.Now)
                .updater = New SqlTypes.SqlString(LoggedOnUserID)
                .Update()
            End If

            .Dispose()
        End With

        _h = Nothing
        dgZatAktif.SelectedIndex = -1
        Call prepareScreenZatAktif()
    End Sub

    ''' <summary>
    ''' Adds or refreshes the link between the current item and the typed indikasi code, using
    ''' SelectByKdIndikasi for the existence check. An existing link gets only a new updater.
    ''' </summary>
    Private Sub _updateIndikasi()
        Dim _h As New DRAVANIX.BussinessRules.IndikasiItem
        Dim _kdIndikasi As New SqlTypes.SqlString(Trim(AddNewRow_txtKodeIndikasi.Text))
        Dim fNew As Boolean = True

        With _h
            .kdItem = New SqlTypes.SqlString(Trim(txtKodeItem.Text.Trim.ToUpper))
            .kdIndikasi = _kdIndikasi
            fNew = (.SelectByKdIndikasi().Rows.Count = 0)
            If fNew Then
                .kdItem = New SqlTypes.SqlString(Trim(txtKodeItem.Text.Trim.ToUpper))
                .kdIndikasi = _kdIndikasi
                .updater = New SqlTypes.SqlString(LoggedOnUserID)
                .Insert()
            Else
                .kdItem = New SqlTypes.SqlString(Trim(txtKodeItem.Text.Trim.ToUpper))
                .updater = New SqlTypes.SqlString(LoggedOnUserID)
                .Update()
            End If

            .Dispose()
        End With

        _h = Nothing
        dgIndikasi.SelectedIndex = -1
        Call prepareScreenIndikasi()
    End Sub

    ''' <summary>
    ''' Clears the zat aktif entry boxes, puts focus on the code box and rebinds the grid. Panel
    ''' visibility is left as it was.
    ''' </summary>
    Private Sub prepareScreenZatAktif()
        AddNewRow_txtKodeZatAktif.Text = String.Empty
        AddNewRow_txtNamaZatAktif.Text = String.Empty
        CommonFunction.Focus(Me, AddNewRow_txtKodeZatAktif.ClientID)
        Call UpdateViewGridZatAktif(txtKodeItem.Text.Trim)
    End Sub

    ''' <summary>
    ''' Clears the indikasi entry boxes, puts focus on the code box and rebinds the grid. Panel
    ''' visibility is left as it was.
    ''' </summary>
    Private Sub prepareScreenIndikasi()
        AddNewRow_txtKodeIndikasi.Text = String.Empty
        AddNewRow_txtNamaIndikasi.Text = String.Empty
        CommonFunction.Focus(Me, AddNewRow_txtKodeIndikasi.ClientID)
        Call UpdateViewGridIndikasi(txtKodeItem.Text.Trim)
    End Sub

    ''' <summary>
    ''' Binds dgIndikasi to every indikasi row for the item key read from txtKodeItem. The business
    ''' object is disposed before binding, and the table it returned is still bound.
    ''' </summary>
    Private Sub UpdateViewGridIndikasi(ByVal txtKodeBarang As String)
        Dim _d As New DRAVANIX.BussinessRules.IndikasiItem
        Dim _dt As DataTable
        With _d
            .kdItem = New SqlTypes.SqlString(Me.txtKodeItem.Text.Trim)
            _dt = .SelectBykdItem

            .Dispose()
        End With

        _d = Nothing
        Me.dgIndikasi.DataSource = _dt.DefaultView
        dgIndikasi.DataBind()
    End Sub

    ''' <summary>
    ''' Binds dgZatAktif to every zat aktif row for the item key read from txtKodeItem.
    ''' </summary>
    Private Sub UpdateViewGridZatAktif(ByVal txtKodeBarang As String)
        Dim _d As New DRAVANIX.BussinessRules.zataktifDEM
        Dim _dt As DataTable
        With _d
            .kdItem = New SqlTypes.SqlString(Me.txtKodeItem.Text.Trim)
            _dt = .SelectBykdItem

            .Dispose()
        End With

        _d = Nothing
        Me.dgZatAktif.DataSource = _dt.DefaultView
        dgZatAktif.DataBind()
    End Sub

    ''' <summary>
    ''' Binds dgZatAktif to the SelectKelompokTherapi result for the item key read from txtKodeItem.
    ''' </summary>
    Public Sub UpdateViewGrid(ByVal txtKodeBarang As String)
        Dim _d As New DRAVANIX.BussinessRules.inventoryItem
        Dim _dt As DataTable
        With _d
            .KdBarang = New SqlTypes.SqlString(Me.txtKodeItem.Text.Trim)
            _dt = .SelectKelompokTherapi()
            .Dispose()
        End With

        _d = Nothing
        Me.dgZatAktif.DataSource = _dt.DefaultView
        dgZatAktif.DataBind()

    End Sub


    Private Sub btnCreateItemCode_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCreateItemCode.Click
        Dim _h As New DRAVANIX.BussinessRules.inventoryItem
        With _h

            .Dispose()
        End With
    End Sub

#End Region

End Class

End Namespace
