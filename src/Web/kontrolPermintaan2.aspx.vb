' Shows, for the unit picked in ddlBagian, the rows returned by
' PermintaanBarangDT.SelectForKontrolPerBagian in gridPermintaan, and turns the rows ticked in
' that grid into new documents. ProsesDataGrid reads the per-row checkboxes into in-memory
' DataTables, one per kind of action. It groups each table by its key columns and merges lines of
' the same item with the SumByKodeBrg* helpers before each group goes to a business object insert.
' Rows ticked in _chkBatal are sent to UpdateBatal. When at least one insert succeeds, the other
' ticked rows are marked through UpdateProses, and the grid is swapped for a message panel whose
' links call the client functions registered in Page_Load. The grid's DataView is kept in Session
' so that sorting can rebind it without another query.
Imports System.Data.SqlTypes
Imports System.Web.UI.WebControls
Imports DRAVANIX.BussinessRules
Imports DRAVANIX.Medinfras.Common
Imports DRAVANIX.Common

Namespace Web
Partial Public Class kontrolPermintaan2
    Inherits PageBase
    Dim designerPlaceholderDeclaration As Object
    ''' <summary>
    ''' Passed to the page indexer for the access check in Page_Load and used as the toolbar MenuID,
    ''' so both use the same key.
    ''' </summary>
    Private MODULE_ID As String = "83014"

#Region " Web Form Designer Generated Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Ne modifiez pas cette méthode à l'aide de l'éditeur de code.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Registers the client functions that the result links built in ProsesDataGrid call, then
    ''' checks access. Only on the first request does it set up the toolbar, unit list, date, panels
    ''' and grid. Setvar runs on every request, so the optional grid columns follow the current
    ''' settings after each postback.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim myVar As New SetVar
        Dim str As Text.StringBuilder


        '-- registration client onclick openpo ---------------------------------------------
        str = New Text.StringBuilder
        With str
            ' UrlBase is built into the script text on the server, and the argument passed from
            ' the link is appended to the id query string on the client.
            .Append("<script language=JavaScript> function openpo(querystring){" & Environment.NewLine)
            .Append("var url = '" & UrlBase & "/secure/transaksi/Farmasi/Pembelian/PurchaseRequest/pr.aspx?id='+querystring;" & Environment.NewLine)
            .Append("var hwnd = window.open(url, '_blank', 'status=yes,toolbar=no,menubar=no,location=no,resizable=yes,scrollbars=yes');}</script>")
        End With

        ' The IsClientScriptBlockRegistered guard stops a second block from being added under the
        ' same key within one request.
        If Not Page.IsClientScriptBlockRegistered("openpo") Then Page.RegisterClientScriptBlock("openpo", str.ToString)
        str = Nothing

        str = New Text.StringBuilder
        With str
            .Append("<script language=JavaScript> function openpo(querystring){" & Environment.NewLine)
            .Append("var url = '" & UrlBase & "/secure/transaksi/Farmasi/Pembelian/PurchaseOrder/po.aspx?id='+querystring;" & Environment.NewLine)
            .Append("var hwnd = window.open(url, '_blank', 'status=yes,toolbar=no,menubar=no,location=no,resizable=yes,scrollbars=yes');}</script>")
        End With

        If Not Page.IsClientScriptBlockRegistered("openpo") Then Page.RegisterClientScriptBlock("openpo", str.ToString)
        str = Nothing

        'open distribusi
        Dim str2 As Text.StringBuilder = New Text.StringBuilder
        With str2
            .Append("<script language=JavaScript> function opendist(querystring){" & Environment.NewLine)
            .Append("var url = '" & UrlBase & "/secure/transaksi/Farmasi/DistribusiBarang/distribusi.aspx?id='+querystring;" & Environment.NewLine)
            .Append("var hwnd = window.open(url, '_blank', 'status=yes,toolbar=no,menubar=no,location=no,resizable=yes,scrollbars=yes');}</script>")
        End With
        If Not Page.IsClientScriptBlockRegistered("opendist") Then Page.RegisterClientScriptBlock("opendist", str2.ToString)
        str2 = Nothing

        'open pemakaianbarang
        Dim str3 As Text.StringBuilder = New Text.StringBuilder
        With str3
            .Append("<script language=JavaScript> function openpakai(querystring){" & Environment.NewLine)
            .Append("var url = '" & UrlBase & "/secure/transaksi/Farmasi/PemakaianBarang/pemakaianBarang.aspx?id='+querystring;" & Environment.NewLine)
            .Append("var hwnd = window.open(url, '_blank', 'status=yes,toolbar=no,menubar=no,location=no,resizable=yes,scrollbars=yes');}</script>")
        End With
        If Not Page.IsClientScriptBlockRegistered("openpakai") Then Page.RegisterClientScriptBlock("openpakai", str3.ToString)
        str3 = Nothing


        ' The scripts above are registered before this check, but the exception stops the page
        ' before any grid setup or data access happens.
        If Me(MODULE_ID) = False Then Throw New Exception("ACCESS DENIED<br/>You might not have permission to view this directory or page.<br/>If you believe you should be able to view this directory or page, please contact your System Administrator.")

        If Not IsPostBack Then
            ' The toolbar reads the user group and menu id itself; setToolbarVisibleButton must
            ' run after these are set so its hidden buttons are applied to the configured toolbar.
            CSSToolbar.UserGroupID = LoggedOnUserGroupID.Trim
            CSSToolbar.MenuID = MODULE_ID.Trim
            setToolbarVisibleButton()

            'ddl bagian
            SetDropDownLisToStdDataOrderByNmKdUser(ddlBagian, "UNITRS", True)

            ' Shows the server's current date in day-month-year form, for example 05-03-2024 style
            ' text.
            lblTgl.Text = Date.Now.ToString("dd-MM-yyyy")

            ShowPanel(pnlGrid, True)
            ShowPanel(pnlMessage, False)

            ' Returning the result of the client function konfirmasi from onclick lets the browser
            ' cancel the postback when it returns false, so ProsesDataGrid only runs after the
            ' user confirms.
            btnProses.Attributes.Add("onclick", "return konfirmasi()")

            ' UpdateViewGrid also stores the grid's DataView in Session, which the sort handler
            ' needs later; Me.DataBind then binds any remaining data-bound expressions on the
            ' page.
            UpdateViewGrid()
            Me.DataBind()

        End If
        Setvar()

    End Sub

    ''' <summary>
    ''' Shows or hides the four optional action columns from numeric SetVar values: column 5 for
    ''' SRPemakaian, 6 for SRDistribusi, 9 for SRPemesanan and 8 for SRPermintaanBeli, each shown
    ''' only when its value is above zero. The checks sit inside the loop over grid items, so an
    ''' empty grid leaves the columns as they were.
    ''' </summary>
    Private Sub Setvar()
        Dim myVar As New SetVar
        For Each ditem As System.Web.UI.WebControls.DataGridItem In gridPermintaan.Items
            Dim chkPakai As CheckBox = CType(ditem.FindControl("_chkPakai"), CheckBox)
            Dim chkDistribusi As CheckBox = CType(ditem.FindControl("_chkDistribusi"), CheckBox)
            Dim chkPesan As CheckBox = CType(ditem.FindControl("_chkPesan"), CheckBox)
            Dim chkPermintaanBeli As CheckBox = CType(ditem.FindControl("_chkBeli"), CheckBox)

            If myVar.GetValue("SRPemakaian", "FM_") > 0 Then
                gridPermintaan.Columns(5).Visible = True
            Else
                gridPermintaan.Columns(5).Visible = False
            End If

            If myVar.GetValue("SRDistribusi", "FM_") > 0 Then
                gridPermintaan.Columns(6).Visible = True
            Else
                gridPermintaan.Columns(6).Visible = False
            End If

            If myVar.GetValue("SRPemesanan", "FM_") > 0 Then
                gridPermintaan.Columns(9).Visible = True
            Else
                gridPermintaan.Columns(9).Visible = False
            End If

            If myVar.GetValue("SRPermintaanBeli", "FM_") > 0 Then
                gridPermintaan.Columns(8).Visible = True
            Else
                gridPermintaan.Columns(8).Visible = False
            End If

        Next
    End Sub

    ''' <summary>
    ''' Reloads the grid for the newly selected unit, since UpdateViewGrid uses ddlBagian's value as
    ''' the pemakai filter.
    ''' </summary>
    Private Sub ddlBagian_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlBagian.SelectedIndexChanged
        UpdateViewGrid()
    End Sub

    ''' <summary>
    ''' Re-querying after processing makes the grid show the database state left by UpdateBatal and
    ''' UpdateProses instead of the rows the user just ticked.
    ''' </summary>
    Private Sub btnProses_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnProses.Click
        ProsesDataGrid()
        UpdateViewGrid()
    End Sub

    ''' <summary>
    ''' Undoes what ProsesDataGrid does after a successful run, which hides the grid and toolbar and
    ''' shows the message panel, and then reloads the grid.
    ''' </summary>
    Private Sub btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDone.Click
        ShowPanel(pnlGrid, True)
        ShowPanel(pnlMessage, False)

        Me.CSSToolbar.Visible = True
        gridPermintaan.Visible = True

        UpdateViewGrid()
        Me.DataBind()
    End Sub

    ''' <summary>
    ''' DataItem is only set while the grid is being data-bound; when rows are rebuilt from view
    ''' state on a postback it is Nothing, and the handler returns before touching any controls.
    ''' </summary>
    Private Sub gridPermintaan_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridPermintaan.ItemCreated
        Select Case e.Item.ItemType
            Case ListItemType.AlternatingItem, ListItemType.Item
                Dim drv As DataRowView = CType(e.Item.DataItem, DataRowView)
                If drv Is Nothing Then Exit Sub
                ' The cast assumes the bound "counter" column holds a Guid; any other value type
                ' throws here during binding.
                Dim counter As Guid = CType(drv.Item("counter"), Guid)
                Dim _counter = counter.ToString

                Dim chkBatal As CheckBox = e.Item.FindControl("_chkBatal")
                Dim chkDistribusi As CheckBox = e.Item.FindControl("_chkDistribusi")
                Dim chkPesan As CheckBox = e.Item.FindControl("_chkPesan")
                Dim chkPermintaanBeli As CheckBox = e.Item.FindControl("_chkBeli")

                Dim txtPBF As TextBox = CType(e.Item.FindControl("txtPBF"), TextBox)
                ' Clicking the supplier box calls the client function _sdSupplierropo with the box
                ' itself. The text it ends up holding is later parsed by GetSupplierID, which
                ' expects the supplier ID inside square brackets.
                txtPBF.Attributes.Add("OnClick", "javascript:_sdSupplierropo(this)")

        End Select
    End Sub

    ''' <summary>
    ''' Builds the filter from two settings (the "gdkp" and "lkkp" keys) plus the selected unit,
    ''' loads the rows, binds them and keeps their DataView in Session("DictatedDV") for
    ''' BindDataGrid. Setvar is called after binding because it walks the freshly created grid
    ''' items.
    ''' </summary>
    Public Sub UpdateViewGrid()
        Dim dtb As DataTable
        Dim dtH As New PermintaanBarangDT

        With dtH
            .KdGudang = New SqlTypes.SqlString(GetSettingParameter("gdkp", "FM_"))
            .KdLokasi = New SqlTypes.SqlString(GetSettingParameter("lkkp", "FM_"))
            .KdPemakai = New SqlTypes.SqlString(ddlBagian.SelectedItem.Value.Trim)
            ' CBool converts the setting text; values such as "True", "False" or numeric text
            ' convert, while other text throws InvalidCastException before any rows are loaded.
            dtb = .SelectForKontrolPerBagian(CBool(GetSettingParameter("apprmntbrg", "FM_")))
            .Dispose()
        End With

        gridPermintaan.DataSource = dtb.DefaultView
        gridPermintaan.DataBind()
        ' The stored view is the one BindDataGrid re-sorts, so a sort applies to the last loaded
        ' unit until UpdateViewGrid runs again.
        Session("DictatedDV") = dtb.DefaultView
        Setvar()
    End Sub

    ''' <summary>
    ''' For "__InfoKeterangan" it writes an inline script ahead of the page output that opens a new
    ''' window for the request number shown in the row's link button. Nothing happens when that text
    ''' is blank.
    ''' </summary>
    Private Sub gridPermintaan_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles gridPermintaan.ItemCommand
        Select Case e.CommandName
            Case "__InfoKeterangan"
                Dim _noPermintaan As LinkButton = CType(e.Item.FindControl("_lblNoMinta"), LinkButton)
                If _noPermintaan.Text.Trim.Length > 0 Then
                    Response.Write("<script language=javascript>window.open('" & UrlBase & "/InfoKeteranganPermintaan.aspx?nominta=" & _noPermintaan.Text.Trim & "',null,'status=no,resizable=yes,toolbar=no,menubar=no,location=no;')</script>")
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Walks every grid row and sorts the ticked actions into separate tables, and checks that at
    ''' least one action was chosen. It then runs, in order, the _chkBatal updates, pemakaian
    ''' inserts per gudang/lokasi/pemakai, distribusi inserts per gudang/lokasi, PO inserts per
    ''' supplier and PR inserts per supplier. When any insert reports success, it marks the
    ''' collected rows as processed and replaces the grid with a summary of the new document
    ''' numbers.
    ''' </summary>
    Private Sub ProsesDataGrid()
        Dim intSelectedCount As Integer = 0

        ' tblUpdate holds _chkPesan rows, tblPakai holds _chkPakai rows, tblDistribusi holds
        ' _chkDistribusi rows and tblPermintaanBeli holds _chkBeli rows. tblUpdate2 collects
        ' nominta/counter pairs for _chkBatal, and tblUpdate3 collects the pairs to mark as
        ' processed for every other ticked action.
        Dim tblUpdate As DataTable = createTmpTable()
        Dim tblPakai As DataTable = createTmpTablePakai()
        Dim tblDistribusi As DataTable = createTmpTableDist()
        Dim tblUpdate2 As DataTable = createTmpTablePermintaan()
        Dim tblUpdate3 As DataTable = createTmpTablePermintaan()
        Dim tblUpdate4 As DataTable = createTmpTablePermintaan()
        Dim str As Text.StringBuilder = New Text.StringBuilder()
        Dim tblBatal As DataTable = createTmpTable()
        Dim tblPermintaanBeli As DataTable = createTmpTableBeli()

        For Each ditem As System.Web.UI.WebControls.DataGridItem In gridPermintaan.Items

            Dim chkBatal As CheckBox = CType(ditem.FindControl("_chkBatal"), CheckBox)
            Dim chkPakai As CheckBox = CType(ditem.FindControl("_chkPakai"), CheckBox)
            Dim chkPesan As CheckBox = CType(ditem.FindControl("_chkPesan"), CheckBox)
            Dim chkDistribusi As CheckBox = CType(ditem.FindControl("_chkDistribusi"), CheckBox)
            Dim chkPermintaanBeli As CheckBox = CType(ditem.FindControl("_chkBeli"), CheckBox)

            Dim _kodeBarang As Label = CType(ditem.FindControl("_lblKodeBarang"), Label)
            Dim _namaBarang As Label = CType(ditem.FindControl("_lblNmItem"), Label)
            Dim _namaBarang2 As Label = CType(ditem.FindControl("_lblNmitem2"), Label)
            Dim _qtyMinta As Label = CType(ditem.FindControl("_lblQtyMinta"), Label)
            Dim _qtyKirim As TextBox = CType(ditem.FindControl("txtQtyKirim"), TextBox)
            Dim _qtyPesan As TextBox = CType(ditem.FindControl("txtQtyPesan"), TextBox)
            Dim _pbf As TextBox = CType(ditem.FindControl("txtPBF"), TextBox)

            Dim _satuanKecil As Label = CType(ditem.FindControl("_lblSatuan"), Label)
            Dim _satuanBesar As Label = CType(ditem.FindControl("_lblSatuanBs"), Label)

            Dim _kodeGudang As Label = CType(ditem.FindControl("_lblKdGudang"), Label)
            Dim _kodeLokasi As Label = CType(ditem.FindControl("_lblKdLokasi"), Label)
            Dim _noMinta As LinkButton = CType(ditem.FindControl("_lblNoMinta"), LinkButton)
            Dim _counter As Label = CType(ditem.FindControl("_lblCounter"), Label)
            Dim _faktor As Label = CType(ditem.FindControl("_lblFaktor"), Label)
            Dim _faktorBs As Label = CType(ditem.FindControl("_lblFaktorBs"), Label)


            ' _chkBatal wins over the other four boxes: when it is ticked the row goes only to the
            ' batal list and its other ticks are ignored.
            If chkBatal.Checked Then
                intSelectedCount = intSelectedCount + 1

                Dim newRowCancel As DataRow = tblUpdate2.NewRow
                newRowCancel("nominta") = _noMinta.Text
                newRowCancel("counter") = _counter.Text
                tblUpdate2.Rows.Add(newRowCancel)
            Else
                'Pakai
                If chkPakai.Checked Then
                    ' intSelectedCount is incremented for each ticked action, but the go/no-go
                    ' test later checks the row counts of the tables instead.
                    intSelectedCount = intSelectedCount + 1

                    Dim newRowPakai As DataRow = tblPakai.NewRow
                    ' Warehouse and location for pemakaian come from the same two settings used to
                    ' load the grid, not from the row's own _lblKdGudang/_lblKdLokasi, and the
                    ' pemakai is the selected unit; so every tblPakai row shares these three keys.
                    newRowPakai("kdgudang") = GetSettingParameter("gdkp", "FM_")
                    newRowPakai("kdlokasi") = GetSettingParameter("lkkp", "FM_")
                    newRowPakai("kdpemakai") = ddlBagian.SelectedItem.Value.Trim
                    newRowPakai("kdbarang") = _kodeBarang.Text
                    ' The quantity used is the one typed in txtQtyKirim; CType to Double throws on
                    ' empty or non-numeric text, which aborts the whole run before anything is
                    ' inserted.
                    newRowPakai("qtypakai") = CType(_qtyKirim.Text, Double)
                    newRowPakai("satuan") = _satuanKecil.Text
                    newRowPakai("faktor") = _faktor.Text
                    newRowPakai("nominta") = _noMinta.Text
                    newRowPakai("qtyminta") = CType(_qtyMinta.Text, Double)

                    tblPakai.Rows.Add(newRowPakai)

                    ' A row ticked for several actions adds one pair to tblUpdate3 per action, so
                    ' the same nominta/counter can appear more than once and is then passed to
                    ' UpdateProses more than once.
                    Dim newRowUpdateProses2 As DataRow = tblUpdate3.NewRow
                    newRowUpdateProses2("nominta") = _noMinta.Text
                    newRowUpdateProses2("counter") = _counter.Text
                    tblUpdate3.Rows.Add(newRowUpdateProses2)

                End If

                'Distribusi
                If chkDistribusi.Checked Then
                    intSelectedCount = intSelectedCount + 1

                    Dim newRowDist As DataRow = tblDistribusi.NewRow
                    ' Unlike pemakaian, distribusi keeps the warehouse and location from the row's
                    ' labels, which decides how rows are grouped into distribusi documents later.
                    newRowDist("kdGudang") = _kodeGudang.Text
                    newRowDist("kdLokasi") = _kodeLokasi.Text
                    newRowDist("kodeBrg") = _kodeBarang.Text
                    newRowDist("qtyMinta") = CType(_qtyMinta.Text, Double)
                    newRowDist("qtyKirim") = CType(_qtyKirim.Text, Double)
                    newRowDist("satuanKc") = _satuanKecil.Text
                    newRowDist("faktor") = CType(_faktor.Text, Double)
                    newRowDist("nominta") = _noMinta.Text
                    tblDistribusi.Rows.Add(newRowDist)

                    Dim newRowUpdateProses3 As DataRow = tblUpdate3.NewRow
                    newRowUpdateProses3("nominta") = _noMinta.Text
                    newRowUpdateProses3("counter") = _counter.Text
                    tblUpdate3.Rows.Add(newRowUpdateProses3)
                End If

                'pesan
                If chkPesan.Checked Then
                    intSelectedCount = intSelectedCount + 1
                    ' GetSupplierID needs a bracketed ID in txtPBF; text without "[" or "]" makes
                    ' it throw IndexOutOfRangeException.
                    Dim _pbfSupplier = GetSupplierID(_pbf.Text)

                    Dim newRowReorderPO As DataRow = tblUpdate.NewRow
                    Dim dtHeader As New PermintaanBarangHD()
                    newRowReorderPO("kdGudang") = _kodeGudang.Text
                    newRowReorderPO("kdLokasi") = _kodeLokasi.Text
                    newRowReorderPO("kodeBrg") = _kodeBarang.Text
                    newRowReorderPO("NamaBrg") = _namaBarang.Text
                    ' Order lines use txtQtyPesan with the large unit and _lblFaktorBs factor, and
                    ' start with a zero discount.
                    newRowReorderPO("qtyPesan") = CType(_qtyPesan.Text, Double)
                    newRowReorderPO("satuanBsr") = _satuanBesar.Text
                    newRowReorderPO("faktor") = CType(_faktorBs.Text, Double)
                    newRowReorderPO("diskon") = 0
                    newRowReorderPO("pbf") = _pbfSupplier.Trim
                    tblUpdate.Rows.Add(newRowReorderPO)
                    Dim newRowUpdatePesan As DataRow = tblUpdate3.NewRow
                    newRowUpdatePesan("nominta") = _noMinta.Text
                    newRowUpdatePesan("counter") = _counter.Text
                    tblUpdate3.Rows.Add(newRowUpdatePesan)
                End If

                'permintaan Beli
                If chkPermintaanBeli.Checked Then
                    intSelectedCount = intSelectedCount + 1
                    ' Built exactly like the _chkPesan line above, but into tblPermintaanBeli,
                    ' which is sent to InsertPermintaan instead of Insert.
                    Dim _pbfSupplier = GetSupplierID(_pbf.Text)

                    Dim newRowReorderPermintaan As DataRow = tblPermintaanBeli.NewRow()
                    Dim dtHeader As New PermintaanBarangHD()
                    newRowReorderPermintaan("kdGudang") = _kodeGudang.Text
                    newRowReorderPermintaan("kdLokasi") = _kodeLokasi.Text
                    newRowReorderPermintaan("kodeBrg") = _kodeBarang.Text
                    newRowReorderPermintaan("NamaBrg") = _namaBarang.Text
                    newRowReorderPermintaan("qtyPesan") = CType(_qtyPesan.Text, Double)
                    newRowReorderPermintaan("satuanBsr") = _satuanBesar.Text
                    newRowReorderPermintaan("faktor") = CType(_faktorBs.Text, Double)
                    newRowReorderPermintaan("diskon") = 0
                    newRowReorderPermintaan("pbf") = _pbfSupplier.Trim
                    tblPermintaanBeli.Rows.Add(newRowReorderPermintaan)
                    Dim newRowUpdatePermintaanBeli As DataRow = tblUpdate3.NewRow
                    newRowUpdatePermintaanBeli("nominta") = _noMinta.Text
                    newRowUpdatePermintaanBeli("counter") = _counter.Text
                    tblUpdate3.Rows.Add(newRowUpdatePermintaanBeli)
                End If

            End If

        Next

        ' tblUpdate3 is left out of this test because it only gets rows together with one of the
        ' other tables. With nothing ticked, the user only sees the message box and the grid stays
        ' as it is.
        If tblUpdate2.Rows.Count = 0 And tblUpdate.Rows.Count = 0 And tblDistribusi.Rows.Count = 0 And tblPakai.Rows.Count = 0 And tblPermintaanBeli.Rows.Count = 0 Then
            MsgBox(Me, "Anda belum memilih item!")
        Else
            ' Becomes True when any of the four inserts below reports success. It controls both
            ' the UpdateProses marking and the switch to the message panel, so a run that only
            ' cancels rows leaves the grid visible.
            Dim flagItem As Boolean = False

            If tblUpdate2.Rows.Count > 0 Then
                Dim i As Integer = 0
                Dim dvtBatal As DataView = tblUpdate2.DefaultView
                ' The inner loop has no key check, so it copies every batal pair into one table.
                ' For 3 pairs it reads i = 0, 1 and 2, reaches i = 3, steps back to 2 and exits;
                ' the i + 1 below then gives 3 and the outer loop ends after one pass.
                Do While i < dvtBatal.Count
                    Dim tblUpdate2_1 As DataTable = createTmpTablePermintaan()

                    Do
                        If i >= dvtBatal.Count Then
                            i -= 1
                            Exit Do
                        End If
                        Dim newRow As DataRow = tblUpdate2_1.NewRow
                        newRow("nominta") = CType(dvtBatal(i)("nominta"), String)
                        newRow("counter") = CType(dvtBatal(i)("counter"), String)
                        tblUpdate2_1.Rows.Add(newRow)
                        i = i + 1
                    Loop While True

                    If tblUpdate2_1.Rows.Count > 0 Then
                        Dim prmBrg3 As New PermintaanBarangDT()
                        For Each row2 As DataRow In tblUpdate2_1.Select
                            With prmBrg3
                                .nominta = New SqlTypes.SqlString(ProcessNull.GetString(row2("nominta")))
                                ' The counter text is parsed back into a SqlGuid, so the
                                ' _lblCounter label must hold a valid GUID string or the parse
                                ' throws.
                                .Counter = New SqlTypes.SqlGuid(ProcessNull.GetString(row2("counter")))
                                .Batal = New SqlTypes.SqlBoolean(True)
                                .User = New SqlTypes.SqlString(LoggedOnUserID.Trim.ToUpper)
                                ' UpdateBatal is called once per pair, reusing the same object
                                ' with its fields overwritten each time.
                                .UpdateBatal()
                            End With
                        Next
                    End If

                    i = i + 1
                Loop
            End If

            If tblPakai.Rows.Count > 0 Then
                Dim i As Integer = 0
                Dim itemsKodeGudang As String = ""
                Dim itemsKodeLokasi As String = ""
                Dim itemsKodePemakai As String = ""
                Dim TotalItemPakai As Double = 0
                Dim TotalItemInStock As Double = 0
                Dim KodeBarangPakai As String = ""
                Dim dvtPakai As DataView = tblPakai.DefaultView
                ' Sorting makes rows with equal keys adjacent, which the control-break loop below
                ' relies on. Since every tblPakai row shares the same gudang, lokasi and pemakai,
                ' this yields one group and one pemakaian document per run.
                dvtPakai.Sort = "kdGudang, kdLokasi, kdpemakai"
                Do
                    itemsKodeGudang = CType(dvtPakai(i)("kdgudang"), String)
                    itemsKodeLokasi = CType(dvtPakai(i)("kdlokasi"), String)
                    itemsKodePemakai = CType(dvtPakai(i)("kdpemakai"), String)

                    Dim tblPemakaian As DataTable = createTmpTablePakai()
                    ' Control break: reads rows while the keys match the first row of the group.
                    ' On a key change or at the end it steps i back to the group's last row, and
                    ' the i + 1 after the insert moves to the first row of the next group. With
                    ' keys A, A, B it reads rows 0 and 1, meets B at 2 and sets i to 1, then
                    ' starts the next group at 2.
                    Do
                        If i >= dvtPakai.Count Then
                            i -= 1
                            Exit Do
                        End If
                        If itemsKodeGudang <> CType(dvtPakai(i)("kdgudang"), String) Or itemsKodeLokasi <> CType(dvtPakai(i)("kdlokasi"), String) Or itemsKodePemakai <> CType(dvtPakai(i)("kdpemakai"), String) Then
                            i -= 1
                            Exit Do
                        End If

                        Dim newRow As DataRow = tblPemakaian.NewRow
                        newRow("kdgudang") = CType(dvtPakai(i)("kdgudang"), String)
                        newRow("kdlokasi") = CType(dvtPakai(i)("kdlokasi"), String)
                        newRow("kdpemakai") = CType(dvtPakai(i)("kdpemakai"), String)
                        newRow("kdbarang") = CType(dvtPakai(i)("kdbarang"), String)
                        newRow("qtypakai") = CType(dvtPakai(i)("qtypakai"), Double)
                        newRow("satuan") = CType(dvtPakai(i)("satuan"), String)
                        newRow("faktor") = CType(dvtPakai(i)("faktor"), String)
                        newRow("nominta") = CType(dvtPakai(i)("nominta"), String)
                        newRow("qtyminta") = CType(dvtPakai(i)("qtyminta"), Double)

                        Dim dtPakai As New PakaiDt
                        With dtPakai
                            ' Each line's price is looked up one row at a time through
                            ' HitungHargaPemakaian with a quantity of 1 and kept in the harga
                            ' column, which SumByKodeBrgPakai carries into the merged line.
                            .HitungHargaPemakaian(Trim(CType(dvtPakai(i)("kdbarang"), String)), 1)
                            newRow("harga") = .Harga.Value
                        End With
                        dtPakai.Dispose()
                        dtPakai = Nothing

                        tblPemakaian.Rows.Add(newRow)
                        i = i + 1
                    Loop While True

                    If tblPemakaian.Rows.Count > 0 Then
                        ' Lines for the same request number and item are merged before insert, so
                        ' a document never gets two lines for one nominta/kdbarang pair.
                        Dim TblSumPakai As DataTable = SumByKodeBrgPakai(tblPemakaian)

                        Dim objPakaiHD As New pakaiHD
                        With objPakaiHD
                            .Lupdate1 = New SqlTypes.SqlDateTime(Date.Now)
                        End With
                        ' DateSerial of today's year, month and day drops the time part, so the
                        ' document date is today at midnight. NewPemakaianNumber is read only
                        ' after a successful insert.
                        If objPakaiHD.InsertFromKontrol(TblSumPakai, DateSerial(Year(Date.Now), Month(Date.Now), Day(Date.Now)), LoggedOnUserID) Then
                            flagItem = True
                            ' Placeholder {0} gets an empty string and is not used in the format;
                            ' {1} is the new number, used both as the openpakai argument and as
                            ' the link text.
                            str.AppendFormat("<img src='/qislib/images/info.png' />&nbsp; Proses Pemakaian selesai. No. Bukti Pemakaian baru: <a href=JavaScript:openpakai('{1}')><B>{1}</B></a><br />", "", objPakaiHD.NewPemakaianNumber)
                        End If
                    End If

                    i = i + 1
                Loop While i < dvtPakai.Count
            End If

            If tblDistribusi.Rows.Count > 0 Then
                Dim i As Integer = 0
                Dim LastKodeGudang As String = ""
                Dim LastKodeLokasi As String = ""
                Dim KodeBarang As String = ""
                Dim TotalqtyKc As Double = 0
                Dim TotalqtyDistribusi As Double = 0
                Dim StringKodeBarang As String = ""
                Dim dvtDist As DataView = tblDistribusi.DefaultView
                ' Grouping by the row's warehouse and location produces one distribusi document
                ' for each distinct pair among the ticked rows.
                dvtDist.Sort = "kdGudang, kdLokasi"
                Do
                    LastKodeGudang = CType(dvtDist(i)("kdGudang"), String)
                    LastKodeLokasi = CType(dvtDist(i)("kdLokasi"), String)
                    Dim tblUpdate5 As DataTable = createTmpTableDist()

                    Do
                        If i >= dvtDist.Count Then
                            i -= 1
                            Exit Do
                        End If
                        If LastKodeGudang <> CType(dvtDist(i)("kdGudang"), String) Or LastKodeLokasi <> CType(dvtDist(i)("kdLokasi"), String) Then
                            i -= 1
                            Exit Do
                        End If

                        Dim newRow2 As DataRow = tblUpdate5.NewRow()
                        newRow2("kdGudang") = CType(dvtDist(i)("kdGudang"), String)
                        newRow2("kdLokasi") = CType(dvtDist(i)("kdLokasi"), String)
                        newRow2("kodeBrg") = CType(dvtDist(i)("kodeBrg"), String)
                        newRow2("qtyMinta") = CType(dvtDist(i)("qtyMinta"), Double)
                        newRow2("qtyKirim") = CType(dvtDist(i)("qtyKirim"), Double)
                        newRow2("satuanKc") = CType(dvtDist(i)("satuanKc"), String)
                        ' The factor is set to 1 for every distribusi line, whatever the row's
                        ' _lblFaktor value was when the row was collected.
                        newRow2("faktor") = 1
                        newRow2("nominta") = CType(dvtDist(i)("nominta"), String)

                        Dim dtsDist As New distribusiDt
                        With dtsDist
                            ' Three prices are fetched per line for its warehouse, location and
                            ' item with a quantity of 1. SumByKodeBrgDist keeps them from the last
                            ' row of each merged group.
                            .HitungHargaDistribusi(Trim(CType(dvtDist(i)("kdGudang"), String)), Trim(CType(dvtDist(i)("kdLokasi"), String)), Trim(CType(dvtDist(i)("kodeBrg"), String)), 1)
                            newRow2("harga") = .Harga.Value
                            newRow2("hargadsr") = .HargaDsr.Value
                            newRow2("hargastock") = .HargaStock.Value
                        End With
                        dtsDist.Dispose()
                        dtsDist = Nothing

                        tblUpdate5.Rows.Add(newRow2)
                        i = i + 1
                    Loop While True

                    If tblUpdate5.Rows.Count > 0 Then
                        Dim tblsum As DataTable = SumByKodeBrgDist(tblUpdate5)
                        Dim rodist As New reorderDistribusi
                        ' Besides the merged lines, date and user, the insert gets the "gdkp",
                        ' "lkkp" and "tpdisrod" settings, so source and destination values reach
                        ' the business object separately from the line data.
                        If rodist.InsertFromKontrol(tblsum, DateSerial(Year(Date.Now), Month(Date.Now), Day(Date.Now)), LoggedOnUserID, GetSettingParameter("gdkp", "FM_"), GetSettingParameter("lkkp", "FM_"), GetSettingParameter("tpdisrod", "FM_")) Then
                            flagItem = True
                            str.AppendFormat("<img src='/qislib/images/info.png' />&nbsp; Proses Reorder Distribusi selesai. No. Bukti Distribusi baru: <a href=JavaScript:opendist('{1}')><B>{1}</B></a><br />", "", rodist.NewDistribusiNumber)
                        End If
                    End If

                    i = i + 1
                Loop While i < dvtDist.Count
            End If

            If tblUpdate.Rows.Count > 0 Then
                Dim i As Integer = 0
                Dim LastString As String = ""

                Dim dvtPermintaan As DataView = tblUpdate.DefaultView
                ' Sorting by the supplier ID groups the order lines so that each supplier gets its
                ' own PO; the supplier is shown next to each new PO number in the message.
                dvtPermintaan.Sort = "pbf ASC"

                Do
                    LastString = CType(dvtPermintaan(i)("pbf"), String)
                    Dim tblUpdate6 As DataTable = createTmpTable()

                    Do
                        If i >= dvtPermintaan.Count Then
                            i -= 1
                            Exit Do
                        End If

                        If LastString <> CType(dvtPermintaan(i)("pbf"), String) Then
                            i -= 1
                            Exit Do
                        End If

                        Dim newRow3 As DataRow = tblUpdate6.NewRow
                        newRow3("kodeBrg") = CType(dvtPermintaan(i)("kodeBrg"), String)
                        newRow3("NamaBrg") = CType(dvtPermintaan(i)("NamaBrg"), String)
                        newRow3("qtyPesan") = CType(dvtPermintaan(i)("qtyPesan"), Double)
                        newRow3("kdGudang") = CType(dvtPermintaan(i)("kdGudang"), String)
                        newRow3("kdLokasi") = CType(dvtPermintaan(i)("kdLokasi"), String)
                        newRow3("satuanBsr") = CType(dvtPermintaan(i)("satuanBsr"), String)
                        newRow3("faktor") = CType(dvtPermintaan(i)("faktor"), Double)
                        newRow3("diskon") = CType(dvtPermintaan(i)("diskon"), Double)
                        newRow3("pbf") = CType(dvtPermintaan(i)("pbf"), String)
                        tblUpdate6.Rows.Add(newRow3)
                        i = i + 1
                    Loop While True

                    If tblUpdate6.Rows.Count > 0 Then
                        ' Lines for the same item within one supplier group are merged, with their
                        ' ordered quantities added.
                        Dim tblsum2 As DataTable = SumByKodeBrg(tblUpdate6)
                        Dim roPO As New reorderPO
                        ' This insert receives the full current date and time, while the other
                        ' inserts receive today's date with no time part.
                        If roPO.Insert(tblsum2, Date.Now, LoggedOnUserID.Trim.ToUpper()) Then
                            flagItem = True
                            str.AppendFormat("<img src='/qislib/images/info.png' />&nbsp; Proses Pembuatan PO selesai. Kode Supplier : <b>{0}</b> No.Bukti PO baru : <a href=JavaScript:openpo('{1}')><B>{1}</B></a><br />", LastString, roPO.NewPONumber)
                        End If
                    End If
                    i = i + 1
                Loop While i < dvtPermintaan.Count
            End If

            If tblPermintaanBeli.Rows.Count > 0 Then
                Dim i As Integer = 0
                Dim LastString As String = ""
                Dim ketPR As String = ""

                Dim dvtPermintaan As DataView = tblPermintaanBeli.DefaultView
                ' Same supplier grouping as the PO branch, giving one PR per supplier.
                dvtPermintaan.Sort = "pbf ASC"

                Do
                    LastString = CType(dvtPermintaan(i)("pbf"), String)
                    Dim tblUpdate7 As DataTable = createTmpTableBeli()

                    Do
                        If i >= dvtPermintaan.Count Then
                            i -= 1
                            Exit Do
                        End If

                        If LastString <> CType(dvtPermintaan(i)("pbf"), String) Then
                            i -= 1
                            Exit Do
                        End If

                        Dim newRow3 As DataRow = tblUpdate7.NewRow
                        newRow3("kodeBrg") = CType(dvtPermintaan(i)("kodeBrg"), String)
                        newRow3("NamaBrg") = CType(dvtPermintaan(i)("NamaBrg"), String)
                        newRow3("qtyPesan") = CType(dvtPermintaan(i)("qtyPesan"), Double)
                        newRow3("kdGudang") = CType(dvtPermintaan(i)("kdGudang"), String)
                        newRow3("kdLokasi") = CType(dvtPermintaan(i)("kdLokasi"), String)
                        newRow3("satuanBsr") = CType(dvtPermintaan(i)("satuanBsr"), String)
                        newRow3("faktor") = CType(dvtPermintaan(i)("faktor"), Double)
                        newRow3("diskon") = CType(dvtPermintaan(i)("diskon"), Double)
                        newRow3("pbf") = CType(dvtPermintaan(i)("pbf"), String)
                        ' ketPR is never assigned anything other than an empty string, so every PR
                        ' line goes out with an empty keterangan.
                        newRow3("keterangan") = ketPR
                        tblUpdate7.Rows.Add(newRow3)
                        i = i + 1
                    Loop While True

                    If tblUpdate7.Rows.Count > 0 Then
                        Dim tblsum3 As DataTable = SumByKodeBrgBeli(tblUpdate7)
                        Dim roPO As New reorderPO
                        ' Date and time are passed separately: the date without its time part and
                        ' the time as "HH:mm" text, for example "14:05". The new number is read
                        ' from NewPONumber on the same reorderPO type used for POs.
                        If roPO.InsertPermintaan(tblsum3, DateSerial(Year(Date.Now), Month(Date.Now), Day(Date.Now)), Format(Date.Now, "HH:mm"), LoggedOnUserID.Trim.ToUpper()) Then
                            flagItem = True
                            str.AppendFormat("<img src='/qislib/images/info.png' />&nbsp; Proses Pembuatan PR selesai. Kode Supplier : <b>{0}</b> No.Bukti PR baru : <a href=JavaScript:openpo('{1}')><B>{1}</B></a><br />", LastString, roPO.NewPONumber)
                        End If
                    End If
                    i = i + 1
                Loop While i < dvtPermintaan.Count
            End If


            ' flagItem is shared by all four kinds of insert, so one successful insert is enough
            ' to mark every pair collected in tblUpdate3 as processed.
            If flagItem = True Then
                If tblUpdate3.Rows.Count > 0 Then
                    Dim k As Integer = 0
                    Dim idCounter As String = ""
                    Dim dvt4 As DataView = tblUpdate3.DefaultView

                    Do
                        Dim tblUpdate8 As DataTable = createTmpTablePermintaan()

                        ' Like the batal loop, this inner loop has no key check and gathers all
                        ' pairs into one table, so the outer loop makes a single pass.
                        Do
                            If k >= dvt4.Count Then
                                k -= 1
                                Exit Do
                            End If

                            Dim newRow5 As DataRow = tblUpdate8.NewRow
                            newRow5("nominta") = CType(dvt4(k)("nominta"), String)
                            newRow5("counter") = CType(dvt4(k)("counter"), String)
                            tblUpdate8.Rows.Add(newRow5)
                            k = k + 1
                        Loop While True

                        If tblUpdate8.Rows.Count > 0 Then
                            Dim prmBrg As New PermintaanBarangDT()
                            For Each row2 As DataRow In tblUpdate8.Select
                                With prmBrg
                                    .nominta = New SqlTypes.SqlString(ProcessNull.GetString(row2("nominta")))
                                    .Counter = New SqlTypes.SqlGuid(ProcessNull.GetString(row2("counter")))
                                    .Proses = New SqlTypes.SqlBoolean(True)
                                    .User = New SqlTypes.SqlString(LoggedOnUserID.Trim.ToUpper)
                                    .UpdateProses()
                                End With
                            Next
                        End If
                        k = k + 1
                    Loop While k < dvt4.Count
                End If

                ' The result message replaces the grid and toolbar; btnDone_Click brings them
                ' back.
                Me.lblMessage.Text = str.ToString
                ShowPanel(pnlGrid, False)
                ShowPanel(pnlMessage, True)

                Me.CSSToolbar.Visible = False
                gridPermintaan.Visible = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Splits on both "[" and "]" and returns the second part. For "Name [X1]" the parts are "Name
    ''' ", "X1" and "", so the result is "X1". Text with no bracket yields a single part and
    ''' values(1) throws.
    ''' </summary>
    Private Function GetSupplierID(ByVal [string] As String) As String
        Dim value As String = Trim([string])
        Dim values As String() = value.Split(New Char() {"["c, "]"c})
        Return values(1)
    End Function

    ''' <summary>
    ''' Merges PO lines by item code after sorting on it: quantities of consecutive rows with the
    ''' same trimmed code are added, and the other columns come from the last row of the run. Rows
    ''' K1 2, K1 3 and K2 1 become K1 5 and K2 1. Called with one supplier's lines, so pbf is the
    ''' same for all.
    ''' </summary>
    Private Function SumByKodeBrg(ByVal tbl As DataTable) As DataTable
        Dim tblTemp As DataTable = createTmpTable()

        If tbl.Rows.Count > 0 Then
            Dim i As Integer = 0
            Dim LastString As String = ""
            Dim QtyPesan As Double = 0

            Dim dvtPermintaan As DataView = tbl.DefaultView
            dvtPermintaan.Sort = "kodebrg ASC"

            Do
                LastString = CType(dvtPermintaan(i)("kodeBrg"), String)
                QtyPesan = 0
                Do
                    If i >= dvtPermintaan.Count Then
                        i -= 1
                        Exit Do
                    End If
                    ' Trimming both sides means codes that differ only in surrounding spaces are
                    ' added together, but they still have to end up next to each other after the
                    ' untrimmed sort.
                    If Trim(LastString) <> Trim(CType(dvtPermintaan(i)("kodeBrg"), String)) Then
                        i -= 1
                        Exit Do
                    End If
                    QtyPesan += CType(dvtPermintaan(i)("qtyPesan"), Double)
                    i = i + 1
                Loop While True

                ' After the inner loop steps back, i points at the last row of the run, so these
                ' descriptive columns are taken from that row.
                Dim newRow As DataRow = tblTemp.NewRow
                newRow("kodeBrg") = CType(dvtPermintaan(i)("kodeBrg"), String)
                newRow("NamaBrg") = CType(dvtPermintaan(i)("NamaBrg"), String)
                newRow("kdgudang") = CType(dvtPermintaan(i)("kdgudang"), String)
                newRow("kdlokasi") = CType(dvtPermintaan(i)("kdlokasi"), String)
                newRow("qtyPesan") = QtyPesan
                newRow("satuanBsr") = CType(dvtPermintaan(i)("satuanBsr"), String)
                newRow("faktor") = CType(dvtPermintaan(i)("faktor"), Double)
                newRow("diskon") = CType(dvtPermintaan(i)("diskon"), Double)
                newRow("pbf") = CType(dvtPermintaan(i)("pbf"), String)
                tblTemp.Rows.Add(newRow)
                i = i + 1
            Loop While i < dvtPermintaan.Count
        End If

        Return tblTemp
    End Function

    ''' <summary>
    ''' Same merge as SumByKodeBrg for PR lines, adding a keterangan column that is always set to an
    ''' empty string.
    ''' </summary>
    Private Function SumByKodeBrgBeli(ByVal tbl As DataTable) As DataTable
        Dim tblTemp As DataTable = createTmpTableBeli()

        If tbl.Rows.Count > 0 Then
            Dim i As Integer = 0
            Dim LastString As String = ""
            Dim QtyPesan As Double = 0
            Dim ketPR As String = ""

            Dim dvtPermintaan As DataView = tbl.DefaultView
            dvtPermintaan.Sort = "kodebrg ASC"

            Do
                LastString = CType(dvtPermintaan(i)("kodeBrg"), String)
                QtyPesan = 0
                Do
                    If i >= dvtPermintaan.Count Then
                        i -= 1
                        Exit Do
                    End If
                    If Trim(LastString) <> Trim(CType(dvtPermintaan(i)("kodeBrg"), String)) Then
                        i -= 1
                        Exit Do
                    End If
                    QtyPesan += CType(dvtPermintaan(i)("qtyPesan"), Double)
                    i = i + 1
                Loop While True

                Dim newRow As DataRow = tblTemp.NewRow
                newRow("kodeBrg") = CType(dvtPermintaan(i)("kodeBrg"), String)
                newRow("NamaBrg") = CType(dvtPermintaan(i)("NamaBrg"), String)
                newRow("kdgudang") = CType(dvtPermintaan(i)("kdgudang"), String)
                newRow("kdlokasi") = CType(dvtPermintaan(i)("kdlokasi"), String)
                newRow("qtyPesan") = QtyPesan
                newRow("satuanBsr") = CType(dvtPermintaan(i)("satuanBsr"), String)
                newRow("faktor") = CType(dvtPermintaan(i)("faktor"), Double)
                newRow("diskon") = CType(dvtPermintaan(i)("diskon"), Double)
                newRow("pbf") = CType(dvtPermintaan(i)("pbf"), String)
                newRow("keterangan") = ketPR
                tblTemp.Rows.Add(newRow)
                i = i + 1
            Loop While i < dvtPermintaan.Count
        End If

        Return tblTemp
    End Function

    ''' <summary>
    ''' Merges distribusi lines that share warehouse, location, request number and item, adding
    ''' qtyMinta and qtyKirim. Because nominta is part of the key, the same item requested under two
    ''' request numbers stays as two lines. Prices come from the last row of each run.
    ''' </summary>
    Private Function SumByKodeBrgDist(ByVal tbl As DataTable) As DataTable
        Dim tblTemp As DataTable = createTmpTableDist()

        If tbl.Rows.Count > 0 Then
            Dim i As Integer = 0
            Dim LastKodeGudang As String = ""
            Dim LastKodeLokasi As String = ""
            Dim LastNomntBrg As String = ""
            Dim KodeBarang As String = ""

            Dim TotalqtyKc As Double = 0
            Dim TotalqtyDistribusi As Double = 0

            Dim dvtDist As DataView = tbl.DefaultView
            ' The sort order matches the four keys compared below; without it, equal keys could be
            ' split into separate runs and produce duplicate lines.
            dvtDist.Sort = "kdGudang, kdLokasi, nominta, kodebrg"

            Do
                LastKodeGudang = CType(dvtDist(i)("kdGudang"), String)
                LastKodeLokasi = CType(dvtDist(i)("kdLokasi"), String)
                LastNomntBrg = CType(dvtDist(i)("nominta"), String)
                KodeBarang = CType(dvtDist(i)("kodeBrg"), String)

                TotalqtyKc = 0
                TotalqtyDistribusi = 0

                Do
                    If i >= dvtDist.Count Then
                        i -= 1
                        Exit Do
                    End If
                    If Trim(LastKodeGudang) <> Trim(CType(dvtDist(i)("kdGudang"), String)) Or Trim(LastKodeLokasi) <> Trim(CType(dvtDist(i)("kdLokasi"), String)) Or Trim(LastNomntBrg) <> Trim(CType(dvtDist(i)("nominta"), String)) Or Trim(KodeBarang) <> Trim(CType(dvtDist(i)("kodeBrg"), String)) Then
                        i -= 1
                        Exit Do
                    End If
                    TotalqtyKc += CType(dvtDist(i)("qtyMinta"), Double)
                    TotalqtyDistribusi += CType(dvtDist(i)("qtyKirim"), Double)
                    i = i + 1
                Loop While True

                Dim newRow As DataRow = tblTemp.NewRow
                newRow("kdGudang") = CType(dvtDist(i)("kdGudang"), String)
                newRow("kdLokasi") = CType(dvtDist(i)("kdLokasi"), String)
                newRow("kodeBrg") = CType(dvtDist(i)("kodeBrg"), String)
                newRow("qtyMinta") = TotalqtyKc
                newRow("qtyKirim") = TotalqtyDistribusi
                newRow("satuanKc") = CType(dvtDist(i)("satuanKc"), String)
                newRow("faktor") = 1
                newRow("harga") = CType(dvtDist(i)("harga"), Double)
                newRow("hargadsr") = CType(dvtDist(i)("hargadsr"), Double)
                newRow("hargastock") = CType(dvtDist(i)("hargastock"), Double)
                newRow("nominta") = CType(dvtDist(i)("nominta"), String)
                tblTemp.Rows.Add(newRow)
                i = i + 1
            Loop While i < dvtDist.Count
        End If

        Return tblTemp
    End Function

    ''' <summary>
    ''' Merges pemakaian lines on gudang, lokasi, pemakai, request number and item, adding qtyminta
    ''' and qtypakai. Unit, factor and price come from the last row of each run.
    ''' </summary>
    Private Function SumByKodeBrgPakai(ByVal tbl As DataTable) As DataTable
        Dim tblTemp As DataTable = createTmpTablePakai()

        If tbl.Rows.Count > 0 Then
            Dim i As Integer = 0
            Dim LastKodeBarang As String = ""
            Dim LastKodeGudangPakai As String = ""
            Dim LastKodeLokasiPakai As String = ""
            Dim LastKodePemakai As String = ""
            Dim LastNomntBrg As String = ""

            Dim TotalqtyKc As Double = 0
            Dim TotalqtyPakai As Double = 0

            Dim dvtPakai As DataView = tbl.DefaultView
            dvtPakai.Sort = "kdGudang, kdLokasi, kdpemakai, nominta, kdbarang"

            Do
                LastKodeGudangPakai = CType(dvtPakai(i)("kdgudang"), String)
                LastKodeLokasiPakai = CType(dvtPakai(i)("kdlokasi"), String)
                LastKodePemakai = CType(dvtPakai(i)("kdpemakai"), String)
                LastNomntBrg = CType(dvtPakai(i)("nominta"), String)
                LastKodeBarang = CType(dvtPakai(i)("kdbarang"), String)

                TotalqtyKc = 0
                TotalqtyPakai = 0

                Do
                    If i >= dvtPakai.Count Then
                        i -= 1
                        Exit Do
                    End If
                    If Trim(LastKodeGudangPakai) <> Trim(CType(dvtPakai(i)("kdgudang"), String)) Or Trim(LastKodeLokasiPakai) <> Trim(CType(dvtPakai(i)("kdlokasi"), String)) Or Trim(LastKodePemakai) <> Trim(CType(dvtPakai(i)("kdpemakai"), String)) Or Trim(LastNomntBrg) <> Trim(CType(dvtPakai(i)("nominta"), String)) Or Trim(LastKodeBarang) <> Trim(CType(dvtPakai(i)("kdbarang"), String)) Then
                        i -= 1
                        Exit Do
                    End If
                    TotalqtyKc += CType(dvtPakai(i)("qtyminta"), Double)
                    TotalqtyPakai += CType(dvtPakai(i)("qtypakai"), Double)
                    i = i + 1
                Loop While True

                Dim newRow As DataRow = tblTemp.NewRow
                newRow("kdgudang") = CType(dvtPakai(i)("kdgudang"), String)
                newRow("kdlokasi") = CType(dvtPakai(i)("kdlokasi"), String)
                newRow("kdpemakai") = CType(dvtPakai(i)("kdpemakai"), String)
                newRow("kdbarang") = CType(dvtPakai(i)("kdbarang"), String)
                newRow("qtypakai") = TotalqtyPakai
                newRow("satuan") = CType(dvtPakai(i)("satuan"), String)
                newRow("faktor") = CType(dvtPakai(i)("faktor"), String)
                newRow("nominta") = CType(dvtPakai(i)("nominta"), String)
                newRow("qtyminta") = TotalqtyKc
                newRow("harga") = CType(dvtPakai(i)("harga"), Double)
                tblTemp.Rows.Add(newRow)
                i = i + 1
            Loop While i < dvtPakai.Count
        End If

        Return tblTemp
    End Function

    ''' <summary>
    ''' Column layout shared by the PO order lines, both before and after SumByKodeBrg. Column names
    ''' must match the strings used when rows are filled and read.
    ''' </summary>
    Private Function createTmpTable() As DataTable
        Dim dtb As New DataTable

        With dtb
            .Columns.Add("nominta", Type.GetType("System.String"))
            .Columns.Add("kdGudang", Type.GetType("System.String"))
            .Columns.Add("kdLokasi", Type.GetType("System.String"))
            .Columns.Add("kodeBrg", Type.GetType("System.String"))
            .Columns.Add("NamaBrg", Type.GetType("System.String"))
            .Columns.Add("qtyPesan", Type.GetType("System.Double"))
            .Columns.Add("satuanBsr", Type.GetType("System.String"))
            .Columns.Add("faktor", Type.GetType("System.Double"))
            .Columns.Add("diskon", Type.GetType("System.Double"))
            .Columns.Add("pbf", Type.GetType("System.String"))
        End With

        Return dtb
    End Function

    ''' <summary>
    ''' Column layout for pemakaian lines. harga is filled only during grouping in ProsesDataGrid,
    ''' and SumByKodeBrgPakai reads it back.
    ''' </summary>
    Private Function createTmpTablePakai() As DataTable
        Dim dtb As New DataTable

        With dtb
            .Columns.Add("kdgudang", Type.GetType("System.String"))
            .Columns.Add("kdlokasi", Type.GetType("System.String"))
            .Columns.Add("kdpemakai", Type.GetType("System.String"))
            .Columns.Add("kdbarang", Type.GetType("System.String"))
            .Columns.Add("qtypakai", Type.GetType("System.Double"))
            .Columns.Add("satuan", Type.GetType("System.String"))
            .Columns.Add("faktor", Type.GetType("System.Double"))
            .Columns.Add("harga", Type.GetType("System.Double"))
            .Columns.Add("nominta", Type.GetType("System.String"))
            .Columns.Add("qtyminta", Type.GetType("System.Double"))
        End With

        Return dtb
    End Function

    ''' <summary>
    ''' Column layout for distribusi lines, with the three price columns filled during grouping in
    ''' ProsesDataGrid and copied by SumByKodeBrgDist.
    ''' </summary>
    Private Function createTmpTableDist() As DataTable
        Dim dtb As New DataTable

        With dtb
            .Columns.Add("kdGudang", Type.GetType("System.String"))
            .Columns.Add("kdLokasi", Type.GetType("System.String"))
            .Columns.Add("kodeBrg", Type.GetType("System.String"))
            .Columns.Add("qtyMinta", Type.GetType("System.Double"))
            .Columns.Add("qtyKirim", Type.GetType("System.Double"))
            .Columns.Add("satuanKc", Type.GetType("System.String"))
            .Columns.Add("faktor", Type.GetType("System.Double"))
            .Columns.Add("diskon", Type.GetType("System.Double"))
            .Columns.Add("harga", Type.GetType("System.Double"))
            .Columns.Add("hargadsr", Type.GetType("System.Double"))
            .Columns.Add("hargastock", Type.GetType("System.Double"))
            .Columns.Add("nominta", Type.GetType("System.String"))
        End With

        Return dtb
    End Function

    ''' <summary>
    ''' Same layout as createTmpTable plus keterangan, used for PR lines and by SumByKodeBrgBeli.
    ''' </summary>
    Private Function createTmpTableBeli() As DataTable
        Dim dtb As New DataTable

        With dtb
            .Columns.Add("nominta", Type.GetType("System.String"))
            .Columns.Add("kdGudang", Type.GetType("System.String"))
            .Columns.Add("kdLokasi", Type.GetType("System.String"))
            .Columns.Add("kodeBrg", Type.GetType("System.String"))
            .Columns.Add("NamaBrg", Type.GetType("System.String"))
            .Columns.Add("qtyPesan", Type.GetType("System.Double"))
            .Columns.Add("satuanBsr", Type.GetType("System.String"))
            .Columns.Add("faktor", Type.GetType("System.Double"))
            .Columns.Add("diskon", Type.GetType("System.Double"))
            .Columns.Add("pbf", Type.GetType("System.String"))
            .Columns.Add("keterangan", Type.GetType("System.String"))
        End With

        Return dtb
    End Function

    ''' <summary>
    ''' Holds request number and counter pairs as text; counter carries GUID text that is parsed
    ''' into a SqlGuid when UpdateBatal or UpdateProses is called.
    ''' </summary>
    Private Function createTmpTablePermintaan() As DataTable
        Dim dtb As New DataTable

        With dtb
            .Columns.Add("nominta", Type.GetType("System.String"))
            .Columns.Add("counter", Type.GetType("System.String"))
        End With

        Return dtb
    End Function

#Region "Toolbar"
    ''' <summary>
    ''' Hides eight standard toolbar buttons; called once on the first load, after the toolbar's
    ''' user group and menu id are set.
    ''' </summary>
    Private Sub setToolbarVisibleButton()
        With CSSToolbar
            .VisibleButton(CSSToolbarItem.tidVoid) = False
            .VisibleButton(CSSToolbarItem.tidDelete) = False
            .VisibleButton(CSSToolbarItem.tidNext) = False
            .VisibleButton(CSSToolbarItem.tidPrevious) = False
            .VisibleButton(CSSToolbarItem.tidApprove) = False
            .VisibleButton(CSSToolbarItem.tidPrint) = False
            .VisibleButton(CSSToolbarItem.tidSave) = False
            .VisibleButton(CSSToolbarItem.tidNew) = False

        End With
    End Sub

    ''' <summary>
    ''' The tidNew button resets the page to grid view and reloads the rows, the same steps
    ''' btnDone_Click performs apart from showing the toolbar and grid.
    ''' </summary>
    Private Sub mdlToolbar_commandBarClick(ByVal sender As Object, ByVal e As CSSToolbarItem) Handles CSSToolbar.CSSToolbarItemClick
        Select Case e
            Case CSSToolbarItem.tidNew
                ShowPanel(pnlGrid, True)
                ShowPanel(pnlMessage, False)
                UpdateViewGrid()
                Me.DataBind()
        End Select
    End Sub

#End Region

    ''' <summary>
    ''' Keeps the last sort column and direction in Session and toggles the direction when the same
    ''' column is clicked again. Clicking a column gives "asc", clicking it again gives "desc", and
    ''' clicking a different column starts over at "asc".
    ''' </summary>
    Private Sub gridPermintaan_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridPermintaan.SortCommand
        Dim sortExpression As String = CType(Session("SortExp"), String)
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
        BindDataGrid(sortExpression & " " & sortDirection)
    End Sub
    ''' <summary>
    ''' Rebinds from the view stored by UpdateViewGrid without querying again, so it needs
    ''' UpdateViewGrid to have run earlier in the session. The sort is set on that same view object,
    ''' and the next UpdateViewGrid replaces it with an unsorted one.
    ''' </summary>
    Private Sub BindDataGrid(ByVal sortExpression As String)
        Dim dv As DataView = CType(Session("DictatedDV"), DataView)

        If sortExpression.Length > 0 Then
            dv.Sort = sortExpression
            Session("DictatedDV") = dv
        End If

        gridPermintaan.DataSource = dv
        gridPermintaan.DataBind()
    End Sub

    ''' <summary>
    ''' Unlike btnDone_Click, this leaves the toolbar and grid Visible properties alone and does not
    ''' call Me.DataBind; it only switches the panels and reloads the rows.
    ''' </summary>
    Private Sub lbtnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbtnRefresh.Click
        ShowPanel(pnlGrid, True)
        ShowPanel(pnlMessage, False)

        UpdateViewGrid()
    End Sub
End Class
End Namespace
