Imports System.Diagnostics

Imports System.Data
Imports System.Data.SqlTypes
Imports System.Web.UI.WebControls
Imports Microsoft.VisualBasic

Imports DRAVANIX.BussinessRules
Imports DRAVANIX.Common

Namespace Web
''' <summary>
''' Builds a page that lists and edits goods-usage entries for one registration number and
''' transaction number, taken from the query string keys "n" and "t". Page_Load runs LoadData on
''' every request, including postbacks. LoadData creates the usage records and reads the header rows
''' from pakaiObatHD and the detail rows from pakaiObatDT. It then loads one List_PemakaianBarang_RJ
''' user control per header row and binds that header's details to the control's grid. Events raised
''' by a section open the single shared add/edit panel. The panel's save and delete buttons write
''' through pakaiObatDT and then call LoadData again. Two pieces of panel state carry across
''' postbacks: AddNewRow_txtID holds the header ID being edited, and lbtnKodeBarang.Enabled marks
''' insert mode (True) or edit mode (False).
''' </summary>
Public Class PemakaianBarang_RJ
    Inherits PageBase

    Protected WithEvents lblNomorRegistrasi As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblNomorRM As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblNamaPasien As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblNomorTransaksi As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblNamaPoli As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lbtnKodeBarang As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents AddNewRow_txtKodeBarang As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Holds the header ID (IDPakaiObat) of the section being edited; btnAddNewRow_Click and
    ''' btnDelete_Click read it back with CInt.
    ''' </summary>
    Protected WithEvents AddNewRow_txtID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents rfv_AddNewRow_txtKodeBarang As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents AddNewRow_txtNamaBarang As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents rfv_AddNewRow_txtNamaBarang As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents AddNewRow_txtQty As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents rfv_AddNewRow_txtQty As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents btnAddNewRow As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnDone As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnDelete As Global.System.Web.UI.WebControls.Button
    Protected WithEvents panelAddNewRow As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents panelPemakaianBarang As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents ValidationSummary As Global.System.Web.UI.WebControls.ValidationSummary
    Protected WithEvents AddNewRowHeaderCaption As Global.System.Web.UI.WebControls.Label
    Protected WithEvents AddNewRow_ddlSatuan As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents btnPosting As Global.System.Web.UI.WebControls.Button

    ''' <summary>
    ''' Set from the query string by ReadQueryString on every request; these values are not kept
    ''' between postbacks.
    ''' </summary>
    Private NoRegistrasi As String
    Private NoTransaksi As String

#Region " Web Form Designer Generated Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub
#End Region

    ''' <summary>
    ''' Sections are rebuilt on every request, postbacks included, because dynamically loaded
    ''' controls and their handlers must exist again before ASP.NET raises their postback events.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If ReadQueryString() Then
            LoadData()
            Dim reg As New BussinessRules.Registrasi
            With reg
                .noreg = New SqlString(NoRegistrasi)
                ' The registration labels are filled only when the registration row is found;
                ' otherwise they stay as they are and no exception is raised here.
                If .SelectForInfoReg(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    lblNomorRegistrasi.Text = NoRegistrasi
                    lblNomorRM.Text = Trim(.Norm.Value)
                    lblNamaPasien.Text = Trim(.Nama.Value) & " " & Trim(.Marga.Value)
                    lblNomorTransaksi.Text = NoTransaksi
                    Dim rjHD As New BussinessRules.Gateway.RJTransHD
                    Dim oPoli As New BussinessRules.Poli
                    With rjHD
                        .Noreg = New SqlString(NoRegistrasi)
                        .Nobukti = New SqlString(NoTransaksi)
                    End With
                    ' The clinic label is set only when both the transaction header and its clinic
                    ' code are found; it is built as the bold trimmed code and a semicolon,
                    ' followed by the trimmed clinic name.
                    If rjHD.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                        oPoli.kdpoli = rjHD.Kdpoli
                        If oPoli.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                            lblNamaPoli.Text = " <B>" & Trim(rjHD.Kdpoli.Value) & "; </B> " & Trim(oPoli.nmpoli.Value)
                        End If
                    End If
                    oPoli.Dispose()
                    oPoli = Nothing
                    rjHD.Dispose()
                    rjHD = Nothing
                End If
            End With
            reg.Dispose()
            reg = Nothing
        Else
            ' When either query value is missing or blank the request fails here, after no data
            ' has been touched.
            Throw New Exception("Can not load data")
        End If
        ' On the first request only, the panel is hidden and the lookup link runs the client
        ' script ShowDialogItem with the code textbox's ClientID, so the dialog can write the
        ' chosen code into that box.
        If Not Page.IsPostBack Then
            CommonFunction.ShowPanel(panelAddNewRow, False)
            lbtnKodeBarang.Attributes.Add("OnClick", "ShowDialogItem('" + AddNewRow_txtKodeBarang.ClientID + "');")
            Page.DataBind()
        End If
    End Sub


    ''' <summary>
    ''' Returns True only when both values are non-blank. VB's Trim turns a missing key (Nothing)
    ''' into an empty string, so Len gives 0 and the result is False. Because And is used, both
    ''' sides are always evaluated.
    ''' </summary>
    Private Function ReadQueryString() As Boolean
        NoRegistrasi = Request.QueryString("n")
        NoTransaksi = Request.QueryString("t")
        Return (Len(Trim(NoRegistrasi)) > 0) And (Len(Trim(NoTransaksi)) > 0)
    End Function

    ''' <summary>
    ''' Called on every load and after each save or delete. It first calls CreatePemakaianBarang
    ''' with today's date and the logged-on user, then reads the header and detail rows for the same
    ''' registration and transaction.
    ''' </summary>
    Private Sub LoadData()
        Dim BRGTransHD As New BussinessRules.Gateway.RJTransHD
        With BRGTransHD
            .Noreg = New SqlString(NoRegistrasi)
            .Nobukti = New SqlString(NoTransaksi)
            ' DateSerial rebuilds today's date from year, month and day, which drops the time of
            ' day.
            .TglUpdate = New SqlDateTime(DateSerial(Year(Now), Month(Now), Day(Now)))
            .Updater = New SqlString(LoggedOnUserID)
        End With
        BRGTransHD.CreatePemakaianBarang()
        BRGTransHD.Dispose()
        BRGTransHD = Nothing
        Dim brg As New BussinessRules.Gateway.pakaiObatHD
        With brg
            .Noreg = New SqlString(NoRegistrasi)
            .NoTransaksiFm = New SqlString(NoTransaksi)
        End With
        Dim dtHD As DataTable = brg.SelectByNoregNotransaksi
        brg.Dispose()
        brg = Nothing
        Dim brgDT As New BussinessRules.Gateway.pakaiObatDT
        With brgDT
            .Noreg = New SqlString(NoRegistrasi)
            .NoTransaksiFm = New SqlString(NoTransaksi)
        End With
        Dim dtDT As DataTable = brgDT.SelectByNoregNotransaksi
        brgDT.Dispose()
        brgDT = Nothing
        Dim rows As Integer = dtHD.Rows.Count
        ' Clearing first keeps the panel from holding duplicate sections when LoadData runs a
        ' second time in the same request, after a save or a delete.
        panelPemakaianBarang.Controls.Clear()
        If rows > 0 Then
            For i As Integer = 0 To rows - 1 Step 1
                Dim section As List_PemakaianBarang_RJ = New List_PemakaianBarang_RJ
                ' LoadControl builds the control from its .ascx markup, so FindControl below can
                ' reach the labels, the grid and the buttons inside it.
                section = CType(Me.LoadControl("List_PemakaianBarang_RJ.ascx"), List_PemakaianBarang_RJ)
                panelPemakaianBarang.Controls.Add(section)
                Dim dRow As DataRow = dtHD.Rows(i)
                ' Filters the details down to this header; for a header ID of 5 the filter is
                ' "IDPakaiObat= 5", so the grid shows only rows whose IDPakaiObat equals 5.
                Dim dView As DataView = New DataView(dtDT, "IDPakaiObat= " & CStr(dRow("ID")), "IDPakaiObat", DataViewRowState.CurrentRows)
                With section
                    .EnableViewState = True
                    ' The ID comes from the header ID, for example "section5". It stays the same
                    ' across requests, so postback events reach the rebuilt section.
                    .ID = "section" & CStr(dRow("ID")).Trim
                End With
                Dim lblKodePelayanan As Label = section.FindControl("SectionHeaderCaption_KodePelayanan")
                Dim lblNamaPelayanan As Label = section.FindControl("SectionHeaderCaption_NamaPelayanan")
                Dim lblIDPakaiObat As Label = section.FindControl("SectionHeaderCaption_IDPakaiOBat")
                Dim gridItems As DataGrid = section.FindControl("gridItems")
                lblKodePelayanan.Text = CStr(dRow("kdLayan")).Trim
                lblNamaPelayanan.Text = CStr(dRow("nmLayan")).Trim
                lblIDPakaiObat.Text = CStr(dRow("ID"))
                ' The handlers are attached again on each rebuild because dynamically added
                ' controls lose them between requests.
                AddHandler section.onItemCommand, AddressOf section_onItemCommand
                gridItems.DataSource = dView
                gridItems.DataBind()
                Dim footer As Label = section.FindControl("SectionFooterCaption")
                footer.Text = "Jumlah barang yang dipakai: " & CStr(dView.Count) & " item"
                ' The Posting flag of the header row is read through ProcessNull.GetBoolean. When
                ' it is True, the section's posting and add buttons are disabled.
                CType(section.FindControl("btnPostingItem"), Button).Enabled = Not ProcessNull.GetBoolean(dRow("Posting"))
                CType(section.FindControl("btnAddNewRow"), LinkButton).Enabled = Not ProcessNull.GetBoolean(dRow("Posting"))
                AddHandler section.onAddNew, AddressOf section_onAddNew
                AddHandler section.onItemPosting, AddressOf section_onItemPosting
            Next
        End If
    End Sub

    ''' <summary>
    ''' Opens the panel in insert mode: it stores the section's header ID, clears the fields and the
    ''' unit list, and enables the code lookup, which btnAddNewRow_Click reads as the signal to
    ''' insert.
    ''' </summary>
    Public Sub section_onAddNew(ByVal [source] As Object, ByVal IDPakaiObat As String)
        Dim lblNamaPelayanan As Label = CType(CType([source], List_PemakaianBarang_RJ).FindControl("SectionHeaderCaption_NamaPelayanan"), Label)
        CommonFunction.ShowPanel(panelAddNewRow, True)
        AddNewRowHeaderCaption.Text = "Tambah Data Pemakaian Barang: " & UCase(lblNamaPelayanan.Text).Trim
        AddNewRow_txtID.Text = IDPakaiObat
        AddNewRow_txtKodeBarang.Text = String.Empty
        AddNewRow_txtNamaBarang.Text = String.Empty
        AddNewRow_txtQty.Text = String.Empty
        AddNewRow_ddlSatuan.Items.Clear()
        btnAddNewRow.Enabled = True
        btnDelete.Visible = False
        lbtnKodeBarang.Enabled = True
        AddNewRow_txtKodeBarang.ReadOnly = False
    End Sub

    ''' <summary>
    ''' The posting and add buttons are disabled only when DoPosting returns True; on False they are
    ''' set back to enabled.
    ''' </summary>
    Public Sub section_onItemPosting(ByVal [source] As Object, ByVal IDPakaiObat As String)
        Dim his As New History
        Dim blnOK As Boolean = False
        blnOK = his.DoPosting(transType.pemakaianBarangRJ, IDPakaiObat)
        CType(CType([source], List_PemakaianBarang_RJ).FindControl("btnPostingItem"), Button).Enabled = Not blnOK
        CType(CType([source], List_PemakaianBarang_RJ).FindControl("btnAddNewRow"), LinkButton).Enabled = Not blnOK
        his.Dispose()
        his = Nothing
    End Sub

    ''' <summary>
    ''' The enable argument comes from the section and decides whether Save is available while
    ''' editing. Only the "select" command is handled; any other command is ignored.
    ''' </summary>
    Public Sub section_onItemCommand(ByVal enable As Boolean, ByVal [source] As Object, ByVal e As DataGridCommandEventArgs)
        Debug.WriteLine(e.CommandName)
        Select Case e.CommandName
            Case "select"
                Dim lblIDPakaiObat As Label = e.Item.FindControl("_lblIDPakaiObat")
                Dim lblKodeBarang As Label = e.Item.FindControl("_lblKodeBarang")
                Dim lblNamaPelayanan As Label = CType(CType([source], List_PemakaianBarang_RJ).FindControl("SectionHeaderCaption_NamaPelayanan"), Label)
                Dim persediaan As inventoryItem
                btnAddNewRow.Enabled = enable
                CommonFunction.ShowPanel(panelAddNewRow, True)
                AddNewRowHeaderCaption.Text = "Edit Data Pemakaian Barang: " & UCase(lblNamaPelayanan.Text).Trim
                AddNewRow_txtID.Text = Trim(lblIDPakaiObat.Text)
                AddNewRow_txtKodeBarang.Text = Trim(lblKodeBarang.Text)
                Dim brg As New BussinessRules.Gateway.pakaiObatDT
                With brg
                    ' The label text is converted with CDbl, so a non-numeric ID label raises a
                    ' conversion error here.
                    .IDPakaiObat = New SqlDecimal(CDbl(lblIDPakaiObat.Text))
                    .KDBarang = New SqlString(Trim(lblKodeBarang.Text))
                End With
                ' When the detail row is not found the quantity shows "0", and the unit selection
                ' below works from the unfilled brg.satuan.
                If brg.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    AddNewRow_txtQty.Text = brg.Qty.ToString
                Else
                    AddNewRow_txtQty.Text = "0"
                End If

                persediaan = New inventoryItem
                With persediaan
                    .KdBarang = New SqlString(Trim(lblKodeBarang.Text))
                End With
                If persediaan.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    AddNewRow_txtNamaBarang.Text = Trim(persediaan.Nmdesc1.Value)
                Else
                    AddNewRow_txtNamaBarang.Text = String.Empty
                End If
                ' Refills the unit list for this item code before the stored unit can be selected
                ' in it.
                loadSatuanItem()
                ' From here to the end of the sub, any runtime error is skipped. A unit that
                ' cannot be selected, or a failing Dispose, therefore does not stop the panel from
                ' opening.
                On Error Resume Next
                CommonFunction.SelectListItem(AddNewRow_ddlSatuan, Trim(brg.satuan.Value))
                btnDelete.Visible = True
                ' Locking the code and disabling the lookup switches the panel to edit mode, so
                ' the next save runs Update.
                lbtnKodeBarang.Enabled = False
                AddNewRow_txtKodeBarang.ReadOnly = True
                brg.Dispose()
                brg = Nothing
                persediaan.Dispose()
                persediaan = Nothing
        End Select
    End Sub

    ''' <summary>
    ''' Empties the unit list and refills it only when the item code exists; for an unknown code the
    ''' list stays empty.
    ''' </summary>
    Private Sub loadSatuanItem()
        Dim persediaan As New inventoryItem
        AddNewRow_ddlSatuan.Items.Clear()
        With persediaan
            .KdBarang = New SqlString(AddNewRow_txtKodeBarang.Text)
        End With
        If persediaan.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
            CommonFunction.SetDropDownLisToSatuan(AddNewRow_ddlSatuan, Trim(AddNewRow_txtKodeBarang.Text), False)
        End If
        persediaan.Dispose()
        persediaan = Nothing
    End Sub

    ''' <summary>
    ''' A known code fills the name and sets the quantity to "1"; an unknown code blanks the name
    ''' and sets "0". After that, the item's Satuankc unit is preselected.
    ''' </summary>
    Private Sub AddNewRow_txtKodeBarang_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNewRow_txtKodeBarang.TextChanged
        Dim persediaan As New inventoryItem
        With persediaan
            .KdBarang = New SqlString(AddNewRow_txtKodeBarang.Text)
        End With
        If persediaan.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
            AddNewRow_txtNamaBarang.Text = persediaan.Nmdesc1.Value.Trim
            AddNewRow_txtQty.Text = "1"
        Else
            AddNewRow_txtNamaBarang.Text = String.Empty
            AddNewRow_txtQty.Text = "0"
        End If
        loadSatuanItem()
        ' Errors in the unit preselection and the later cleanup are skipped, for example when the
        ' list is empty or Satuankc is null.
        On Error Resume Next
        CommonFunction.SelectListItem(AddNewRow_ddlSatuan, persediaan.Satuankc.Value.Trim)
        persediaan.Dispose()
        persediaan = Nothing
    End Sub

    ''' <summary>
    ''' The code runs page validation and checks that the quantity is numeric before writing. The
    ''' header ID is converted with CInt and the quantity with CDbl.
    ''' </summary>
    Private Sub btnAddNewRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddNewRow.Click
        Page.Validate()
        If Not Page.IsValid Then Exit Sub
        If Not IsNumeric(AddNewRow_txtQty.Text) Then
            CommonFunction.MsgBox(Me, "Kuantitas harus berupa angka")
            Exit Sub
        End If
        Dim brg As New BussinessRules.Gateway.pakaiObatDT
        With brg
            .IDPakaiObat = New SqlDecimal(CInt(AddNewRow_txtID.Text))
            .KDBarang = New SqlString(AddNewRow_txtKodeBarang.Text)
            .Qty = New SqlDouble(CDbl(AddNewRow_txtQty.Text))
            .satuan = New SqlString(AddNewRow_ddlSatuan.SelectedItem.Value.Trim)
            ' Insert or update is chosen by the lookup link. After an insert the panel switches to
            ' edit mode, so clicking Save again updates the same row instead of inserting it a
            ' second time.
            If lbtnKodeBarang.Enabled Then
                .Insert()
                lbtnKodeBarang.Enabled = False
                btnDelete.Visible = True
            Else
                .Update()
            End If
        End With
        brg.Dispose()
        brg = Nothing
        ' Rebuilds the sections so the grids and the item counts show the saved change.
        LoadData()
    End Sub

    Private Sub btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDone.Click
        CommonFunction.ShowPanel(panelAddNewRow, False)
    End Sub

    ''' <summary>
    ''' Deletes the detail row identified by header ID and item code, refreshes the sections, then
    ''' hides the panel by reusing btnDone_Click.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Page.Validate()
        If Not Page.IsValid Then Exit Sub
        Dim brg As New BussinessRules.Gateway.pakaiObatDT
        With brg
            .IDPakaiObat = New SqlDecimal(CInt(AddNewRow_txtID.Text))
            .KDBarang = New SqlString(AddNewRow_txtKodeBarang.Text)
            .Delete()
        End With
        brg.Dispose()
        brg = Nothing
        LoadData()
        btnDone_Click(sender, e)
    End Sub
End Class
End Namespace
