' Shows the outstanding purchase request lines of one warehouse in a grid and lets the user tick
' lines to close or to turn into purchase orders. On first load, Page_Load sets up the toolbar,
' the warehouse list and the date, then binds the grid through UpdateViewgridPermintaanPembelian.
' That method also caches the grid's DataView in Session("DictatedDV") for the sort handlers.
' btnGeneratedPO_Click reads the grid's checkboxes and text boxes, closes the lines ticked for
' closing, groups the PO lines by supplier and inserts one PO per group through SuratPermintaan.
' It then records the processed quantities and swaps the grid panel for a message panel that
' btnDone_Click swaps back.
#Region "Imports"
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Text
Imports System.Web.UI.WebControls
Imports DRAVANIX.Medinfras.BussinessRules
Imports DRAVANIX.Medinfras.Common
Imports DRAVANIX.Medinfras.SystemFrameWork
Imports DRAVANIX.Web
Imports DRAVANIX.BussinessRules
Imports DRAVANIX.Common
Imports DRAVANIX.Common.Methods

#End Region

Namespace Web.secure.transaksi.Farmasi.Pembelian.PurchaseRequest
    Partial Class PermintaanPembelian
        Inherits PageBase
        ''' <summary>
        ''' Serves both as the access-right key checked through Me(MODULE_ID) and as the toolbar's
        ''' menu ID.
        ''' </summary>
        Private MODULE_ID As String = "82104"

#Region " Web Form Designer Generated Code "
        'This call is required by the Web Form Designer.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

        End Sub
#End Region

#Region "Page OnInit and OnLoad"
        Private Sub Page_Init(ByVal sender As Object, _
                              ByVal e As EventArgs) Handles Me.Init
            '
            ' CODEGEN: This method call is required by the Web Form Designer
            ' Do not modify it using the code editor.
            '
            InitializeComponent()
        End Sub

        Private Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) _
            Handles Me.Load
            ' Builds the client function openpo, which opens po.aspx for a given PO id in a new
            ' window; the PO number links written into lblMessage after generation call it.
            Dim lScript As New System.Text.StringBuilder
            lScript.Append("<script language=JavaScript> function openpo(querystring){" & Environment.NewLine)
            lScript.Append("var url = '" & PageBase.UrlBase & "/secure/transaksi/Farmasi/Pembelian/PurchaseOrder/po.aspx?id='+querystring;" & Environment.NewLine)
            lScript.Append("var hwnd = window.open(url, '_blank', 'status=yes,toolbar=no,menubar=no,location=no,resizable=yes,scrollbars=yes');}<")
            lScript.Append("/")
            lScript.Append("script>")
            ' Registration happens once under the key "openpo", so loading the page again does not
            ' add a duplicate script block.
            If (Not Page.IsClientScriptBlockRegistered("openpo")) Then
                Page.RegisterClientScriptBlock("openpo", lScript.ToString())
            End If

            ' Without view rights every request, postbacks included, ends in an exception.
            If Not Me(MODULE_ID) Then
                Throw New Exception(CommonFunction.MSG_ACCESS_DENIED)
            End If

            ' On postbacks, setup is skipped and the controls keep their view state; the event
            ' handlers rebind the grid where they need to.
            If IsPostBack Then Return

            ' The toolbar receives the user group and menu ID before its buttons are hidden.
            CSSToolbar.UserGroupID = LoggedOnUserGroupID
            CSSToolbar.MenuID = MODULE_ID.Trim
            setToolbarVisibleButton()

            '
            ' Hide all panels
            '   then show the first one
            '
            SetDropDownLisToGudang(ddlGudang, False)
            ' btnGeneratedPO_Click parses this label back with the same "dd-MM-yyyy" pattern, so
            ' both formats must stay identical.
            lblTgl.Text = DateTime.Now.ToString("dd-MM-yyyy")
            ShowPanel(pnlGrid, True)
            ShowPanel(pnlMessage, False)
            ' Returning the result of konfirmasi() from onclick means that a false result cancels
            ' the postback.
            btnGeneratedPO.Attributes.Add("onclick", "return konfirmasi()")
            ' The warehouse list must already be filled here, because the grid query reads
            ' ddlGudang.SelectedItem.
            UpdateViewgridPermintaanPembelian()
            Me.DataBind()
        End Sub

#End Region

#Region "Toolbar Click"
        ''' <summary>
        ''' Copies every row ticked for PO into a print table, stores it through Update_TblTempPP
        ''' and opens a report page in a new window. The quantity is taken from the text box with
        ''' CDbl, so non-numeric text throws; unlike PO generation, zero or negative values are not
        ''' rejected here.
        ''' </summary>
        Private Sub btnCetak_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCetak.Click
            Dim row As Integer = 0
            Dim i As Integer = 0
            Dim newRows As DataRow
            Dim tmptbl As DataTable = createTmpTableCetak()
            Dim sb As New StringBuilder
            For Each myItems As DataGridItem In gridPermintaanPembelian.Items

                Dim chkPO As CheckBox = CType(myItems.FindControl("_chkPO"), CheckBox)
                Dim lblKodeBrg As Label = CType(myItems.FindControl("_lblKdBarang"), Label)
                Dim txtQtyMinta As TextBox = CType(myItems.FindControl("txtQtyMinta"), TextBox)
                Dim lblSatuanMinta As Label = CType(myItems.FindControl("_lblSatuan"), Label)
                Dim lblFaktor As Label = CType(myItems.FindControl("_lblfaktor"), Label)

                If chkPO.Checked Then
                    row += 1
                    newRows = tmptbl.NewRow
                    newRows("kdbarang") = Trim(lblKodeBrg.Text)
                    newRows("pesan") = CDbl(Trim(txtQtyMinta.Text))
                    newRows("satuan") = Trim(lblSatuanMinta.Text)
                    newRows("faktor") = CDbl(Trim(lblFaktor.Text))
                    tmptbl.Rows.Add(newRows)
                End If

            Next
            Dim Daftar As New permintaanDT
            Daftar.Update_TblTempPP(tmptbl)
            Daftar.Dispose()
            Daftar = Nothing

            ' The script is written straight into the response, and the report URL is built from
            ' the request host plus HisConfiguration.ReportsFolder.
            Response.Write("<script language=javascript>window.open('http://" & Context.Request.Url.Host & HisConfiguration.ReportsFolder & "fm_/asp/tblTempPP.asp?',null,'status=no,resizable=yes,toolbar=no,menubar=no,location=no;')</script>")
        End Sub
        ''' <summary>
        ''' Defines the column layout of the table handed to Update_TblTempPP.
        ''' </summary>
        Private Function createTmpTableCetak() As DataTable
            Dim retval As New DataTable
            With retval
                .Columns.Add("kdbarang", Type.GetType("System.String"))
                .Columns.Add("pesan", Type.GetType("System.Double"))
                .Columns.Add("satuan", Type.GetType("System.String"))
                .Columns.Add("faktor", Type.GetType("System.Double"))
            End With
            Return retval
        End Function
        ''' <summary>
        ''' Of the buttons the toolbar may show, the click handler below reacts only to tidNew.
        ''' </summary>
        Private Sub setToolbarVisibleButton()
            With CSSToolbar
                .VisibleButton(CSSToolbarItem.tidVoid) = False
                .VisibleButton(CSSToolbarItem.tidPrint) = False
                .VisibleButton(CSSToolbarItem.tidSave) = False
                .VisibleButton(CSSToolbarItem.tidDelete) = False
                .VisibleButton(CSSToolbarItem.tidNext) = False
                .VisibleButton(CSSToolbarItem.tidPrevious) = False
                .VisibleButton(CSSToolbarItem.tidApprove) = False
            End With
        End Sub
        ''' <summary>
        ''' New resets the page to the grid view and reloads the outstanding requests.
        ''' </summary>
        Private Sub mdlToolbar_commandBarClick(ByVal sender As Object, _
                                               ByVal e As CSSToolbarItem) Handles CSSToolbar.CSSToolbarItemClick
            Select Case e
                Case CSSToolbarItem.tidNew
                    ShowPanel(pnlGrid, True)
                    ShowPanel(pnlMessage, False)
                    UpdateViewgridPermintaanPembelian()
                    Me.DataBind()
            End Select
        End Sub
#End Region

#Region "Other Control Events"
        ''' <summary>
        ''' Changing the warehouse requeries the grid, which also replaces the cached DataView used
        ''' for sorting.
        ''' </summary>
        Private Sub ddlGudang_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ddlGudang.SelectedIndexChanged
            UpdateViewgridPermintaanPembelian()
        End Sub

        ''' <summary>
        ''' Restores the toolbar and grid that were hidden while the generation result was shown.
        ''' </summary>
        Private Sub btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDone.Click
            ShowPanel(pnlGrid, True)
            ShowPanel(pnlMessage, False)
            CSSToolbar.Visible = True
            gridPermintaanPembelian.Visible = True
            UpdateViewgridPermintaanPembelian()
            Me.DataBind()
        End Sub

        ''' <summary>
        ''' All validation happens inside the loop, and every database write happens after it, so an
        ''' exception from a bad row leaves nothing closed and no PO created. Each row is reloaded
        ''' through SelectOne by its request number and counter, and the item, unit, factor, price
        ''' and discount come from that record rather than from the grid labels.
        ''' </summary>
        Private Sub btnGeneratedPO_Click(sender As Object, e As EventArgs) Handles btnGeneratedPO.Click
            Dim row As Integer = 0
            Dim sb As New StringBuilder
            Dim tmptbl As DataTable = createTmpTable()
            Dim deltbl As DataTable = createTmpTableBatal()
            Dim daftar As New permintaanDT

            For Each myItems As DataGridItem In gridPermintaanPembelian.Items
                Dim chkTutup As CheckBox = CType(myItems.FindControl("_chkTutup"), CheckBox)
                Dim chkPO As CheckBox = CType(myItems.FindControl("_chkPO"), CheckBox)
                Dim txtSUP As TextBox = CType(myItems.FindControl("TxtSupplier"), TextBox)
                Dim lblKodeBrg As Label = CType(myItems.FindControl("_lblKdBarang"), Label)
                Dim txtQtyMinta As TextBox = CType(myItems.FindControl("txtQtyMinta"), TextBox)
                Dim lblSatuanMinta As Label = CType(myItems.FindControl("_lblSatuan"), Label)
                Dim lblNoMinta As Label = CType(myItems.FindControl("_lblNoMinta"), Label)
                Dim lblCounter As Label = CType(myItems.FindControl("_lblCounter"), Label)
                Dim lblHarga As Label = CType(myItems.FindControl("_lblHarga"), Label)
                Dim newRows As DataRow

                daftar.nominta = New System.Data.SqlTypes.SqlString(lblNoMinta.Text.Trim())
                ' The counter label must hold GUID text, because the SqlGuid constructor throws on
                ' anything else.
                daftar.Counter = New System.Data.SqlTypes.SqlGuid(lblCounter.Text.Trim())
                daftar.SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)

                ' Closing takes precedence: a row with both boxes ticked is only closed, never
                ' ordered.
                If chkTutup.Checked Then
                    row += 1
                    newRows = deltbl.NewRow
                    newRows("nominta") = Trim(lblNoMinta.Text)
                    newRows("counter") = Trim(lblCounter.Text)
                    newRows("kdbarang") = Trim(lblKodeBrg.Text)
                    newRows("usrupdate") = LoggedOnUserID
                    deltbl.Rows.Add(newRows)
                ElseIf chkPO.Checked Then
                    ' The panels are switched as soon as the first PO row is found, before its
                    ' supplier and quantity are checked.
                    ShowPanel(pnlGrid, False)
                    ShowPanel(pnlMessage, True)
                    CSSToolbar.Visible = False
                    gridPermintaanPembelian.Visible = False
                    row += 1

                    newRows = tmptbl.NewRow

                    ' "UNDEFINED []" is the supplier box's text when no supplier has been picked.
                    If Trim(txtSUP.Text) = "UNDEFINED []" Then
                        Throw New Exception("Anda Belum memilih Supplier !")
                    End If

                    newRows("nominta") = Trim(lblNoMinta.Text.Trim)
                    newRows("counter") = daftar.Counter.Value.ToString.Trim
                    ' The supplier ID is the bracketed part of the supplier text; see
                    ' GetSupplierID.
                    newRows("pbf") = GetSupplierID(Trim(txtSUP.Text))
                    newRows("kdbarang") = daftar.Kdbarang.Value.Trim
                    ' Non-numeric text makes CDbl throw, and zero or negative values are rejected
                    ' explicitly.
                    If CDbl(Trim(txtQtyMinta.Text)) <= 0 Then
                        Throw New Exception("Qty. Pesan harus lebih besar dari 0 !")
                    End If
                    newRows("qtyproses") = CDbl(Trim(txtQtyMinta.Text))
                    newRows("satuan") = daftar.Satuan.Value.Trim
                    newRows("faktor") = daftar.Faktor.Value
                    newRows("harga") = daftar.Harga.Value
                    newRows("diskonpc") = daftar.diskonpc.Value
                    tmptbl.Rows.Add(newRows)
                End If
            Next
            ' The button needs at least one ticked row of either kind.
            If deltbl.Rows.Count = 0 And tmptbl.Rows.Count = 0 Then
                Throw New Exception("Anda Belum memilih Item !")
            End If
            ' Closed rows are written first and the grid is reloaded before any PO is created.
            If deltbl.Rows.Count > 0 Then
                Dim del As New permintaanDT
                del.UsrUpdate = LoggedOnUserID
                del.UpdateStatusPermintaan(deltbl)
                del.Dispose()
                del = Nothing
                UpdateViewgridPermintaanPembelian()
            End If
            ' utk generatedPO
            If tmptbl.Rows.Count > 0 Then
                Dim i As Integer = 0
                Dim curSupplier As String = ""
                Dim doneTbl As DataTable = createTmpTable()
                Dim dv As DataView = tmptbl.DefaultView
                dv.Sort = "pbf ASC"
                While (i < dv.Count)
                    curSupplier = CStr(dv(i)("pbf"))
                    Dim tbl As DataTable = createTmpTable()
                    ' The first row of a run always matches curSupplier, so tbl never ends up
                    ' empty. When the loop reaches another supplier or runs past the end, i is
                    ' stepped back so that the i += 1 at the bottom of the outer loop lands on the
                    ' next run. Example, pbf A, A, B: rows 0 and 1 are copied; at i = 2, B
                    ' differs, so i becomes 1, and the outer increment makes it 2 for group B. For
                    ' B, i reaches 3, steps back to 2, then becomes 3, which ends the loop.
                    Do
                        If i < dv.Count Then
                            If curSupplier <> CStr(dv(i)("pbf")) Then
                                '   existing record
                                i -= 1
                                Exit Do
                            End If
                        Else
                            i -= 1
                            Exit Do
                        End If
                        Dim myNewRow As DataRow = tbl.NewRow
                        myNewRow("pbf") = CStr(dv(i)("pbf"))
                        myNewRow("nominta") = CStr(dv(i)("nominta"))
                        myNewRow("counter") = CStr(dv(i)("counter"))
                        myNewRow("kdbarang") = CStr(dv(i)("kdbarang"))
                        myNewRow("qtyproses") = CDbl(dv(i)("qtyproses"))
                        myNewRow("satuan") = CStr(dv(i)("satuan"))
                        myNewRow("faktor") = CDbl(dv(i)("faktor"))
                        myNewRow("harga") = CDbl(dv(i)("harga"))
                        myNewRow("diskonpc") = CDbl(dv(i)("diskonpc"))
                        tbl.Rows.Add(myNewRow)
                        i += 1
                    Loop


                    '#>GENERETED PER SUPPLIER ITEM PER SUPPLIER
                    Dim sessset As New SetVar()
                    ' The POfromPR setting in group FM_ chooses the insert mode: "0" inserts tbl
                    ' directly, "1" inserts what SelectPermintaanDT returns, and any other value
                    ' leaves only the InsertTemp call.
                    Dim spesifikasi As String = ""
                    With sessset
                        .GetValue("POfromPR", "FM_")
                        spesifikasi = .nilai.Value
                    End With

                    Dim Sura As New SuratPermintaan()
                    If tbl.Rows.Count > 0 Then
                        ' Temporary rows are stored for every supplier group, whatever the mode.
                        Sura.InsertTemp(tbl, CommonFunction.CDate(lblTgl.Text, "dd-MM-yyyy"), LoggedOnUserID)

                        If spesifikasi = "0" Then
                            ' On failure, the exception text goes into the message and the group
                            ' is kept out of doneTbl, so its processed quantity is not updated.
                            If Not Sura.Insert(tbl, CommonFunction.CDate(lblTgl.Text, "dd-MM-yyyy"), LoggedOnUserID) Then
                                sb.AppendFormat("Update statement failed<br />")
                                sb.Append("<br />")
                                sb.Append("Exception reported by the function: <br />")
                                sb.Append(Sura.Exception.ToString())
                                sb.Append("<br /><br />")
                            Else
                                ' doneTbl gathers the rows of every group whose insert succeeded;
                                ' Merge works because both tables share the createTmpTable layout.
                                doneTbl.Merge(tbl)
                                ' The PO number is shown as a link that calls the openpo script
                                ' registered in Page_Load.
                                sb.AppendFormat("<img src='/qislib/images/info.png' />&nbsp; Proses Pembuatan PO Otomatis selesai. SupplierID: <b>{0}</b> No. Bukti PO baru: <a href=JavaScript:openpo('{1}')><B>{1}</B></a><br />", curSupplier, Sura.NewPONumber)
                            End If
                        End If
                    End If

                    If spesifikasi = "1" Then
                        Dim spesifikasiar As DataTable
                        spesifikasiar = createTmpTable()
                        ' In mode "1", the rows passed to Insert come from SelectPermintaanDT, and
                        ' the temporary data is cleared after each supplier group.
                        spesifikasiar = Sura.SelectPermintaanDT()

                        If Not Sura.Insert(spesifikasiar, CommonFunction.CDate(lblTgl.Text, "dd-MM-yyyy"), LoggedOnUserID) Then
                            sb.AppendFormat("Update statement failed<br />")
                            sb.Append("<br />")
                            sb.Append("Exception reported by the function: <br />")
                            sb.Append(Sura.Exception.ToString())
                            sb.Append("<br /><br />")
                        Else
                            doneTbl.Merge(tbl)
                            sb.AppendFormat("<img src='/qislib/images/info.png' />&nbsp; Proses Pembuatan PO Otomatis selesai. SupplierID: <b>{0}</b> No. Bukti PO baru: <a href=JavaScript:openpo('{1}')><B>{1}</B></a><br />", curSupplier, Sura.NewPONumber)
                        End If
                        Sura.DeletePermintaanDTHD()
                    End If

                    i += 1
                End While

                ' Processed quantities are recorded only for successful groups; the reload then
                ' shows the reduced remaining quantities.
                If doneTbl.Rows.Count > 0 Then
                    Dim upd As New permintaanDT
                    upd.UpdateQtyProses(doneTbl)
                    upd.Dispose()
                    upd = Nothing
                    UpdateViewgridPermintaanPembelian()
                End If

                ' Clears the temporary data once more after all groups, which covers mode "0",
                ' where the per-group clear is not called.
                Dim surap As New SuratPermintaan() : surap.DeletePermintaanDTHD()
                Me.lblMessage.Text = sb.ToString

                ShowPanel(pnlGrid, False)
                ShowPanel(pnlMessage, True)
            End If
        End Sub

        ''' <summary>
        ''' One layout is shared by the generation input, the per-supplier tables and doneTbl; keep
        ''' the columns identical, or Merge and the copy loop break.
        ''' </summary>
        Private Function createTmpTable() As DataTable
            Dim retval As New DataTable
            With retval
                .Columns.Add("nominta", Type.GetType("System.String"))
                .Columns.Add("counter", Type.GetType("System.String"))
                .Columns.Add("pbf", Type.GetType("System.String"))
                .Columns.Add("kdbarang", Type.GetType("System.String"))
                .Columns.Add("qtyproses", Type.GetType("System.Double"))
                .Columns.Add("satuan", Type.GetType("System.String"))
                .Columns.Add("faktor", Type.GetType("System.Double"))
                .Columns.Add("harga", Type.GetType("System.Double"))
                .Columns.Add("diskonpc", Type.GetType("System.Double"))
            End With
            Return retval
        End Function

        ''' <summary>
        ''' Layout of the rows passed to UpdateStatusPermintaan for closing, each stamped with the
        ''' logged-on user.
        ''' </summary>
        Private Function createTmpTableBatal() As DataTable
            Dim retval As New DataTable
            With retval
                .Columns.Add("nominta", Type.GetType("System.String"))
                .Columns.Add("counter", Type.GetType("System.String"))
                .Columns.Add("kdbarang", Type.GetType("System.String"))
                .Columns.Add("usrupdate", Type.GetType("System.String"))
            End With
            Return retval
        End Function

        ''' <summary>
        ''' Splitting on '[' and ']' turns "NAME [S01]" into "NAME ", "S01" and "", and element 1 is
        ''' returned. The text must contain a '[', otherwise element 1 does not exist and indexing
        ''' throws.
        ''' </summary>
        Private Function GetSupplierID(ByVal [string] As String) As String
            Dim supplier_id() As String = Trim([string]).Split(CChar("["), CChar("]"))
            Return supplier_id(1)
        End Function

        ''' <summary>
        ''' Collapses rows with the same kdbarang into one row with the summed qtyproses, using the
        ''' same step-back grouping as PO generation. The counter column is not filled.
        ''' </summary>
        Private Function SumByKodeBrg(ByVal tbl As DataTable) As DataTable
            Dim retVal As DataTable = createTmpTable()

            If tbl.Rows.Count > 0 Then
                Dim i As Integer = 0
                Dim curBarang As String

                Dim totDlv As Double = 0
                Dim dv As DataView = tbl.DefaultView
                dv.Sort = "kdbarang ASC"

                While (i < dv.Count)
                    curBarang = CStr(dv(i)("kdbarang"))
                    totDlv = 0
                    Do
                        If i < dv.Count Then
                            If curBarang <> CStr(dv(i)("kdbarang")) Then
                                '   existing record
                                i -= 1
                                Exit Do
                            End If
                        Else
                            i -= 1
                            Exit Do
                        End If

                        ' Example: item X with quantities 2 and 3, then item Y with 1, gives X = 5
                        ' and Y = 1.
                        totDlv = totDlv + CDbl(dv(i)("qtyproses"))
                        i += 1
                    Loop

                    ' After the step-back, i points at the last row of the run, so the unit,
                    ' factor, request number, supplier, price and discount come from that row.
                    Dim newRow As DataRow = retVal.NewRow
                    newRow("kdbarang") = CStr(dv(i)("kdbarang"))
                    newRow("qtyproses") = totDlv
                    newRow("satuan") = CStr(dv(i)("satuan"))
                    newRow("faktor") = CDbl(dv(i)("faktor"))
                    newRow("nominta") = CStr(dv(i)("nominta"))
                    newRow("pbf") = CStr(dv(i)("pbf"))

                    newRow("harga") = CDbl(dv(i)("harga"))
                    newRow("diskonpc") = CDbl(dv(i)("diskonpc"))
                    retVal.Rows.Add(newRow)

                    i += 1
                End While
            End If

            Return retVal
        End Function


        ''' <summary>
        ''' DataItem is set only while the grid is data-bound, so when items are rebuilt from view
        ''' state on postback the method exits early, and the client attributes come from view state
        ''' instead.
        ''' </summary>
        Private Sub gridPermintaanPembelian_ItemCreated(sender As Object, e As DataGridItemEventArgs) Handles gridPermintaanPembelian.ItemCreated
            If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
                Dim chkPO As CheckBox = CType(e.Item.FindControl("_chkPO"), CheckBox)
                Dim chkTutup As CheckBox = CType(e.Item.FindControl("_chkTutup"), CheckBox)
                Dim txtSup As TextBox = CType(e.Item.FindControl("TxtSupplier"), TextBox)

                Dim drv As DataRowView = CType(e.Item.DataItem, DataRowView)
                If drv Is Nothing Then
                    Exit Sub
                End If


                ' The tender value is compared with the fldtender setting after any single or
                ' double quotes are replaced by spaces.
                Dim tender As String = CStr(drv.Row("tender")).Trim
                Dim kdbarang As String = CStr(drv.Row("kdbarang")).Trim
                Dim temp As String = "'"
                tender = Replace(tender, "'", " ")
                tender = Replace(tender, """", " ")

                chkPO.Attributes.Add("OnClick", "javascript:colorRow(this);")
                chkTutup.Attributes.Add("OnClick", "javascript:colorRow(this);")

                ' For tender items, the supplier box only shows an alert. Otherwise the kdsuppmtx
                ' setting decides whether clicking it opens a supplier picker for this item's code
                ' or the general supplier picker.
                If tender = GetSettingParameter("fldtender", HisConfiguration.AppId) Then
                    txtSup.Attributes.Add("OnClick", "javascript:alert('Barang ini merupakan barang tender');")
                Else
                    If GetSettingParameter("kdsuppmtx", HisConfiguration.AppId) = "1" Then
                        txtSup.Attributes.Add("OnClick", "javascript:_sdSupplierMatriksItem(this, '" & kdbarang & "')")
                    Else
                        txtSup.Attributes.Add("OnClick", "javascript:_sdSupplierropo(this)")
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Loads the requests of the selected warehouse, passing the apprpr setting as a Boolean,
        ''' and overwrites qtyminta in memory with the remaining quantity. For example, 10 requested
        ''' and 4 processed shows 6. The resulting DefaultView is bound and also kept in Session for
        ''' sorting.
        ''' </summary>
        Private Sub UpdateViewgridPermintaanPembelian()
            Dim dtPermintaan As DataTable
            Dim reminderQty As Double = 0
            Dim qty As Double = 0
            Dim rows() As DataRow
            Dim tbl As New permintaanDT
            With tbl
                ' SelectedItem is Nothing when the warehouse list is empty, and reading its Value
                ' then throws.
                .KdGudang = New System.Data.SqlTypes.SqlString(ddlGudang.SelectedItem.Value)
            End With
            dtPermintaan = tbl.SelectByKdGudang(CBool(GetSettingParameter("apprpr", "FM_")))
            rows = dtPermintaan.Select()
            If rows.Length > 0 Then
                For row As Integer = 1 To rows.Length
                    reminderQty = CDbl(rows(row - 1).Item("qtyminta"))
                    qty = CDbl(rows(row - 1).Item("qtyproses"))
                    rows(row - 1).Item("qtyminta") = reminderQty - qty
                Next row
            End If
            gridPermintaanPembelian.DataSource = dtPermintaan.DefaultView
            gridPermintaanPembelian.DataBind()
            ' BindDataGrid sorts this cached view, so the grid can be re-sorted without querying
            ' again.
            Session("DictatedDV") = dtPermintaan.DefaultView
        End Sub

        ''' <summary>
        ''' Records the text box quantity of each row ticked for PO through UpdateQtyProses, then
        ''' reloads the grid. A non-positive or non-numeric quantity throws before anything is
        ''' written.
        ''' </summary>
        Private Sub UpdateQtyProses()
            Dim row As Integer = 0
            Dim sb As New StringBuilder
            Dim tmptbl As DataTable = createTmpTable()
            For Each myItems As DataGridItem In gridPermintaanPembelian.Items
                Dim chkPO As CheckBox = CType(myItems.FindControl("_chkPO"), CheckBox)
                Dim lblCounter As Label = CType(myItems.FindControl("_lblCounter"), Label)
                Dim lblNoMinta As Label = CType(myItems.FindControl("_lblNoMinta"), Label)
                Dim lblKodeBrg As Label = CType(myItems.FindControl("_lblKdBarang"), Label)
                Dim txtQtyMinta As TextBox = CType(myItems.FindControl("txtQtyMinta"), TextBox)
                Dim newRows As DataRow
                If chkPO.Checked Then
                    row += 1

                    newRows = tmptbl.NewRow
                    newRows("nominta") = Trim(lblNoMinta.Text)
                    newRows("counter") = Trim(lblCounter.Text)
                    newRows("kdbarang") = Trim(lblKodeBrg.Text)
                    If CDbl(Trim(txtQtyMinta.Text)) > 0 Then
                        newRows("qtyproses") = CDbl(Trim(txtQtyMinta.Text))
                    Else
                        Throw New Exception("Qty. Pesan harus lebih besar dari 0 !")
                    End If
                    tmptbl.Rows.Add(newRows)

                End If
            Next
            Dim del As New permintaanDT
            del.UpdateQtyProses(tmptbl)
            del.Dispose()
            del = Nothing

            UpdateViewgridPermintaanPembelian()

        End Sub

        ''' <summary>
        ''' Returns the trimmed text, or an empty string for whitespace; a null argument throws on
        ''' Trim.
        ''' </summary>
        Public Function applysupplier(ByVal _supplier As String) As String
            Dim retval As String = String.Empty
            If _supplier.Trim.Length > 0 Then
                retval = _supplier.Trim
            Else
                retval = String.Empty
            End If
            Return retval
        End Function

#Region "Sort Grid"
        ''' <summary>
        ''' Clicking the same column again flips between asc and desc, and a new column starts at
        ''' asc. The state lives in Session under SortExp and SortDir.
        ''' </summary>
        Private Sub gridPermintaanPembelian_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridPermintaanPembelian.SortCommand
            Dim sortExp As String = CType(Session("SortExp"), String)
            Dim sortDir As String = CType(Session("SortDir"), String)

            If sortExp <> e.SortExpression Then
                sortExp = e.SortExpression
                sortDir = "asc"
            Else
                If sortDir = "asc" Then
                    sortDir = "desc"
                Else
                    sortDir = "asc"
                End If
            End If

            Session("SortExp") = sortExp
            Session("SortDir") = sortDir

            BindDataGrid(sortExp & " " & sortDir)
        End Sub

        ''' <summary>
        ''' Depends on Session("DictatedDV") having been filled by
        ''' UpdateViewgridPermintaanPembelian. The sort is applied to the cached view, so the grid
        ''' shows the data as last loaded, with remaining quantities already computed.
        ''' </summary>
        Private Sub BindDataGrid(ByVal sortExpression As String)
            Dim dv As DataView = CType(Session("DictatedDV"), DataView)

            If sortExpression.Length > 0 Then
                dv.Sort = sortExpression
                Session("DictatedDV") = dv
            End If

            gridPermintaanPembelian.DataSource = dv
            gridPermintaanPembelian.DataBind()
        End Sub

#End Region
#End Region

    End Class
End Namespace
