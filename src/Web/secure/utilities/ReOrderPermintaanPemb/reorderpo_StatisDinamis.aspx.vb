' An ASP.NET page that computes reorder suggestions for the locations of a chosen warehouse and
' shows them as grids, split into static (srop = 0) and dynamic (srop = 1) sections. Page_Load
' checks access, fills the dropdowns on first load, and on every postback rebuilds the sections
' through _buildList. _buildList reads the reorder result from the Session-backed DataSource, and
' queries it again only after DataSource has been set to Nothing. The warehouse, group, calculate,
' reset and done handlers all set DataSource to Nothing. btnGeneratedPO_Click turns checked rows
' into one purchase request per warehouse-location pair, with quantities summed per item by
' SumByKodeBrg. btnCetak_Click copies the checked rows' figures into a temporary table and opens a
' report on it.
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Drawing
Imports System.Web
Imports System.Web.Mail
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports DRAVANIX.BussinessRules

Imports DRAVANIX.Common


Namespace Web.secure.utilities.ReOrderPermintaanPemb
Public Class reorderpo_StatisDinamis
    Inherits PageBase

    ''' <summary>
    ''' Page_Load passes this id to the page's default member from PageBase and throws an
    ''' access-denied exception when the result is False.
    ''' </summary>
    Private MODULE_ID As String = "82101"

#Region " Property "
    ''' <summary>
    ''' Caches the reorder result in Session under a key used only by this page, so it survives
    ''' postbacks. Setting Nothing removes the key, which makes the next _buildList run the query
    ''' again. The getter returns Nothing when the key is missing or the stored value cannot be
    ''' cast.
    ''' </summary>
    Public Property DataSource() As DataTable
        Get
            Try
                Return CType(Session("Session:reorderpo_StatisDinamis:DataSource"), DataTable)
            Catch
                Return Nothing
            End Try
        End Get
        Set(ByVal value As DataTable)
            If value Is Nothing Then
                Session.Remove("Session:reorderpo_StatisDinamis:DataSource")
            Else
                Session("Session:reorderpo_StatisDinamis:DataSource") = value
            End If
        End Set
    End Property
#End Region

#Region " Page Event Handlers "
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim _PRContent As New System.Text.StringBuilder
        ' Defines the client function openpo(id), which opens the purchase request page for that
        ' id in a new window. The result links written by btnGeneratedPO_Click call it.
        _PRContent.Append("<script language=JavaScript> function openpo(querystring){" & System.Environment.NewLine)
        _PRContent.Append("var url = '" & PageBase.UrlBase & "/secure/transaksi/farmasi/pembelian/purchaseRequest/pr.aspx?id='+querystring;" & System.Environment.NewLine)
        _PRContent.Append("var hwnd = window.open(url, '_blank', 'status=yes,toolbar=no,menubar=no,location=no,resizable=yes,scrollbars=yes');}</")
        _PRContent.Append("script>")
        ' The key check keeps the block from being registered twice in one request.
        If Not Page.IsClientScriptBlockRegistered("openpo") Then Page.RegisterClientScriptBlock("openpo", _PRContent.ToString)

        ' The access check runs before any data is loaded, so a denied user gets no dropdown or
        ' grid content.
        If Not Me(MODULE_ID) Then
            Throw New Exception("ACCESS DENIED<br/>You might not have permission to view this directory or page.<br/>If you believe you should be able to view this directory or page, please contact your System Administrator.")
        End If

        ' On first load both action buttons stay disabled until a calculation has run. The
        ' location list is filled only after the warehouse default is selected, because it is
        ' loaded for that warehouse.
        If (Not IsPostBack) Then
            btnGeneratedPO.Enabled = False
            btnCetak.Enabled = False
            CommonFunction.SetDropDownLisToGudang(ddlGudang, False)
            CommonFunction.SetDropDownLisToStdData(ddlGroup, "GROUP", True)

            CommonFunction.SelectListItem(ddlGudang, Methods.GetSettingParameter("gdropdns", HisConfiguration.AppId))
            CommonFunction.SetDropDownLisToLokasi(ddlLokasi, ddlGudang.SelectedItem.Value.Trim, True)
            CommonFunction.SelectListItem(ddlLokasi, Methods.GetSettingParameter("lkropdns", HisConfiguration.AppId))
            lblTgl.Text = Date.Now.ToString("dd-MM-yyyy")
            ' Clears any result left in Session from an earlier visit, so the first calculation
            ' queries fresh data.
            DataSource = Nothing
            CommonFunction.ShowPanel(pnlGrid, True)
            CommonFunction.ShowPanel(pnlMesage, False)
        Else
            ' Sections added at run time are not kept by the page between requests, so each
            ' postback rebuilds them here. The click handlers that run later in the same postback
            ' then find the grids with the checkboxes and text the user entered.
            _buildList()
        End If
    End Sub

    ''' <summary>
    ''' Builds the sections for each location row returned for the selected warehouse and location.
    ''' ddlprosesROP decides which sections appear: "Statis" adds only the static section (srop =
    ''' 0), "Dinamis" only the dynamic one (srop = 1), and "Semua" adds both. For example, two
    ''' location rows with "Semua" give four controls in this order: sectionStatis0,
    ''' sectionDinamis0, sectionStatis1, sectionDinamis1.
    ''' </summary>
    Private Sub _buildList()
        ' Without a selected warehouse nothing is built and the existing sections are left as they
        ' are.
        If ddlGudang.SelectedItem Is Nothing Then Return
        Dim _instance As New DRAVANIX.BussinessRules.Lokasi
        Dim _kd_gudang As String = Trim(ddlGudang.SelectedItem.Value)
        Dim _kd_lokasi As String = ddlLokasi.SelectedItem.Value.Trim
        _instance.KdGudang = _kd_gudang
        _instance.KdLokasi = _kd_lokasi
        Dim _dtLokasi As DataTable = _instance.SelectByKdGudangKdLokasi

        ' The query runs only when the cache is empty. A changed filter text or ROP mode is
        ' therefore applied only after the cache is cleared, for example by
        ' btnHitungReorder_Click.
        If DataSource Is Nothing Then
            Dim _itemObj As New DRAVANIX.BussinessRules.Pemakaian
            _itemObj.KdGudang = Trim(_kd_gudang)
            _itemObj.KdLokasi = _kd_lokasi.Trim
            _itemObj.kdgroup = Trim(ddlGroup.SelectedItem.Value)
            _itemObj.Filter = Trim(txtfilter.Text)
            ' An empty group value or "none" means all groups; any other value queries that group
            ' only.
            If ddlGroup.SelectedItem.Value.Trim.Length = 0 Or ddlGroup.SelectedValue.Trim = "none" Then
                DataSource = _itemObj.GetReorderPurchaseRequest(ddlprosesROP.SelectedValue.Trim)
            Else
                DataSource = _itemObj.GetReorderPurchaseRequestByGroup(ddlprosesROP.SelectedValue.Trim)
            End If
            _itemObj.Dispose()
            _itemObj = Nothing
        End If
        Dim tblHasil As DataTable = DataSource
        Dim j As Integer = _dtLokasi.Rows.Count

        ' Removes the sections of the previous build, so rebuilding does not add duplicate
        ' sections.
        List.Controls.Clear()

        If j > 0 Then
            For i As Integer = 0 To j - 1
                If ddlprosesROP.SelectedValue.Trim = "Statis" Or ddlprosesROP.SelectedValue.Trim = "Semua" Then
                    Dim srop As Integer = 0
                    Dim _list As New reorderpo2_List
                    ' The instance created with New is replaced by the control loaded from the
                    ' .ascx file, which is the one that has the labels and the grid.
                    _list = LoadControl("~/Web/reorderpo2_List.ascx")
                    List.Controls.Add(_list)
                    Dim dr As DataRow = _dtLokasi.Rows(i)
                    ' Keeps the result rows of this location with srop 0, sorted by item name. The
                    ' location code is inserted between quotes into the filter expression.
                    Dim dv As New DataView(tblHasil, "KDLokasi='" & _
                                            CStr(dr("KDLokasi")) & "' And srop=" & srop & "", "nmbarang", DataViewRowState.CurrentRows)
                    ' The ID depends only on the loop index, so a rebuilt section gets the same ID
                    ' on each postback and its posted values map back to it.
                    _list.ID = "sectionStatis" & i
                    Dim _labelKodeLokasi As Label = CType(_list.FindControl("SectionHeaderCaption_KodeLokasi"), Label)
                    Dim _labelNamaLokasi As Label = CType(_list.FindControl("SectionHeaderCaption_NamaLokasi"), Label)
                    Dim _grid As DataGrid = CType(_list.FindControl("gridReorderPO"), DataGrid)
                    _labelKodeLokasi.Text = CType(dr("kdLokasi"), String).Trim
                    _labelNamaLokasi.Text = CType(dr("nmLokasi"), String).Trim & " - STATIS"
                    ' The handler is attached before DataBind, so it runs for every row that the
                    ' binding creates.
                    AddHandler _grid.ItemCreated, AddressOf gridReorderPO_ItemCreated
                    _grid.DataSource = dv
                    _grid.DataBind()
                    ' Each pass of the loop overwrites this key, so after the loop it holds the
                    ' static view of the last location.
                    Session("DictatedDVStatis") = dv
                    Dim _labelFooterSectionCaption As Label = CType(_list.FindControl("SectionFooterCaption"), Label)
                    _labelFooterSectionCaption.Text = "Jumlah item barang: " & dv.Count & " item"
                End If

                ' Builds the dynamic section with the same steps as the static one, but uses the
                ' ProsesROP_List control and srop = 1.
                If ddlprosesROP.SelectedValue.Trim = "Dinamis" Or ddlprosesROP.SelectedValue.Trim = "Semua" Then
                    Dim srop As Integer = 1
                    Dim _list2 As New ProsesROP_List
                    _list2 = LoadControl("~/Web/ProsesROP_List.ascx")
                    List.Controls.Add(_list2)
                    Dim dr As DataRow = _dtLokasi.Rows(i)
                    Dim dv2 As New DataView(tblHasil, "KDLokasi='" & CStr(dr("KDLokasi")) & _
                                            "' And srop=" & srop & "", "nmbarang", DataViewRowState.CurrentRows)
                    _list2.ID = "sectionDinamis" & i
                    Dim _labelKodeLokasi2 As Label = CType(_list2.FindControl("SectionHeaderCaption_KodeLokasi"), Label)
                    Dim _labelNamaLokasi2 As Label = CType(_list2.FindControl("SectionHeaderCaption_NamaLokasi"), Label)
                    Dim _grid2 As DataGrid = CType(_list2.FindControl("gridReorderPO"), DataGrid)
                    _labelKodeLokasi2.Text = CType(dr("kdLokasi"), String).Trim
                    _labelNamaLokasi2.Text = CType(dr("nmLokasi"), String).Trim & " - DINAMIS"
                    AddHandler _grid2.ItemCreated, AddressOf gridReorderPO_ItemCreated
                    _grid2.DataSource = dv2
                    _grid2.DataBind()
                    Session("DictatedDVDinamis") = dv2
                    Dim _labelFooterSectionCaption2 As Label = CType(_list2.FindControl("SectionFooterCaption"), Label)
                    _labelFooterSectionCaption2.Text = "Jumlah item barang: " & dv2.Count & " item"
                End If
            Next
        End If
        ' Disposes the location object only after the loop, because _dtLokasi is read until the
        ' last section is built.
        _instance.Dispose()
        _instance = Nothing
    End Sub

    ''' <summary>
    ''' Adds client-side click handlers to each data row: the order checkbox colours its row, and
    ''' the supplier box either opens the supplier picker or, for tender items, shows an alert.
    ''' </summary>
    Private Sub gridReorderPO_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            Dim _checkbox As CheckBox = CType(e.Item.FindControl("_chkPesan"), CheckBox)
            Dim textBoxPBF As TextBox = CType(e.Item.FindControl("txtPBF"), TextBox)


            Dim drv As DataRowView = CType(e.Item.DataItem, DataRowView)
            ' DataItem is Nothing when a row is created without data binding; such rows get no
            ' handlers.
            If drv Is Nothing Then Exit Sub
            Dim tender As String = CType(drv.Row("tender"), String).Trim
            Dim sKodeBrg As String = CType(drv.Row("kdBarang"), String).Trim

            ' Replaces single and double quotes in the tender text with spaces. For example, a'b
            ' becomes "a b". The value is then compared with the "fldtender" setting.
            tender = Replace(tender, "'", " ") '--> penambahan ini karena kalau tender sayaran kan ada tanda petik
            tender = Replace(tender, Chr(34), " ") '--> penambahan ini karena kalau tender sayaran kan ada tanda petik

            _checkbox.Attributes.Add("OnClick", "javascript:colorRow(this);")
            ' The same "fldtender" setting decides in btnGeneratedPO_Click whether the tender
            ' discount is used.
            If tender = DRAVANIX.Common.Methods.GetSettingParameter("fldtender", DRAVANIX.Common.HisConfiguration.AppId) Then
                textBoxPBF.Attributes.Add("OnClick", "javascript:alert('Barang ini merupakan barang tender');")
            Else
                textBoxPBF.Attributes.Add("OnClick", "javascript:_sdSupplierropo(this)")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Page_Load has already rebuilt the sections for this postback; this handler removes them and
    ''' clears the cache. It then disables the buttons until a new calculation and reloads the
    ''' locations of the newly selected warehouse.
    ''' </summary>
    Private Sub ddlGudang_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlGudang.SelectedIndexChanged
        List.Controls.Clear()
        DataSource = Nothing
        btnGeneratedPO.Enabled = False
        btnCetak.Enabled = False

        CommonFunction.SetDropDownLisToLokasi(ddlLokasi, ddlGudang.SelectedItem.Value.Trim, True)

    End Sub

    Private Sub ddlLokasi_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlLokasi.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Same reset as for a warehouse change, except that the location list is kept.
    ''' </summary>
    Private Sub ddlGroup_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlGroup.SelectedIndexChanged
        List.Controls.Clear()
        DataSource = Nothing
        btnGeneratedPO.Enabled = False
        btnCetak.Enabled = False

    End Sub

    ''' <summary>
    ''' Clears the sections and the cached result that Page_Load just rebuilt, so that _buildList
    ''' below runs the query again with the current filters.
    ''' </summary>
    Private Sub btnHitungReorder_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnHitungReorder.Click
        If Not List.Controls Is Nothing Then
            List.Controls.Clear()
            DataSource = Nothing
        End If

        ' Both values are checked; if either is empty, no calculation runs and the buttons keep
        ' their current state.
        If ddlGudang.SelectedItem.Value.Trim.Length = 0 Or _
            ddlLokasi.SelectedItem.Value.Trim.Length = 0 Then
            CommonFunction.MsgBox(Me, "Gudang atau Lokasi harus dipilih terlebih dahulu.")
            Exit Sub
        End If

        _buildList()
        btnGeneratedPO.Enabled = True
        btnCetak.Enabled = True
        List.Visible = True
    End Sub

    ''' <summary>
    ''' Runs in two passes. The first walks every section in List and copies each checked row into
    ''' tblHeader, including a discount. The second sorts those rows by warehouse and location, cuts
    ''' them into runs of equal pairs, sums each run per item, and inserts one purchase request per
    ''' run. Each run adds either a success line or an error line to the message.
    ''' </summary>
    Private Sub btnGeneratedPO_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGeneratedPO.Click
        Dim headerCounter As Integer = 0
        Dim rowCounter As Integer = 0
        Dim tblHeader As DataTable = createTmpTable()
        Dim sbInfo As New System.Text.StringBuilder
        Dim dgItem As DataGridItem = Nothing

        ' Each child of List is a section control added by _buildList, and each contains one
        ' "gridReorderPO" grid.
        While headerCounter < List.Controls.Count
            Dim grid As DataGrid = CType(List.Controls(headerCounter).FindControl("gridReorderPO"), DataGrid)
            For Each dgItem In grid.Items
                Dim _checkbox As CheckBox = CType(dgItem.FindControl("_chkPesan"), CheckBox)
                Dim _lblKdGudang As Label = CType(dgItem.FindControl("_lblKdGudang"), Label)
                Dim _lblKdLokasi As Label = CType(dgItem.FindControl("_lblKdLokasi"), Label)
                Dim _lblKdBarang As Label = CType(dgItem.FindControl("_lblKdBarang"), Label)
                Dim _txtQtyPesan As TextBox = CType(dgItem.FindControl("txtQtyPesan"), TextBox)

                Dim _lblSatBsr As Label = CType(dgItem.FindControl("_lblSatuanBsr"), Label)
                Dim _lblfaktorsat As Label = CType(dgItem.FindControl("_lblFaktor"), Label)
                Dim _txtPBF As TextBox = CType(dgItem.FindControl("txtPBF"), TextBox)
                If _checkbox.Checked Then
                    rowCounter += 1

                    Dim drh As DataRow = tblHeader.NewRow()
                    drh("kdgudang") = Trim(_lblKdGudang.Text)
                    drh("kdlokasi") = Trim(_lblKdLokasi.Text)
                    drh("kodeBrg") = Trim(_lblKdBarang.Text)
                    ' The order quantity comes from the user's text; text that is not a number
                    ' makes CDbl throw.
                    drh("qtyPesan") = CDbl(Trim(_txtQtyPesan.Text))
                    drh("satuanBsr") = Trim(_lblSatBsr.Text)
                    drh("faktor") = CDbl(Trim(_lblfaktorsat.Text))
                    ' Stores only the supplier code found between brackets in the supplier text
                    ' box, for example "S01" from "Supplier [S01]".
                    drh("pbf") = GetSupplierID(_txtPBF.Text)
                    drh("keterangan") = String.Empty
                    Dim _InvItem As New inventoryItem
                    _InvItem.KdBarang = _lblKdBarang.Text.Trim
                    ' The discount is picked in this order: the tender discount for tender items,
                    ' then the supplier-specific discount, then the item's default discount. When
                    ' the item record is not found, diskon is 0.
                    If _InvItem.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                        If Trim(_InvItem.tender.Value) = Methods.GetSettingParameter("fldtender", HisConfiguration.AppId) Then
                            drh("diskon") = _InvItem.discTender.Value
                        Else
                            Dim t As New DRAVANIX.BussinessRules.diskonSupplier

                            ' The supplier-specific discount is looked up by the same bracketed
                            ' code that was stored in "pbf".
                            t.KdSupplier = GetSupplierID(_txtPBF.Text.Trim)
                            t.KdBarang = _lblKdBarang.Text.Trim

                            If t.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                                drh("diskon") = t.Diskon.Value
                            Else
                                drh("diskon") = _InvItem.Discount.Value
                            End If
                        End If
                    Else
                        drh("diskon") = 0
                    End If
                    tblHeader.Rows.Add(drh)
                End If
            Next
            dgItem = Nothing
            headerCounter = headerCounter + 1
        End While
        ' When no row is checked, nothing is inserted and the grid panel stays visible without a
        ' message.
        If tblHeader.Rows.Count > 0 Then
            Dim headerIdx As Integer = 0
            Dim pbf As String = String.Empty
            Dim hdrKodeGudang As String = String.Empty
            Dim hdrKodeLokasi As String = String.Empty
            Dim tbl As DataTable

            Dim dv As DataView = tblHeader.DefaultView
            ' The sort puts all rows of one warehouse-location pair next to each other, which the
            ' run-splitting loop below needs.
            dv.Sort = "kdgudang, kdlokasi"
            ' Splits the sorted rows into runs. For example, with sorted pairs (G1,L1), (G1,L1),
            ' (G1,L2), the first run takes rows 0 and 1; at row 2 the pair changes, so the index
            ' steps back to 1 and the outer increment moves it to 2. The second run takes row 2,
            ' reaches the end, steps back to 2, and the increment makes 3, which ends the loop.
            While headerIdx < dv.Count
                hdrKodeGudang = dv(headerIdx).Item("kdgudang")
                hdrKodeLokasi = dv(headerIdx).Item("kdlokasi")
                tbl = createTmpTable()
                While True
                    If headerIdx < dv.Count Then
                        If Not (hdrKodeGudang = CStr(dv(headerIdx).Item("kdgudang")) And hdrKodeLokasi = CStr(dv(headerIdx).Item("kdlokasi"))) Then
                            ' Steps back one row so that the increment at the end of the outer
                            ' loop lands on the first row of the next run.
                            headerIdx -= 1
                            Exit While
                        End If
                    Else
                        headerIdx -= 1
                        Exit While
                    End If

                    Dim drh As DataRow = tbl.NewRow()
                    drh("kdgudang") = CStr(dv(headerIdx).Item("kdgudang"))
                    drh("kdlokasi") = CStr(dv(headerIdx).Item("kdlokasi"))
                    drh("kodeBrg") = CStr(dv(headerIdx).Item("kodeBrg"))
                    drh("qtyPesan") = CDbl(dv(headerIdx).Item("qtyPesan"))
                    drh("satuanBsr") = CStr(dv(headerIdx).Item("satuanBsr"))
                    drh("faktor") = CDbl(dv(headerIdx).Item("faktor"))
                    drh("pbf") = CStr(dv(headerIdx).Item("pbf"))
                    drh("diskon") = CDbl(dv(headerIdx).Item("diskon"))
                    drh("keterangan") = String.Empty
                    tbl.Rows.Add(drh)
                    headerIdx += 1
                End While
                If tbl.Rows.Count > 0 Then
                    ' Merges rows of the same item so each item appears once in the request, with
                    ' the summed quantity.
                    Dim tblHasil As DataTable = SumByKodeBrg(tbl)

                    Dim pr As New BussinessRules.reorderPO
                    ' Inserts the request with the date shown in lblTgl, the current time and the
                    ' logged-on user. On failure the exception text is added to the message; on
                    ' success a link that calls openpo with the new number is added.
                    If Not pr.InsertPermintaan(tblHasil, CommonFunction.CDate(lblTgl.Text, "dd-MM-yyyy"), Format(Date.Now, "HH:mm"), Me.LoggedOnUserID) Then
                        sbInfo.AppendFormat("Update statement failed<br />")
                        sbInfo.Append("<br />")
                        sbInfo.Append("Exception reported by the function: <br />" & pr.Exception.ToString & "<br /><br />")
                    Else
                        sbInfo.AppendFormat("<img src='/qislib/images/BD21298_.gif' />&nbsp; Proses Reorder Permintaan Selesai. Kode Gudang - Kode Lokasi : <b>{0}</b> No. Permintaan Baru : <a href=JavaScript:openpo('{1}')><B>{1}</B></a><br />", hdrKodeGudang & " - " & hdrKodeLokasi, pr.NewPONumber)
                    End If
                    pr.Dispose()
                    pr = Nothing
                End If
                headerIdx += 1
            End While

            ' Shows one line per warehouse-location run and replaces the grid panel with the
            ' message panel.
            lblMessage.Text = sbInfo.ToString
            CommonFunction.ShowPanel(pnlGrid, False)
            CommonFunction.ShowPanel(pnlMesage, True)
        End If
    End Sub

    ''' <summary>
    ''' Removes the sections and the cached result. The action buttons are left in their current
    ''' state.
    ''' </summary>
    Private Sub btnReset_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnReset.Click
        If Not List.Controls Is Nothing Then
            List.Controls.Clear()
            DataSource = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Returns one row per item code, with the quantities of that item added together. The other
    ''' columns are taken from the last row of the item's run in the sorted view. For example, rows
    ''' B01 qty 5, B01 qty 3 and B02 qty 2 give B01 qty 8 and B02 qty 2. When called from
    ''' btnGeneratedPO_Click, all input rows share one warehouse and location.
    ''' </summary>
    Private Function SumByKodeBrg(ByVal tbl As DataTable) As DataTable
        Dim tblHasil As DataTable = createTmpTable()

        If tbl.Rows.Count > 0 Then
            Dim idx As Integer = 0
            Dim kdbrg As String
            Dim jmlPesan As Double = 0

            Dim dv As DataView = tbl.DefaultView
            dv.Sort = "kodebrg ASC"
            While idx < dv.Count
                kdbrg = dv(idx).Item("kodeBrg")

                jmlPesan = 0
                While True
                    If idx < dv.Count Then
                        If kdbrg <> CStr(dv(idx).Item("kodeBrg")) Then
                            ' Steps back to the last row of the run; the columns below are read
                            ' from that row, and the increment at the end of the loop moves to the
                            ' next item.
                            idx -= 1
                            Exit While
                        End If
                    Else
                        idx -= 1
                        Exit While
                    End If
                    jmlPesan += CDbl(dv(idx).Item("qtyPesan"))
                    idx += 1
                End While
                Dim drH As DataRow = tblHasil.NewRow()
                drH("kdgudang") = CStr(dv(idx).Item("kdgudang"))
                drH("kdlokasi") = CStr(dv(idx).Item("kdlokasi"))
                drH("kodeBrg") = CStr(dv(idx).Item("kodeBrg"))
                drH("qtyPesan") = jmlPesan
                drH("satuanBsr") = CStr(dv(idx).Item("satuanBsr"))
                drH("faktor") = CDbl(dv(idx).Item("faktor"))
                drH("pbf") = CStr(dv(idx).Item("pbf"))
                drH("diskon") = CDbl(dv(idx).Item("diskon"))
                drH("keterangan") = CStr(dv(idx).Item("keterangan"))
                tblHasil.Rows.Add(drH)
                idx += 1
            End While
        End If

        Return tblHasil
    End Function

    ''' <summary>
    ''' Schema shared by the collected rows, the per-run tables and the summed table. The column
    ''' names must match the names written and read in btnGeneratedPO_Click and SumByKodeBrg.
    ''' </summary>
    Private Function createTmpTable() As DataTable
        Dim tblHeader As New DataTable
        With tblHeader
            .Columns.Add("kdgudang", Type.GetType("System.String"))
            .Columns.Add("kdlokasi", Type.GetType("System.String"))
            .Columns.Add("kodeBrg", Type.GetType("System.String"))
            .Columns.Add("qtyPesan", Type.GetType("System.Double"))
            .Columns.Add("satuanBsr", Type.GetType("System.String"))
            .Columns.Add("faktor", Type.GetType("System.Double"))
            .Columns.Add("pbf", Type.GetType("System.String"))
            .Columns.Add("diskon", Type.GetType("System.Double"))
            .Columns.Add("keterangan", Type.GetType("System.String"))
        End With
        Return tblHeader
    End Function

    ''' <summary>
    ''' Schema of the rows that btnCetak_Click collects and passes to Update_tblTempROP.
    ''' </summary>
    Private Function createTmpTableCetak() As DataTable
        Dim tblHeader As New DataTable
        With tblHeader
            .Columns.Add("kdgudang", Type.GetType("System.String"))
            .Columns.Add("kdlokasi", Type.GetType("System.String"))
            .Columns.Add("kdbarang", Type.GetType("System.String"))
            .Columns.Add("stockmin", Type.GetType("System.Double"))
            .Columns.Add("stockmax", Type.GetType("System.Double"))
            .Columns.Add("ltime", Type.GetType("System.Double"))
            .Columns.Add("buffer", Type.GetType("System.Double"))
            .Columns.Add("stime", Type.GetType("System.Double"))
            .Columns.Add("avg", Type.GetType("System.Double"))
            .Columns.Add("saldo", Type.GetType("System.Double"))
            .Columns.Add("saldoall", Type.GetType("System.Double"))
            .Columns.Add("onorder", Type.GetType("System.Double"))
            .Columns.Add("onrequest", Type.GetType("System.Double"))
            .Columns.Add("rop", Type.GetType("System.Double"))
            .Columns.Add("satuan", Type.GetType("System.String"))
            .Columns.Add("pesan", Type.GetType("System.Double"))
            .Columns.Add("unit", Type.GetType("System.String"))
            .Columns.Add("faktor", Type.GetType("System.Double"))
            .Columns.Add("pbf", Type.GetType("System.String"))
            .Columns.Add("srop", Type.GetType("System.Boolean"))
        End With
        Return tblHeader
    End Function

    ''' <summary>
    ''' Returns the text between the first "[" and the next "]". Example: "Supplier [S01]" splits
    ''' into "Supplier ", "S01" and "", so "S01" is returned. Text without a "[" has no second
    ''' piece, and an empty string is returned.
    ''' </summary>
    Private Function GetSupplierID(ByVal [string] As String) As String
        Dim s As String = Trim([string])
        Dim str() As String = s.Split(New Char() {CType("[", Char), CType("]", Char)})
        If str.Length < 2 Then Return String.Empty
        Return str(1)
    End Function

    ''' <summary>
    ''' Returns from the result message to an empty grid panel and clears the sections, the cache
    ''' and the buttons. The warehouse and location lists are reloaded without the default
    ''' selections from settings that Page_Load applies.
    ''' </summary>
    Private Sub btnDone_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDone.Click

        If Not List.Controls Is Nothing Then
            List.Controls.Clear()
            DataSource = Nothing
        End If

        btnGeneratedPO.Enabled = False
        btnCetak.Enabled = False
        CommonFunction.SetDropDownLisToGudang(ddlGudang, False)
        CommonFunction.SetDropDownLisToLokasi(ddlLokasi, ddlGudang.SelectedItem.Value.Trim, True)
        lblTgl.Text = Date.Now.ToString("dd-MM-yyyy")
        CommonFunction.ShowPanel(pnlGrid, True)
        CommonFunction.ShowPanel(pnlMesage, False)

    End Sub

    ''' <summary>
    ''' Fills ddl with year-month values in YYYYMM form, from the largest value in the usage data
    ''' down to the smallest. Month 01 of year Y is followed by month 12 of year Y-1. For example, a
    ''' maximum of Y02 and a minimum of (Y-1)11 give Y02, Y01, (Y-1)12 and (Y-1)11.
    ''' </summary>
    Private Sub FillPeriode(ByVal ddl As DropDownList)
        If ddl.Items.Count > 0 Then ddl.Items.Clear()

        Dim maxYearMonth As Integer
        Dim minYearMonth As Integer
        Dim strMonth As String
        Dim strYear As String

        Dim pemakaian As New DRAVANIX.BussinessRules.Pemakaian
        With pemakaian
            ' When the query returns False, both bounds keep their default of 0.
            If .GetYearMonthFromPemakaian Then
                minYearMonth = CInt(.YearMonthMin.Value)
                maxYearMonth = CInt(.YearMonthMax.Value)
            End If
        End With

        With ddl
            Dim yearMonth As Integer = maxYearMonth
            While minYearMonth <= yearMonth
                ' The item text is the month name of the last two digits, then the year from the
                ' first four digits; the item value is the YYYYMM number.
                .Items.Add(New ListItem(CommonFunction.GetMonthName(CInt(Right(Trim(CStr(yearMonth)), 2))) & " - " & Left(Trim(CStr(yearMonth)), 4), CStr(yearMonth)))
                If Right(Trim(CStr(yearMonth)), 2) = "01" Then
                    strMonth = "12"
                    strYear = CStr(CInt(Left(Trim(CStr(yearMonth)), 4)) - 1)
                Else
                    strMonth = Format(CInt(Right(Trim(CStr(yearMonth)), 2)) - 1, "00")
                    strYear = CStr(CInt(Left(Trim(CStr(yearMonth)), 4)))
                End If

                yearMonth = CInt(Trim(strYear) & "" & Trim(strMonth))
            End While
        End With
    End Sub

    ''' <summary>
    ''' Copies each checked row's displayed figures into the print schema and saves them through
    ''' Update_tblTempROP. A script is then written that opens the report page on the current host.
    ''' Unlike btnGeneratedPO_Click, rows are not grouped or summed.
    ''' </summary>
    Private Sub btnCetak_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCetak.Click
        Dim headerCounter As Integer = 0
        Dim rowCounter As Integer = 0
        Dim tblTempROP As DataTable = createTmpTableCetak()
        Dim sbInfo As New System.Text.StringBuilder

        While headerCounter < List.Controls.Count
            Dim grid As DataGrid = CType(List.Controls(headerCounter).FindControl("gridReorderPO"), DataGrid)
            For Each dgItem As DataGridItem In grid.Items
                Dim _checkBox As CheckBox = CType(dgItem.FindControl("_chkPesan"), CheckBox)
                Dim _lblKdGudang As Label = CType(dgItem.FindControl("_lblKdGudang"), Label)
                Dim _lblKdLokasi As Label = CType(dgItem.FindControl("_lblKdLokasi"), Label)
                Dim _lblKdBarang As Label = CType(dgItem.FindControl("_lblKdBarang"), Label)

                Dim _lblStockMin As Label = CType(dgItem.FindControl("_lblStockMin"), Label)
                Dim _lblStockMax As Label = CType(dgItem.FindControl("_lblStockMax"), Label)
                Dim _lblLeadTime As Label = CType(dgItem.FindControl("_lblLeadTime"), Label)
                Dim _lblSS As Label = CType(dgItem.FindControl("_lblSS"), Label)
                Dim _lblST As Label = CType(dgItem.FindControl("_lblST"), Label)
                Dim _lblAVG As Label = CType(dgItem.FindControl("_lblAVG"), Label)
                Dim _lblSaldo As Label = CType(dgItem.FindControl("_lblSaldo"), Label)
                Dim _lblSaldoAll As Label = CType(dgItem.FindControl("_lblSaldoAll"), Label)
                Dim _lblOutStandingPO As Label = CType(dgItem.FindControl("_lblOutStandingPO"), Label)
                Dim _lblOutStandingPP As Label = CType(dgItem.FindControl("_lblOutStandingPP"), Label)
                Dim _lblROP As Label = CType(dgItem.FindControl("_lblROP"), Label)
                Dim _lblSatuanKcl As Label = CType(dgItem.FindControl("_lblSatuanKcl"), Label)
                Dim _txtQtyPesan As TextBox = CType(dgItem.FindControl("txtQtyPesan"), TextBox)
                Dim _lblSatBsr As Label = CType(dgItem.FindControl("_lblSatuanBsr"), Label)
                Dim _lblfaktorsat As Label = CType(dgItem.FindControl("_lblFaktor"), Label)
                Dim _txtPBF As TextBox = CType(dgItem.FindControl("txtPBF"), TextBox)
                Dim _chkSrop As CheckBox = CType(dgItem.FindControl("_chkSrop"), CheckBox)

                If _checkBox.Checked Then
                    rowCounter += 1

                    Dim dr As DataRow = tblTempROP.NewRow()
                    dr("kdgudang") = Trim(_lblKdGudang.Text)
                    dr("kdlokasi") = Trim(_lblKdLokasi.Text)
                    dr("kdbarang") = Trim(_lblKdBarang.Text)
                    ' Every figure label is converted with CDbl, so a label whose text is not a
                    ' number makes the handler throw before anything is saved.
                    dr("stockmin") = CDbl(Trim(_lblStockMin.Text))
                    dr("stockmax") = CDbl(Trim(_lblStockMax.Text))
                    dr("ltime") = CDbl(Trim(_lblLeadTime.Text))
                    dr("buffer") = CDbl(Trim(_lblSS.Text))
                    dr("stime") = CDbl(Trim(_lblST.Text))
                    dr("avg") = CDbl(Trim(_lblAVG.Text))
                    dr("saldo") = CDbl(Trim(_lblSaldo.Text))
                    dr("saldoall") = CDbl(Trim(_lblSaldoAll.Text))
                    dr("onorder") = CDbl(Trim(_lblOutStandingPO.Text))
                    dr("onrequest") = CDbl(Trim(_lblOutStandingPP.Text))
                    dr("rop") = CDbl(Trim(_lblROP.Text))
                    dr("satuan") = Trim(_lblSatuanKcl.Text)
                    dr("pesan") = CDbl(Trim(_txtQtyPesan.Text))
                    dr("unit") = Trim(_lblSatBsr.Text)
                    dr("faktor") = CDbl(_lblfaktorsat.Text)
                    dr("pbf") = GetSupplierID(_txtPBF.Text)
                    ' The srop flag is taken from a checkbox in the row.
                    dr("srop") = _chkSrop.Checked
                    tblTempROP.Rows.Add(dr)
                End If
            Next
            headerCounter = headerCounter + 1
        End While

        Dim pr As New BussinessRules.reorderPO
        pr.Update_tblTempROP(tblTempROP)
        pr.Dispose()
        pr = Nothing
        ' Response.Write puts the script before the page's own output; the report reads the table
        ' saved just above.
        Response.Write("<script language=javascript>window.open('http://" & Context.Request.Url.Host & _
                       HisConfiguration.ReportsFolder & _
                       "fm_/asp/tblTempROP.asp?',null,'status=no,resizable=yes,toolbar=no,menubar=no,location=no;')</script>")

    End Sub

#End Region
End Class
End Namespace
