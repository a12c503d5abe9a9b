' Builds a reorder purchase-order page for one warehouse, location and item group. On each
' postback, _buildList recreates one grid section per location (static, dynamic or both) from a
' reorder table cached in Session. The grid IDs therefore match between requests, and the click
' handlers can read the posted checkboxes and text boxes from List.Controls. btnGeneratedPO
' collects the checked rows, groups them by supplier and merges repeated items with SumByKodeBrg,
' then inserts one PO per supplier. btnCetak writes the checked rows to a temporary table and
' opens a report page. Changing the warehouse, location or group clears both the cache and the
' sections, so the next calculation queries again.
#Region "Imports Libraries"

Imports System
Imports System.Data
Imports System.Text
Imports System.Drawing
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.SqlTypes
Imports System.Web.Security
Imports Telerik.Web.UI
Imports DRAVANIX.Common
Imports DRAVANIX.Medinfras.Web.Common
Imports DRAVANIX.Medinfras.Web.Common.Data
Imports DRAVANIX.Medinfras.Web.Common.Entities.Business
Imports DRAVANIX.Medinfras.Web.CustomControl

#End Region

Namespace Web.secure.utilities.ReOrderPO

    Partial Public Class ReOrderPO
        Inherits PageBase

        ''' <summary>
        ''' Module code passed to the page's indexer in Page_Load; a False result stops the page
        ''' with an access-denied exception before any data is loaded.
        ''' </summary>
        Dim MODULE_ID As String = "82201"

#Region "Object Declaration"

        ''' <summary>
        ''' Reorder rows kept in Session so later postbacks can rebuild the grids without querying
        ''' again. Setting Nothing removes the key, and the next _buildList call then queries
        ''' afresh.
        ''' </summary>
        Public Property DataSource() As DataTable
            Get
                ' A value under this key that is not a DataTable makes the cast fail; the getter
                ' then reports Nothing, as if no cache existed.
                Try
                    Return CType(Session("Session:reorderpo_StatisDinamis:DataSource"), DataTable)
                Catch
                    Return Nothing
                End Try

            End Get
            Set(ByVal value As DataTable)
                If (value Is Nothing) Then
                    Session.Remove("Session:reorderpo_StatisDinamis:DataSource")
                Else
                    Session("Session:reorderpo_StatisDinamis:DataSource") = value
                End If
            End Set
        End Property

#End Region

#Region "Page Event"

        ''' <summary>
        ''' Registers the openpo script, checks access, and then either sets up the filters (first
        ''' request) or rebuilds the grid sections (postback).
        ''' </summary>
        Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

            Dim jscriptx As StringBuilder = New StringBuilder

            ' The closing script tag is appended in pieces; the finished function opens po.aspx
            ' with the given PO number in a new window, and the success links written by
            ' btnGeneratedPO_Click call it.
            jscriptx.Append("<script language=JavaScript> function openpo(querystring){" & Environment.NewLine)
            jscriptx.Append("var url = '" & PageBase.UrlBase & "/secure/transaksi/farmasi/pembelian/PurchaseOrder/po.aspx?id='+querystring;" & Environment.NewLine)
            jscriptx.Append("var hwnd = window.open(url, '_blank', 'status=yes,toolbar=no,menubar=no,location=no,resizable=yes,scrollbars=yes');}<")
            jscriptx.Append("/")
            jscriptx.Append("script>")

            ' Registering under a fixed key keeps the block from being emitted twice in one
            ' response.
            If (Not Me.Page.IsClientScriptBlockRegistered("openpo")) Then
                Page.RegisterClientScriptBlock("openpo", jscriptx.ToString())
            End If

            If (Not Me(MODULE_ID)) Then Throw New Exception("ACCESS DENIED<br/>You might not have permission to view this directory or page.<br/>If you believe you should be able to view this directory or page, please contact your System Administrator.")

            If Not IsPostBack Then
                ' Both action buttons stay disabled until btnHitungReorder_Click has built a list
                ' to act on.
                btnGeneratedPO.Enabled = False

                btnCetak.Enabled = False

                SetDropDownLisToGudang(ddlGudang, True)
                SetDropDownLisToStdData(ddlGroup, "GROUP", False)

                ' The default warehouse and location come from stored settings; the location list
                ' is filled only after the warehouse is selected, because it depends on the
                ' warehouse code.
                SelectListItem(ddlGudang, Methods.GetSettingParameter("gdropdns", HisConfiguration.AppId))
                SetDropDownLisToLokasi(ddlLokasi, ddlGudang.SelectedItem.Value.Trim, True)
                SelectListItem(ddlLokasi, Methods.GetSettingParameter("lkropdns", HisConfiguration.AppId))
                lblTgl.Text = System.DateTime.Now.ToString("dd-MM-yyyy")

                ' Clears any reorder table left in Session from an earlier visit, so the first
                ' calculation always queries.
                DataSource = Nothing

                ShowPanel(pnlGrid, True)
                ShowPanel(pnlMesage, False)
            Else
                ' The sections are added at run time, so they must be recreated on every postback
                ' before the click handlers run. This runs before the SelectedIndexChanged
                ' handlers, which then clear what it built.
                _buildList()
            End If
        End Sub

        ''' <summary>
        ''' For each location row returned for the selected warehouse and location, adds a static
        ''' section, a dynamic section, or both, depending on ddlprosesROP. Each section is filled
        ''' from the cached reorder table.
        ''' </summary>
        Private Sub _buildList()
            ' With no warehouse selected there is nothing to filter on, so no sections are built.
            If (ddlGudang.SelectedItem Is Nothing) Then Exit Sub

            Dim l As BussinessRules.Lokasi
            l = New BussinessRules.Lokasi

            Dim gdg, lks As String
            gdg = Trim(ddlGudang.SelectedItem.Value)
            lks = ddlLokasi.SelectedItem.Value.Trim

            l.KdGudang = gdg
            l.KdLokasi = lks

            Dim tbl, _tbl As DataTable
            Dim rowCount As Integer

            tbl = l.SelectByKdGudangKdLokasi

            ' The query runs only when the cache is empty, i.e. after a reset, a filter change or
            ' btnHitungReorder_Click. Other postbacks reuse the same rows, so edits on screen are
            ' not overwritten by fresh data.
            If (DataSource Is Nothing) Then
                Dim p As BussinessRules.Pemakaian
                p = New BussinessRules.Pemakaian
                p.KdGudang = Trim(gdg)
                p.KdLokasi = lks.Trim
                p.kdgroup = Trim(ddlGroup.SelectedItem.Value)

                ' An empty group value or "none" means all groups; any other value uses the
                ' group-filtered query. Both queries take the ROP mode text as their argument.
                If (ddlGroup.SelectedItem.Value.Trim.Length = 0 Or ddlGroup.SelectedValue.Trim = "none") Then
                    DataSource = p.GetReorderPurchaseRequest(ddlprosesROP.SelectedValue.Trim)
                Else
                    DataSource = p.GetReorderPurchaseRequestByGroup(ddlprosesROP.SelectedValue.Trim)
                End If
                p.Dispose()
                p = Nothing
            End If

            _tbl = DataSource
            rowCount = tbl.Rows.Count

            List.Controls.Clear()

            Dim srop As Integer
            Dim row As DataRow

            If (rowCount > 0) Then
                For i As Integer = 0 To rowCount - 1

                    ' "Semua" matches both this block and the dynamic one below, so each location
                    ' then gets two sections in order: static first, then dynamic.
                    If (ddlprosesROP.SelectedValue.Trim = "Statis" Or ddlprosesROP.SelectedValue.Trim = "Semua") Then
                        srop = 0
                        '''''''''' ============== s T A T I S =============
                        Dim ctlObj1 As ReOrderPO_Statis = New ReOrderPO_Statis
                        ctlObj1 = CType(Me.LoadControl("~/Web/ReOrderPO_Statis.ascx"), ReOrderPO_Statis)
                        List.Controls.Add(ctlObj1)

                        row = tbl.Rows.Item(i)
                        ' Keeps only this location's rows with srop = 0 (static), sorted by item
                        ' name. The dynamic block uses srop = 1 on the same cached table.
                        Dim dv1 As New DataView(_tbl, "KDLokasi='" & CStr(row("KDLokasi")) & "' And srop=" & srop & "", "nmbarang", DataViewRowState.CurrentRows)

                        ' IDs are built from the loop index, e.g. sectionStatis0 and
                        ' sectionDinamis0 for the first location. This keeps them the same across
                        ' postbacks so posted values land in the same controls.
                        ctlObj1.ID = "sectionStatis" & CStr(i)

                        Dim lblKode1 As Label = CType(ctlObj1.FindControl("SectionHeaderCaption_KodeLokasi"), Label)
                        Dim lblNama1 As Label = CType(ctlObj1.FindControl("SectionHeaderCaption_NamaLokasi"), Label)
                        Dim dtg1 As DataGrid = CType(ctlObj1.FindControl("gridReorderPO"), DataGrid)

                        lblKode1.Text = CStr(row("kdLokasi")).Trim
                        lblNama1.Text = CStr(row("nmLokasi")).Trim & " - STATIS"

                        ' The handler is attached before DataBind so it runs while the rows are
                        ' created and can set their client-side click handlers.
                        AddHandler dtg1.ItemCreated, AddressOf Me.gridReorderPO_ItemCreated

                        dtg1.DataSource = dv1
                        dtg1.DataBind()
                        ' Overwritten on every loop pass, so after the loop Session holds only the
                        ' last location's static view.
                        Session("DictatedDVStatis") = dv1

                        Dim lblFooter As Label = CType(ctlObj1.FindControl("SectionFooterCaption"), Label)
                        ' The footer count is the number of rows in this section's filtered view,
                        ' not in the whole cached table.
                        lblFooter.Text = "Jumlah item barang: " & CStr(dv1.Count) & " item"
                    End If

                    If (ddlprosesROP.SelectedValue.Trim = "Dinamis" Or ddlprosesROP.SelectedValue.Trim = "Semua") Then
                        srop = 1
                        '''''''''' ============== d i n a m i s =============
                        Dim ctlObj2 As ReOrderPO_Dinamis = New ReOrderPO_Dinamis
                        ctlObj2 = CType(Me.LoadControl("~/Web/ReOrderPO_Dinamis.ascx"), ReOrderPO_Dinamis)
                        List.Controls.Add(ctlObj2)

                        row = tbl.Rows.Item(i)
                        Dim dv2 As New DataView(_tbl, "KDLokasi='" & CStr(row("KDLokasi")) & "' And srop=" & srop & "", "nmbarang", DataViewRowState.CurrentRows)

                        ctlObj2.ID = "sectionDinamis" & CStr(i)

                        Dim lblKode2 As Label = CType(ctlObj2.FindControl("SectionHeaderCaption_KodeLokasi"), Label)
                        Dim lblNama2 As Label = CType(ctlObj2.FindControl("SectionHeaderCaption_NamaLokasi"), Label)
                        Dim dtg2 As DataGrid = CType(ctlObj2.FindControl("gridReorderPO"), DataGrid)

                        lblKode2.Text = CStr(row("kdLokasi")).Trim
                        lblNama2.Text = CStr(row("nmLokasi")).Trim & " - DINAMIS"

                        AddHandler dtg2.ItemCreated, AddressOf Me.gridReorderPO_ItemCreated

                        dtg2.DataSource = dv2
                        dtg2.DataBind()
                        ' As with the static view, only the last location's dynamic view remains
                        ' in Session.
                        Session("DictatedDVDinamis") = dv2

                        Dim lblFooter2 As Label = CType(ctlObj2.FindControl("SectionFooterCaption"), Label)
                        lblFooter2.Text = "Jumlah item barang: " & CStr(dv2.Count) & " item"
                    End If
                Next
            End If

            l.Dispose()
            l = Nothing
        End Sub

#End Region


       
        ''' <summary>
        ''' Sets client-side click handlers for each data row. The order checkbox always calls
        ''' colorRow; the supplier box either warns that the item is a tender item or opens the
        ''' supplier picker.
        ''' </summary>
        Private Sub gridReorderPO_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
            If ((e.Item.ItemType = ListItemType.Item) Or (e.Item.ItemType = ListItemType.AlternatingItem)) Then
                Dim _chk As CheckBox = CType(e.Item.FindControl("_chkPesan"), CheckBox)
                Dim _txtpbf As TextBox = CType(e.Item.FindControl("txtPBF"), TextBox)
                Dim anObj As DataRowView = CType(e.Item.DataItem, DataRowView)

                ' Rows that have no bound data item get no handlers.
                If (anObj Is Nothing) Then
                    Exit Sub
                End If

                Dim tender, kodebrg As String
                tender = CStr(anObj.Row.Item("tender")).Trim
                kodebrg = CStr(anObj.Row.Item("kdBarang")).Trim
                ' Quotes in the tender value are replaced by spaces before it is compared with the
                ' "fldtender" setting.
                tender = Replace(tender, "'", " ")
                tender = Replace(tender, """", " ")


                _chk.Attributes.Add("OnClick", "javascript:colorRow(this);")
                If (tender = Methods.GetSettingParameter("fldtender", HisConfiguration.AppId)) Then
                    _txtpbf.Attributes.Add("OnClick", "javascript:alert('Barang ini merupakan barang tender');")
                Else
                    _txtpbf.Attributes.Add("OnClick", "javascript:_sdSupplierropo(this)")
                End If
            End If
        End Sub

        ''' <summary>
        ''' A new warehouse makes the built sections and the cached rows stale. Both are dropped,
        ''' the action buttons are disabled, and the location list is refilled for the new
        ''' warehouse.
        ''' </summary>
        Private Sub ddlGudang_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlGudang.SelectedIndexChanged
            List.Controls.Clear()
            DataSource = Nothing
            btnGeneratedPO.Enabled = False
            btnCetak.Enabled = False
            SetDropDownLisToLokasi(ddlLokasi, ddlGudang.SelectedItem.Value.Trim, True)
        End Sub

        ''' <summary>
        ''' Same reset as a warehouse change, but the location list is left as it is.
        ''' </summary>
        Private Sub ddlLokasi_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlLokasi.SelectedIndexChanged
            List.Controls.Clear()
            DataSource = Nothing
            btnGeneratedPO.Enabled = False
            btnCetak.Enabled = False
        End Sub

        Private Sub ddlGroup_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlGroup.SelectedIndexChanged
            List.Controls.Clear()
            DataSource = Nothing
            btnGeneratedPO.Enabled = False
            btnCetak.Enabled = False
        End Sub

        ''' <summary>
        ''' Forces a fresh query: clearing the sections and the cache makes _buildList run the
        ''' reorder query again instead of reusing Session data.
        ''' </summary>
        Private Sub btnHitungReorder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHitungReorder.Click
            If Not (List.Controls Is Nothing) Then
                List.Controls.Clear()
                DataSource = Nothing
            End If

            ' Both a warehouse and a location must be chosen; otherwise a message box is shown and
            ' the action buttons stay disabled.
            If (ddlGudang.SelectedItem.Value.Trim.Length = 0) Or (ddlLokasi.SelectedItem.Value.Trim.Length = 0) Then
                CommonFunction.MsgBox(Me, "Gudang atau Lokasi harus dipilih terlebih dahulu.")
                Exit Sub
            End If
            _buildList()
            btnGeneratedPO.Enabled = True
            btnCetak.Enabled = True
        End Sub

        ''' <summary>
        ''' Creates one purchase order per supplier from the checked grid rows and then shows a
        ''' status line for each group in place of the grid.
        ''' </summary>
        Private Sub btnGeneratedPO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGeneratedPO.Click

            Dim i, j As Integer
            Dim tbl_collect As DataTable

            i = 0
            j = 0

            tbl_collect = createTmpTable()

            Dim letter_collect As New StringBuilder
            ' Walks every section built by _buildList. Each section holds a grid named
            ' gridReorderPO, and its posted values are read here.
            While (i < List.Controls.Count)
                Dim _dtg As DataGrid = CType(List.Controls(i).FindControl("gridReorderPO"), DataGrid)


                For Each item As DataGridItem In _dtg.Items
                    Dim _chk As CheckBox = CType(item.FindControl("_chkPesan"), CheckBox)


                    Dim _kdGudang, _kodeBrg, _namabrg, _kdLokasi As Label
                    _kdGudang = CType(item.FindControl("_lblKdGudang"), Label)
                    _kdLokasi = CType(item.FindControl("_lblKdLokasi"), Label)
                    _kodeBrg = CType(item.FindControl("_lblKdBarang"), Label)
                    _namabrg = CType(item.FindControl("_lblNmItem"), Label)

                    Dim _satBsr, _faktor As Label

                    Dim _txtQtyPesan, _txtpbf As TextBox
                    _txtQtyPesan = CType(item.FindControl("txtQtyPesan"), TextBox)

                    _satBsr = CType(item.FindControl("_lblSatuanBsr"), Label)
                    _faktor = CType(item.FindControl("_lblFaktor"), Label)

                    _txtpbf = CType(item.FindControl("txtPBF"), TextBox)

                    If Not (_chk.Checked = False) Then
                        j = j + 1
                        Dim row As DataRow
                        row = tbl_collect.NewRow

                        row("kdgudang") = Trim(_kdGudang.Text)
                        row("kdlokasi") = Trim(_kdLokasi.Text)
                        row("kodeBrg") = Trim(_kodeBrg.Text)
                        Try
                            ' An order quantity that is not a number is recorded as 0 instead of
                            ' stopping the run. The factor on the next lines gets no such
                            ' fallback.
                            row("qtyPesan") = CDbl(Trim(_txtQtyPesan.Text))
                        Catch ex As Exception
                            row("qtyPesan") = 0
                        End Try
                        row("satuanBsr") = Trim(_satBsr.Text)
                        row("faktor") = CDbl(Trim(_faktor.Text))
                        ' The supplier box holds display text; only the code between square
                        ' brackets is kept (see GetSupplierID).
                        row("pbf") = GetSupplierID(_txtpbf.Text)

                        Dim itm As New BussinessRules.inventoryItem
                        itm.KdBarang = _kodeBrg.Text.Trim
                        ' The discount is chosen in this order: the tender discount for tender
                        ' items, then this supplier's discount for the item, then the item's
                        ' default discount. If the item is not found, diskon is 0.
                        If (itm.SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0) Then
                            If (Trim(itm.tender.Value) = Methods.GetSettingParameter("fldtender", HisConfiguration.AppId)) Then
                                row("diskon") = itm.discTender.Value
                            Else
                                Dim diskonsupplier As New BussinessRules.diskonSupplier
                                diskonsupplier.KdSupplier = GetSupplierID(_txtpbf.Text.Trim)
                                diskonsupplier.KdBarang = _kodeBrg.Text.Trim
                                If (diskonsupplier.SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0) Then
                                    row("diskon") = diskonsupplier.Diskon.Value
                                Else
                                    row("diskon") = itm.Discount.Value
                                End If
                            End If
                        Else
                            row("diskon") = 0
                        End If
                        tbl_collect.Rows.Add(row)
                    End If

                Next
                i = i + 1
            End While

            Dim _idx As Integer
            Dim _kdg, _klk, _pbf As String
            _idx = 0
            _pbf = String.Empty
            _kdg = String.Empty
            _klk = String.Empty

            If tbl_collect.Rows.Count > 0 Then
                Dim cln1, cln2 As DataTable

                Dim _view As DataView = tbl_collect.DefaultView
                ' Sorting by supplier first puts each supplier's rows next to each other, so each
                ' run of equal pbf values becomes one PO.
                _view.Sort = "pbf, kdgudang, kdlokasi"

                While (_idx < _view.Count)
                    _pbf = CStr(_view.Item(_idx)("pbf"))
                    cln1 = createTmpTable()
                    ' Copies the current run of rows with the same supplier into cln1. On leaving,
                    ' _idx is stepped back one so that the increment after the group lands on the
                    ' first row of the next supplier.
                    While (True)
                        If (_idx < _view.Count) Then
                            If (_pbf <> CStr(_view.Item(_idx)("pbf"))) Then
                                _idx = _idx - 1
                                Exit While
                            End If
                        Else
                            _idx = _idx - 1
                            Exit While
                        End If

                        ' A checked row with no supplier code stops the whole run with an
                        ' exception. An empty code sorts ahead of non-empty ones, so such rows are
                        ' reached before any insert.
                        If (Len(CStr(_view.Item(_idx)("pbf")).Trim) = 0) Then
                            Throw New Exception("Tidak dapat generate PO, item " & CStr(_view.Item(_idx)("kodeBrg")).Trim & " belum dipilih suppliernya")
                        End If

                        Dim row As DataRow
                        row = cln1.NewRow

                        row("kdgudang") = CStr(_view.Item(_idx)("kdgudang"))
                        row("kdlokasi") = CStr(_view.Item(_idx)("kdlokasi"))
                        row("kodeBrg") = CStr(_view.Item(_idx)("kodeBrg"))
                        row("qtyPesan") = CDbl(_view.Item(_idx)("qtyPesan"))
                        row("satuanBsr") = CStr(_view.Item(_idx)("satuanBsr"))
                        row("faktor") = CDbl(_view.Item(_idx)("faktor"))
                        row("pbf") = CStr(_view.Item(_idx)("pbf"))
                        row("diskon") = CDbl(_view.Item(_idx)("diskon"))
                        cln1.Rows.Add(row)
                        ' The warehouse and location shown in the status line come from the last
                        ' row copied into the group.
                        _kdg = CStr(row("kdgudang"))
                        _klk = CStr(row("kdlokasi"))

                        _idx = _idx + 1
                    End While

                    If (cln1.Rows.Count > 0) Then
                        ' Merges repeated item codes within this supplier's group, so each item
                        ' appears once in the insert.
                        cln2 = SumByKodeBrg(cln1)

                        Dim b As BussinessRules.reorderPO
                        b = New BussinessRules.reorderPO

                        ' The PO date is read back from the date label set on first load, in the
                        ' same dd-MM-yyyy format it was written in.
                        If (Not (b.Insert(cln2, CommonFunction.CDate(lblTgl.Text, "dd-MM-yyyy"), LoggedOnUserID))) Then
                            letter_collect.AppendFormat("Update statement failed<br />")
                            letter_collect.Append("<br />")
                            letter_collect.Append("Exception reported by the function: <br />" + b.Exception.ToString & "<br /><br />")
                        Else
                            ' Each successful insert adds a line whose link calls the openpo
                            ' script registered in Page_Load with the new PO number.
                            letter_collect.AppendFormat("<img src='/qislib/images/info.png' />&nbsp; Proses Reorder PO Selesai. " & _
                                                              "Kode Gudang - Kode Lokasi : <b>{0}</b> No. PO baru : <a href=JavaScript:openpo('{1}')><B>{1}</B></a><br />", _kdg & " - " & _klk, b.NewPONumber)
                        End If
                    End If
                    _idx = _idx + 1
                End While
                lblMessage.Text = letter_collect.ToString

                ShowPanel(pnlGrid, False)
                ShowPanel(pnlMesage, True)
            End If
        End Sub

        ''' <summary>
        ''' Drops the built sections and the cached rows, so the next postback builds nothing until
        ''' a new calculation is run.
        ''' </summary>
        Private Sub btnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset.Click
            If Not (List.Controls Is Nothing) Then
                List.Controls.Clear()
                DataSource = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Merges rows with the same item code by adding up their quantities. Every other column is
        ''' taken from the last row of each run. Example: A qty 2, A qty 3, B qty 1 gives A qty 5
        ''' and B qty 1.
        ''' </summary>
        Private Function SumByKodeBrg(ByVal tbl As DataTable) As DataTable
            Dim _tbl As DataTable
            _tbl = createTmpTable()

            If tbl.Rows.Count > 0 Then
                Dim i As Integer
                Dim kodebrg As String
                Dim _qtyPesan As Double

                i = 0
                _qtyPesan = 0
                Dim _view As DataView = tbl.DefaultView
                _view.Sort = "kodebrg ASC"

                While (i < _view.Count)
                    kodebrg = CStr(_view.Item(i)("kodeBrg"))
                    _qtyPesan = 0
                    ' Same run-scanning pattern as in btnGeneratedPO_Click: when the loop stops, i
                    ' is moved back to the last row of the run, which supplies the non-summed
                    ' columns.
                    While (True)
                        If (i < _view.Count) Then
                            If (kodebrg <> CStr(_view.Item(i)("kodeBrg"))) Then
                                i = i - 1
                                Exit While
                            End If
                        Else
                            i = i - 1
                            Exit While
                        End If

                        _qtyPesan = _qtyPesan + CDbl(_view.Item(i)("qtyPesan"))
                        i = i + 1
                    End While

                    Dim row As DataRow
                    row = _tbl.NewRow

                    row("kdgudang") = CStr(_view.Item(i)("kdgudang"))
                    row("kdlokasi") = CStr(_view.Item(i)("kdlokasi"))
                    row("kodeBrg") = CStr(_view.Item(i)("kodeBrg"))
                    row("qtyPesan") = _qtyPesan
                    row("satuanBsr") = CStr(_view.Item(i)("satuanBsr"))
                    row("faktor") = CDbl(_view.Item(i)("faktor"))
                    row("pbf") = CStr(_view.Item(i)("pbf"))
                    row("diskon") = CDbl(_view.Item(i)("diskon"))
                    _tbl.Rows.Add(row)

                    i = i + 1
                End While
            End If
            Return _tbl
        End Function

        ''' <summary>
        ''' Column layout shared by the collected rows, each supplier group and the merged table
        ''' passed to the PO insert. A column renamed here must also change in btnGeneratedPO_Click
        ''' and SumByKodeBrg.
        ''' </summary>
        Private Function createTmpTable() As DataTable
            Dim tbl As New DataTable
            With tbl
                .Columns.Add("kdgudang", Type.GetType("System.String"))
                .Columns.Add("kdlokasi", Type.GetType("System.String"))
                .Columns.Add("kodeBrg", Type.GetType("System.String"))
                .Columns.Add("qtyPesan", Type.GetType("System.Double"))
                .Columns.Add("satuanBsr", Type.GetType("System.String"))
                .Columns.Add("faktor", Type.GetType("System.Double"))
                .Columns.Add("pbf", Type.GetType("System.String"))
                .Columns.Add("diskon", Type.GetType("System.Double"))
            End With
            Return tbl
        End Function

        ''' <summary>
        ''' Returns the text between the first "[" and the next "]" or the end of the string, e.g.
        ''' "Name [S01]" gives "S01" and "[S01]" also gives "S01". Text with no bracket gives an
        ''' empty string.
        ''' </summary>
        Private Function GetSupplierID(ByVal [string] As String) As String
            Dim delimitedchars() As String
            Dim delim1, delim2, aString3 As String
            delim1 = "["
            delim2 = "]"
            aString3 = Trim([string])
            delimitedchars = aString3.Split(New Char() {delim1, delim2})
            If delimitedchars.Length < 2 Then Return String.Empty
            Return delimitedchars(1)
        End Function

        ''' <summary>
        ''' Returns from the status panel to an empty grid with fresh warehouse and location lists.
        ''' The group filter keeps its current selection, and the location is not re-selected from
        ''' settings.
        ''' </summary>
        Private Sub btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDone.Click
            If Not (List.Controls Is Nothing) Then
                List.Controls.Clear()
                DataSource = Nothing
            End If

            btnGeneratedPO.Enabled = False
            btnCetak.Enabled = False
            SetDropDownLisToGudang(ddlGudang, False)
            SetDropDownLisToLokasi(ddlLokasi, ddlGudang.SelectedItem.Value.Trim, True)
            lblTgl.Text = System.DateTime.Now.ToString("dd-MM-yyyy")

            ShowPanel(pnlGrid, True)
            ShowPanel(pnlMesage, False)
        End Sub

        ''' <summary>
        ''' Fills a list with year-month values in yyyyMM form from the newest to the oldest. The
        ''' January case rolls back to December of the previous year, e.g. 202401 is followed by
        ''' 202312.
        ''' </summary>
        Private Sub FillPeriode(ByVal ddl As DropDownList)
            If ddl.Items.Count > 0 Then
                ddl.Items.Clear()
            End If
            Dim blPemakaian As BussinessRules.Pemakaian
            blPemakaian = New BussinessRules.Pemakaian
            Dim tahunBlnMin, tahunBlnMax As Integer
            Dim blnpemakaian, ThnPemakaian As String
            With blPemakaian
                ' When the year-month lookup returns False, both bounds keep their default of 0.
                If (.GetYearMonthFromPemakaian) Then
                    tahunBlnMin = CInt(.YearMonthMin.Value)
                    tahunBlnMax = CInt(.YearMonthMax.Value)
                End If
            End With

            With ddl
                While tahunBlnMin <= tahunBlnMax
                    ' Each item shows the month name and year, and its value is the yyyyMM number
                    ' itself.
                    .Items.Add(New ListItem(GetMonthName(CInt(Right(Trim(CStr(tahunBlnMax)), 2))) & " - " & Left(Trim(CStr(tahunBlnMax)), 4), CStr(tahunBlnMax)))
                    If (Right(Trim(CStr(tahunBlnMax)), 2) = "01") Then
                        blnpemakaian = "12"
                        ThnPemakaian = CStr(CInt(Left(Trim(CStr(tahunBlnMax)), 4)) - 1)
                    Else
                        blnpemakaian = Format(CInt(Right(Trim(CStr(tahunBlnMax)), 2)) - 1, "00")
                        ThnPemakaian = CStr(CInt(Left(Trim(CStr(tahunBlnMax)), 4)))
                    End If

                    tahunBlnMax = CInt(Trim(ThnPemakaian) & "" & Trim(blnpemakaian))
                End While
            End With
        End Sub

        ''' <summary>
        ''' Copies the checked rows, with their stock figures, into a temporary table through the
        ''' business layer and then opens the report page that reads it.
        ''' </summary>
        Private Sub btnCetak_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCetak.Click

            Dim i, j As Integer
            Dim tbl_collect As DataTable

            i = 0
            j = 0

            tbl_collect = createTmpTableCetak()

            Dim letter_collect As New StringBuilder
            While (i < List.Controls.Count)
                Dim _dtg As DataGrid = CType(List.Controls(i).FindControl("gridReorderPO"), DataGrid)

                For Each item As DataGridItem In _dtg.Items
                    Dim _chk, _chk_srop As CheckBox
                    _chk = CType(item.FindControl("_chkPesan"), CheckBox)
                    _chk_srop = CType(item.FindControl("_chkSrop"), CheckBox)

                    Dim _kdGudang, _kdLokasi As Label
                    Dim _kodeBrg, _stockmin, _stockmax, _lt, _sb, _st, _avg, _sLokal, _sAll, _outPO, _outPP, _rop, _satKcl, _satBsr, _faktor As Label
                    _kdGudang = CType(item.FindControl("_lblKdGudang"), Label)
                    _kdLokasi = CType(item.FindControl("_lblKdLokasi"), Label)
                    _kodeBrg = CType(item.FindControl("_lblKdBarang"), Label)

                    _stockmin = CType(item.FindControl("_lblStockMin"), Label)
                    _stockmax = CType(item.FindControl("_lblStockMax"), Label)
                    _lt = CType(item.FindControl("_lblLeadTime"), Label)
                    _sb = CType(item.FindControl("_lblSS"), Label)
                    _st = CType(item.FindControl("_lblST"), Label)
                    _avg = CType(item.FindControl("_lblAVG"), Label)
                    _sLokal = CType(item.FindControl("_lblSaldo"), Label)
                    _sAll = CType(item.FindControl("_lblSaldoAll"), Label)
                    _outPO = CType(item.FindControl("_lblOutStandingPO"), Label)
                    _outPP = CType(item.FindControl("_lblOutStandingPP"), Label)
                    _rop = CType(item.FindControl("_lblROP"), Label)
                    _satKcl = CType(item.FindControl("_lblSatuanKcl"), Label)

                    Dim _txtQtyPesan As TextBox
                    _txtQtyPesan = CType(item.FindControl("txtQtyPesan"), TextBox)

                    _satBsr = CType(item.FindControl("_lblSatuanBsr"), Label)
                    _faktor = CType(item.FindControl("_lblFaktor"), Label)

                    Dim _txtpbf As TextBox
                    _txtpbf = CType(item.FindControl("txtPBF"), TextBox)

                    ' Unlike the PO path, every numeric column here is converted without a
                    ' fallback, so a non-numeric label or quantity raises an exception before
                    ' anything is saved.
                    If Not (_chk.Checked = False) Then
                        j = j + 1
                        Dim row As DataRow
                        row = tbl_collect.NewRow

                        row("kdgudang") = Trim(_kdGudang.Text)
                        row("kdlokasi") = Trim(_kdLokasi.Text)
                        row("kdbarang") = Trim(_kodeBrg.Text)
                        row("stockmin") = CDbl(Trim(_stockmin.Text))
                        row("stockmax") = CDbl(Trim(_stockmax.Text))
                        row("ltime") = CDbl(Trim(_lt.Text))
                        row("buffer") = CDbl(Trim(_sb.Text))
                        row("stime") = CDbl(Trim(_st.Text))
                        row("avg") = CDbl(Trim(_avg.Text))
                        row("saldo") = CDbl(Trim(_sLokal.Text))
                        row("saldoall") = CDbl(Trim(_sAll.Text))
                        row("onorder") = CDbl(Trim(_outPO.Text))
                        row("onrequest") = CDbl(Trim(_outPP.Text))
                        row("rop") = CDbl(Trim(_rop.Text))
                        row("satuan") = Trim(_satKcl.Text)
                        row("pesan") = CDbl(Trim(_txtQtyPesan.Text))
                        row("unit") = Trim(_satBsr.Text)
                        row("faktor") = CDbl(_faktor.Text)
                        row("pbf") = GetSupplierID(_txtpbf.Text)
                        ' The srop flag is read from a checkbox in the row, so the report can tell
                        ' static rows from dynamic ones.
                        row("srop") = _chk_srop.Checked

                        tbl_collect.Rows.Add(row)
                    End If
                Next

                i = i + 1
            End While

            Dim pr As BussinessRules.reorderPO
            pr = New BussinessRules.reorderPO

            pr.Update_tblTempROP(tbl_collect)

            pr.Dispose()
            pr = Nothing
            ' The script is written straight into the response, so the report window opens as soon
            ' as the browser gets this page. The host is taken from the current request.
            Response.Write("<script language=javascript>window.open('http://" & Context.Request.Url.Host & HisConfiguration.ReportsFolder & "fm_/asp/tblTempROP.asp?',null,'status=no,resizable=yes,toolbar=no,menubar=no,location=no;')</script>")

        End Sub

        ''' <summary>
        ''' Column layout of the rows written by Update_tblTempROP; the names must match the
        ''' assignments in btnCetak_Click.
        ''' </summary>
        Private Function createTmpTableCetak() As DataTable
            Dim tbl As New DataTable
            With tbl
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
            Return tbl
        End Function

    End Class
End Namespace
