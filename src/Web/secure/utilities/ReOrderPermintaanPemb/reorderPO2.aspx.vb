' Builds a reorder screen for one warehouse and turns the items the user ticks into purchase
' orders, one per supplier. On each postback Page_Load rebuilds one user control per location of
' the chosen warehouse through _buildList, so the grids exist again before the button handlers
' read their checkboxes and quantities. The "ropdinamis" setting picks, in both _buildList and
' btnGeneratedPO_Click, whether ProsesROP data with its list control or reorderPO data with its
' control is used, and both places must agree for the control casts to hold. btnGeneratedPO_Click
' groups ticked rows by supplier, SumByKodeBrg merges repeated items, and reorderPO.Insert saves
' each group, while ProsesROP runs the previous month's calculation.
Imports System.Text
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Web.UI.WebControls
Imports DRAVANIX.Common
Imports DRAVANIX.BussinessRules
Imports DRAVANIX.Common.Modules
Imports DRAVANIX.Web.UserControls
Imports DRAVANIX.Web.secure.transaksi


Namespace Web.secure.utilities.ReOrderPermintaanPemb
    Public Class reorderPO2
        Inherits PageBase

        ''' <summary>
        ''' Container for the per-location user controls, one child per location in the order of the
        ''' location table; btnGeneratedPO_Click casts every child to the list control type chosen
        ''' by the setting.
        ''' </summary>
        Protected WithEvents List As Panel
        Protected WithEvents ddlGudang As DropDownList
        Protected WithEvents btnHitungReorder As Button
        Protected WithEvents btnGeneratedPO As Button
        Protected WithEvents lblTgl As Label
        Protected WithEvents btnDone As Button
        Protected WithEvents lblMessage As Label
        Protected WithEvents pnlGrid As Panel
        Protected WithEvents pnlMesage As Panel
        Protected WithEvents btnProsesROP As Button

        Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
            Dim sb As New StringBuilder
            ' The openpo function opens the purchase order page in a new window with the PO number
            ' as its id; the success links written by btnGeneratedPO_Click call it.
            sb.Append("<script language=JavaScript> function openpo(querystring){" & Environment.NewLine)
            sb.Append("var url = '" & PageBase.UrlBase & "/secure/transaksi/Farmasi/Pembelian/PurchaseOrder/po.aspx?id='+querystring;" & Environment.NewLine)
            sb.Append("var hwnd = window.open(url, '_blank', 'status=yes,toolbar=no,menubar=no,location=no,resizable=yes,scrollbars=yes');}<" & "/" & "script>")

            ' Registering under a fixed key sends the block only once, even though Page_Load runs
            ' on every request.
            If Not Page.IsClientScriptBlockRegistered("openpo") Then
                Page.RegisterClientScriptBlock("openpo", sb.ToString)
            End If


            'cek hak akses
            If Not Me("B063") Then
                ' Users without the "B063" right get an exception instead of the page; the check
                ' runs on postbacks too.
                Throw New Exception(CommonFunction.MSG_ACCESS_DENIED)
            End If

            ' First visit only: PO generation stays disabled until btnHitungReorder has built the
            ' grids, and lblTgl holds the day as dd-MM-yyyy, the same pattern btnGeneratedPO_Click
            ' parses back as the PO date.
            If Not IsPostBack Then
                btnGeneratedPO.Enabled = False
                SetDropDownLisToGudang(ddlGudang, False)
                lblTgl.Text = DateTime.Now.ToString("dd-MM-yyyy")


                ShowPanel(pnlGrid, True)
                ShowPanel(pnlMesage, False)
            Else
                ' Dynamic controls are not kept between requests, so they are rebuilt on every
                ' postback before the click handlers run; without this List would be empty and
                ' btnGeneratedPO_Click would find no ticked rows. IDs and order must match the
                ' previous render for posted values to land in the right rows.
                _buildList()
            End If
        End Sub

        ''' <summary>
        ''' Fills List with one section per location of the selected warehouse, each holding a grid
        ''' of that location's rows, a header with the location code and name, and a footer with the
        ''' row count.
        ''' </summary>
        Private Sub _buildList()
            ' With no warehouse selected the list is left as it is.
            If ddlGudang.SelectedItem Is Nothing Then
                Exit Sub
            End If

            Dim lk As New BussinessRules.Lokasi()
            Dim kdgudang As String = Trim(ddlGudang.SelectedItem.Value)

            lk.KdGudang = New SqlString(kdgudang)
            Dim data_lk As DataTable = lk.SelectByKdGudang
            ' Setting "1" shows ProsesROP figures for the previous month; any other value shows
            ' reorderPO data.
            If GetSettingParameter("ropdinamis", DRAVANIX.Common.HisConfiguration.AppId) = "1" Then
                Dim rop As New BussinessRules.ProsesROP()
                Dim YearMonth As String
                Dim prevMonth As Integer
                Dim prevYear As Integer

                rop.Kdgudang = New SqlString(kdgudang)

                ' January wraps to December of the year before; any other month just steps back
                ' one, e.g. month 5 gives month 4 of the same year.
                If CInt(Format(Now, "MM")) = 1 Then
                    prevMonth = 12
                    prevYear = Year(Now) - 1
                Else
                    prevMonth = CInt(Format(Now, "MM")) - 1
                    prevYear = Year(Now)
                End If

                ' YearMonth is the year, padded to at least three digits, followed by a two-digit
                ' month, e.g. prevMonth 4 adds "04"; the same string goes to DayLengthInMonth.
                YearMonth = Format(prevYear, "#000") & Format(prevMonth, "00")
                rop.YearMonth = New SqlString(Trim(YearMonth))
                rop.DayLength = CommonFunction.DayLengthInMonth(YearMonth)
                Dim data_rop As DataTable = rop.SelectByKdGudang()


                Dim lkcount As Integer = data_lk.Rows.Count
                ' Cleared before adding so a second build within one request, as after
                ' btnHitungReorder, does not stack another set of sections.
                List.Controls.Clear()

                If lkcount > 0 Then
                    Dim v As Integer
                    For v = 0 To lkcount - 1
                        Dim StockItemsList As ProsesROP_List = New ProsesROP_List
                        StockItemsList = CType(Me.LoadControl("~/Web/ProsesROP_List.ascx"), ProsesROP_List)
                        List.Controls.Add(StockItemsList)

                        Dim lokasi As DataRow = data_lk.Rows.Item(v)
                        ' Each section shows only the rows whose KDLokasi equals this location's
                        ' code, sorted by nmbarang; a location with no rows still gets an empty
                        ' section and a count of 0.
                        Dim dvLokasi As DataView = New DataView(data_rop, "KDLokasi='" & CStr(lokasi.Item("KDLokasi")) & "'", "nmbarang", DataViewRowState.CurrentRows)

                        Dim section As DataGrid
                        Dim sectionHeaderCaptionKodeLokasi As Label
                        Dim sectionHeaderCaptionNamaLokasi As Label
                        Dim sectionFooterCaption As Label

                        ' IDs section0, section1 and so on keep the children's names the same from
                        ' one build to the next, which the posted checkbox and text values depend
                        ' on.
                        StockItemsList.ID = "section" & CStr(v)
                        sectionHeaderCaptionKodeLokasi = CType(StockItemsList.FindControl("SectionHeaderCaption_KodeLokasi"), Label)
                        sectionHeaderCaptionNamaLokasi = CType(StockItemsList.FindControl("SectionHeaderCaption_NamaLokasi"), Label)
                        section = CType(StockItemsList.FindControl("gridReorderPO"), DataGrid)

                        sectionHeaderCaptionKodeLokasi.Text = CStr(lokasi.Item("kdLokasi")).Trim
                        sectionHeaderCaptionNamaLokasi.Text = CStr(lokasi.Item("nmLokasi")).Trim

                        ' Handlers added with AddHandler are not remembered across requests, so
                        ' the hookup is repeated on every build and must come before DataBind
                        ' raises ItemCreated.
                        AddHandler section.ItemCreated, AddressOf Me.gridReorderPO_ItemCreated
                        section.DataSource = dvLokasi
                        section.DataBind()
                        sectionFooterCaption = CType(StockItemsList.FindControl("SectionFooterCaption"), Label)
                        sectionFooterCaption.Text = "Jumlah item barang: " & CStr(dvLokasi.Count()) & " item"
                    Next
                End If

                lk.Dispose()
                lk = Nothing
            Else
                ' Same layout as the branch above, but with reorderPO rows and the reorderpo2_List
                ' control.
                Dim reorder As New BussinessRules.reorderPO
                reorder.Kdgudang = New SqlString(kdgudang)

                Dim data_reorder As DataTable = reorder.SelectByKdGudang()
                Dim lkcount As Integer = data_lk.Rows.Count
                List.Controls.Clear()

                If lkcount > 0 Then
                    Dim v As Integer
                    For v = 0 To lkcount - 1
                        Dim StockItemsList As reorderpo2_List = New reorderpo2_List
                        StockItemsList = CType(Me.LoadControl("~/Web/reorderpo2_List.ascx"), reorderpo2_List)
                        List.Controls.Add(StockItemsList)

                        Dim lokasi As DataRow = data_lk.Rows.Item(v)
                        Dim dvLokasi As DataView = New DataView(data_reorder, "KDLokasi='" & CStr(lokasi.Item("KDLokasi")) & "'", "nmbarang", DataViewRowState.CurrentRows)

                        Dim section As DataGrid
                        Dim sectionHeaderCaptionKodeLokasi As Label
                        Dim sectionHeaderCaptionNamaLokasi As Label
                        Dim sectionFooterCaption As Label

                        StockItemsList.ID = "section" & CStr(v)
                        sectionHeaderCaptionKodeLokasi = CType(StockItemsList.FindControl("SectionHeaderCaption_KodeLokasi"), Label)
                        sectionHeaderCaptionNamaLokasi = CType(StockItemsList.FindControl("SectionHeaderCaption_NamaLokasi"), Label)
                        section = CType(StockItemsList.FindControl("gridReorderPO"), DataGrid)

                        sectionHeaderCaptionKodeLokasi.Text = CStr(lokasi.Item("kdLokasi")).Trim
                        sectionHeaderCaptionNamaLokasi.Text = CStr(lokasi.Item("nmLokasi")).Trim

                        AddHandler section.ItemCreated, AddressOf Me.gridReorderPO_ItemCreated
                        section.DataSource = dvLokasi
                        section.DataBind()
                        sectionFooterCaption = CType(StockItemsList.FindControl("SectionFooterCaption"), Label)
                        sectionFooterCaption.Text = "Jumlah item barang: " & CStr(dvLokasi.Count()) & " item"
                    Next
                End If

                lk.Dispose()
                lk = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Adds client-side click handlers to each data row: the checkbox calls colorRow and the
        ''' supplier box calls _sdSupplierropo. Header, footer and other item types are skipped.
        ''' </summary>
        Private Sub gridReorderPO_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
            If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
                Dim _chkPesan As CheckBox = CType(e.Item.FindControl("_chkPesan"), CheckBox)
                Dim txtPBF As TextBox = CType(e.Item.FindControl("txtPBF"), TextBox)

                _chkPesan.Attributes.Add("OnClick", "javascript:colorRow(this);")
                txtPBF.Attributes.Add("OnClick", "javascript:_sdSupplierropo(this)")
            End If
        End Sub

        Private Sub ddlGudang_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlGudang.SelectedIndexChanged
            ' Page_Load has already rebuilt the list for this postback; clearing it here drops the
            ' previous warehouse's rows, and btnHitungReorder must be pressed again before PO
            ' generation is enabled.
            List.Controls.Clear()
            btnGeneratedPO.Enabled = False
        End Sub

        Private Sub btnHitungReorder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHitungReorder.Click
            ' Builds again after Page_Load's rebuild so the grids show fresh data for the
            ' warehouse now selected, then allows PO generation.
            _buildList()
            btnGeneratedPO.Enabled = True
        End Sub


        Private Sub btnProsesROP_Click(sender As Object, e As System.EventArgs) Handles btnProsesROP.Click
            ProsesROP()
        End Sub

        ''' <summary>
        ''' Gathers every ticked row from all sections into dtb, then makes one purchase order per
        ''' supplier code and reports each result in lblMessage. With nothing ticked no order is
        ''' made and the grid panel stays visible.
        ''' </summary>
        Private Sub btnGeneratedPO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGeneratedPO.Click
            Dim idx As Integer = 0
            Dim totalItemSelected As Integer = 0
            Dim dtb As DataTable = createTmpTable()

            Dim s As New StringBuilder


            While idx < List.Controls.Count
                If GetSettingParameter("ropdinamis", DRAVANIX.Common.HisConfiguration.AppId) = "1" Then
                    Dim stockItemsList As ProsesROP_List = CType(List.Controls.Item(idx), ProsesROP_List)
                    Dim grid As DataGrid = CType(stockItemsList.FindControl("gridReorderPO"), DataGrid)
                    Dim i As DataGridItem
                    For Each i In grid.Items
                        Dim checkBox As CheckBox = CType(i.FindControl("_chkPesan"), CheckBox)
                        Dim txtQtyPesan As TextBox = CType(i.FindControl("txtQtyPesan"), TextBox)
                        Dim lblSatuanBsr As Label = CType(i.FindControl("_lblSatuanBsr"), Label)
                        Dim lblFaktor As Label = CType(i.FindControl("_lblFaktor"), Label)
                        Dim txtPBF As TextBox = CType(i.FindControl("txtPBF"), TextBox)

                        If checkBox.Checked Then
                            totalItemSelected += 1

                            Dim dr As DataRow = dtb.NewRow
                            ' The item code comes from the grid's DataKeys at this row's index;
                            ' quantity and factor go through CDbl, so text that is not a number
                            ' throws.
                            dr.Item("kodeBrg") = CStr(grid.DataKeys(i.ItemIndex))
                            dr.Item("qtyPesan") = CDbl(txtQtyPesan.Text)
                            dr.Item("satuanBsr") = lblSatuanBsr.Text
                            dr.Item("faktor") = CDbl(lblFaktor.Text)
                            ' The supplier code is the bracketed part of the text box, or an empty
                            ' string when there is none, so such rows group together under an
                            ' empty code.
                            dr.Item("pbf") = GetSupplierID(txtPBF.Text)
                            dtb.Rows.Add(dr)
                        End If
                    Next
                Else
                    Dim stockItemsList As reorderpo2_List = CType(List.Controls.Item(idx), reorderpo2_List)
                    Dim grid As DataGrid = CType(stockItemsList.FindControl("gridReorderPO"), DataGrid)
                    Dim i As DataGridItem
                    For Each i In grid.Items
                        Dim checkBox As CheckBox = CType(i.FindControl("_chkPesan"), CheckBox)
                        Dim txtQtyPesan As TextBox = CType(i.FindControl("txtQtyPesan"), TextBox)
                        Dim lblSatuanBsr As Label = CType(i.FindControl("_lblSatuanBsr"), Label)
                        Dim lblFaktor As Label = CType(i.FindControl("_lblFaktor"), Label)
                        Dim txtPBF As TextBox = CType(i.FindControl("txtPBF"), TextBox)

                        If checkBox.Checked Then
                            totalItemSelected += 1

                            Dim dr As DataRow = dtb.NewRow
                            dr.Item("kodeBrg") = CStr(grid.DataKeys(i.ItemIndex))
                            dr.Item("qtyPesan") = CDbl(txtQtyPesan.Text)
                            dr.Item("satuanBsr") = lblSatuanBsr.Text
                            dr.Item("faktor") = CDbl(lblFaktor.Text)
                            dr.Item("pbf") = GetSupplierID(txtPBF.Text)
                            dtb.Rows.Add(dr)
                        End If
                    Next
                End If

                idx += 1
            End While


            If dtb.Rows.Count > 0 Then
                Dim i As Integer = 0
                Dim oldpbf As String = ""

                Dim dv As DataView = dtb.DefaultView
                ' Sorting by pbf puts all rows of one supplier next to each other, which the loop
                ' below needs to cut groups.
                dv.Sort = "pbf ASC"

                ' Each outer pass copies one supplier's run into tmp. The inner loop stops on the
                ' first row of another supplier or past the end and steps i back, leaving i on the
                ' group's last row; the i += 1 below moves to the next group. E.g. pbf A, A, B:
                ' rows 0 and 1 fill the first tmp, i ends at 1 then 2; row 2 forms the second tmp
                ' and i ends at 3.
                While i < dv.Count
                    oldpbf = CStr(dv.Item(i).Item("pbf"))
                    Dim tmp As DataTable = createTmpTable()
                    Dim drfix As DataRow

                    While True
                        If i < dv.Count Then
                            If oldpbf <> CStr(dv.Item(i).Item("pbf")) Then    'mengecek perubahan PBF
                                i -= 1
                                Exit While
                            End If
                        Else
                            i -= 1
                            Exit While
                        End If

                        drfix = tmp.NewRow
                        drfix.Item("kodeBrg") = CStr(dv.Item(i).Item("kodeBrg"))
                        drfix.Item("qtyPesan") = CDbl(dv.Item(i).Item("qtyPesan"))
                        drfix.Item("satuanBsr") = CStr(dv.Item(i).Item("satuanBsr"))
                        drfix.Item("faktor") = CDbl(dv.Item(i).Item("faktor"))
                        drfix.Item("pbf") = CStr(dv.Item(i).Item("pbf"))
                        tmp.Rows.Add(drfix)

                        i += 1
                    End While
                    '**
                    '** kemudian rubah dari struktur di atas menjadi struktur
                    '** KodeBrg    QtyPesan    SatuanBsr   PBF 
                    '** 001         3          box         1
                    '** 002         5          box 		    1
                    '** 003         2          box 	    	1
                    '**
                    '** sehingga akumulasi pemesanan barang yang mempunyai 
                    '** PBF yang sama dapat dikalkulasi
                    '**
                    If tmp.Rows.Count > 0 Then
                        ' Merges repeated item codes, such as the same item ticked in two
                        ' locations, into one line before saving.
                        Dim tmpSum As DataTable = SumByKodeBrg(tmp)
                        Dim reorder As New BussinessRules.reorderPO()

                        ' A failed insert adds the exception text for this supplier and the loop
                        ' goes on with the next supplier.
                        If Not reorder.Insert(tmpSum, CommonFunction.CDate(lblTgl.Text, "dd-MM-yyyy"), LoggedOnUserID) Then
                            s.AppendFormat("Update statement failed<br />")
                            s.Append("<br />")
                            s.Append("Exception reported by the function: <br />" & reorder.Exception.ToString & "<br /><br />")
                        Else
                            ' The link calls the openpo script registered in Page_Load with the
                            ' new PO number.
                            s.AppendFormat("<img src='/qislib/images/BD21298_.gif' />&nbsp; Proses Pembuatan PO Otomatis selesai. SupplierID: <b>{0}</b> No. Bukti PO baru: <a href=JavaScript:openpo('{1}')><B>{1}</B></a><br />", oldpbf, reorder.NewPONumber)
                        End If
                    End If

                    i += 1
                End While

                lblMessage.Text = s.ToString
                ' The results replace the grid until btnDone restores the start screen.
                ShowPanel(pnlGrid, False)
                ShowPanel(pnlMesage, True)
            End If
        End Sub

        ''' <summary>
        ''' Returns one row per kodeBrg with qtyPesan summed over that code's rows, using the same
        ''' run-cutting loop as btnGeneratedPO_Click on a view sorted by kodebrg. After the inner
        ''' loop i points at the run's last row, so satuanBsr, faktor and pbf come from that row.
        ''' E.g. 001 qty 3, 001 qty 2, 002 qty 5 give 001 qty 5 and 002 qty 5. An empty table gives
        ''' an empty result.
        ''' </summary>
        Private Function SumByKodeBrg(ByVal tbl As DataTable) As DataTable
            Dim tmp As DataTable = createTmpTable()

            If tbl.Rows.Count > 0 Then
                Dim i As Integer = 0
                Dim oldKodeBrg As String
                Dim QtyPsn As Double = 0

                Dim dv As DataView = tbl.DefaultView
                dv.Sort = "kodebrg ASC"

                While i < dv.Count
                    oldKodeBrg = CStr(dv.Item(i).Item("kodeBrg"))
                    QtyPsn = 0

                    While True
                        If i < dv.Count Then
                            If oldKodeBrg <> CStr(dv.Item(i).Item("kodeBrg")) Then    'mengecek perubahan kodebrg
                                i -= 1
                                Exit While
                            End If
                        Else
                            i -= 1
                            Exit While
                        End If

                        QtyPsn += CDbl(dv.Item(i).Item("qtyPesan"))
                        i += 1
                    End While


                    Dim dr As DataRow
                    dr = tmp.NewRow
                    dr.Item("kodeBrg") = CStr(dv.Item(i).Item("kodeBrg"))
                    dr.Item("qtyPesan") = QtyPsn
                    dr.Item("satuanBsr") = CStr(dv.Item(i).Item("satuanBsr"))
                    dr.Item("faktor") = CDbl(dv.Item(i).Item("faktor"))
                    dr.Item("pbf") = CStr(dv.Item(i).Item("pbf"))
                    tmp.Rows.Add(dr)

                    i += 1
                End While
            End If

            Return tmp
        End Function


        ''' <summary>
        ''' Schema shared by the collected rows, each supplier group and the summed table handed to
        ''' reorderPO.Insert; the column names must match the ones the row code in this class writes
        ''' and reads.
        ''' </summary>
        Private Function createTmpTable() As DataTable
            Dim tmp As New DataTable
            With tmp
                .Columns.Add("kodeBrg", Type.GetType("System.String"))
                .Columns.Add("qtyPesan", Type.GetType("System.Double"))
                .Columns.Add("satuanBsr", Type.GetType("System.String"))
                .Columns.Add("faktor", Type.GetType("System.Double"))
                .Columns.Add("pbf", Type.GetType("System.String"))
            End With

            Return tmp
        End Function

        ''' <summary>
        ''' Returns the text between the first "[" and the next "]", e.g. "Name [S01]" gives "S01".
        ''' Text without "[" has no element at index 1 and gives an empty string.
        ''' </summary>
        Private Function GetSupplierID(ByVal [string] As String) As String
            Dim s As String = Trim([string])
            Dim words As String() = s.Split(New Char() {"["c, "]"c})
            If words.Length < 2 Then Return String.Empty
            Return words(1)
        End Function

        ''' <summary>
        ''' Puts the page back to its first-visit state: no sections, PO generation disabled,
        ''' warehouse list reloaded, today's date in lblTgl and the grid panel shown.
        ''' </summary>
        Private Sub btnDone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDone.Click
            If List.Controls IsNot Nothing Then
                List.Controls.Clear()
            End If
            btnGeneratedPO.Enabled = False
            SetDropDownLisToGudang(ddlGudang, False)
            lblTgl.Text = DateTime.Now.ToString("dd-MM-yyyy")
            ShowPanel(pnlGrid, True)
            ShowPanel(pnlMesage, False)
        End Sub


        ''' <summary>
        ''' Runs the previous month's calculation for the selected warehouse through
        ''' SelectByMonthYear, recording the current time and user. The month is worked out as in
        ''' _buildList. Only a True result shows the finished message with the month's name; on
        ''' False the screen stays unchanged.
        ''' </summary>
        Private Sub ProsesROP()
            Dim rop As New BussinessRules.ProsesROP()

            Dim kdgudang As String = Trim(ddlGudang.SelectedItem.Value)
            Dim YearMonth As String
            Dim prevMonth As Integer
            Dim prevYear As Integer

            If CInt(Format(Now, "MM")) = 1 Then
                prevMonth = 12
                prevYear = Year(Now) - 1
            Else
                prevMonth = CInt(Format(Now, "MM")) - 1
                prevYear = Year(Now)
            End If

            YearMonth = Format(prevYear, "#000") & Format(prevMonth, "00")

            rop.Kdgudang = New SqlString(kdgudang)
            rop.YearMonth = New SqlString(Trim(YearMonth))
            rop.DayLength = CommonFunction.DayLengthInMonth(YearMonth)
            rop.Lupdate = New SqlDateTime(DateTime.Now)
            rop.Updater = New SqlString(Trim(LoggedOnUserID))
            If rop.SelectByMonthYear() = True Then
                lblMessage.Text = "Proses Pemakaian rata - rata untuk bulan " & CommonFunction.GetMonthName(prevMonth) & " selesai. Klik Done untuk kembali ke layar ReOrder Pemesanan Barang"
                ShowPanel(pnlGrid, False)
                ShowPanel(pnlMesage, True)
            End If
        End Sub

    End Class
End Namespace
