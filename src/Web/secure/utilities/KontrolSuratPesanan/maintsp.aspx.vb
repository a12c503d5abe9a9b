' Lists order lines in a DataGrid and lets the user tick lines to either turn them into new
' purchase orders or close them. Page_Load checks access to MODULE_ID and, on first load, binds
' the grid through UpdateViewgridMaintSP, which also keeps the filtered view in session for
' sorting. btnGeneratedPO_Click collects the ticked rows and groups them per supplier. It merges
' each supplier's lines per item through SumByKodeBrg and inserts one PO per supplier. It then
' unticks the lines of suppliers whose insert failed and calls UpdateSP. UpdateSP reads the ticked
' checkboxes straight from the grid items, so it must run before anything rebinds the grid, and it
' rebinds the grid itself when it finishes.
#Region "Imports"
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Collections.Generic
Imports System.Math
Imports System.Text
Imports System.Web.UI.WebControls
Imports Microsoft.VisualBasic
Imports DRAVANIX.Common
Imports DRAVANIX.BussinessRules
Imports DRAVANIX.Web.UI

#End Region

Namespace Web.secure.utilities.KontrolSuratPesanan
''' <summary>
''' PageBase supplies UrlBase, LoggedOnUserID, LoggedOnUserGroupID and the default indexer that
''' Page_Load uses with MODULE_ID for the access check.
''' </summary>
Public Class maintsp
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

#Region " Constanta "

    ''' <summary>
    ''' Used both as the key for the access check and, trimmed, as the toolbar MenuID.
    ''' </summary>
    Private MODULE_ID As String = "82204"

#End Region

#Region "Page Event Handler"

    ''' <summary>
    ''' The script registration, the age-filter panel visibility and the access check run on every
    ''' request; the setup below the postback exit runs only on first load.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim sb As New StringBuilder

        ' Defines the client function openpo, which opens the PO page for a given id in a new
        ' window; the success links built in btnGeneratedPO_Click call it.
        sb.Append("<script language=JavaScript> function openpo(querystring){" & System.Environment.NewLine)
        sb.Append("var url = '" & MyBase.UrlBase & "/secure/transaksi/Farmasi/Pembelian/PurchaseOrder/po.aspx?id='+querystring;" & System.Environment.NewLine)
        sb.Append("var hwnd = window.open(url, '_new', 'status=yes,toolbar=no,menubar=no,location=no,resizable=yes,scrollbars=yes');}<")
        sb.Append("/")
        sb.Append("script>")


        ' The block is registered under the key "openpo" only when it is not already registered,
        ' so the function is emitted once per page.
        If Not Page.IsClientScriptBlockRegistered("openpo") Then
            '//Call Javascript function
            Page.RegisterClientScriptBlock("openpo", sb.ToString)
        End If


        Dim state As New DRAVANIX.Common.SetVar
        ' The FM_TglExpiredPO setting also decides whether UpdateViewgridMaintSP applies the age
        ' filter and whether ItemCreated highlights rows.
        Me.pnlFilterUmurPO.Visible = state.GetValue("FM_TglExpiredPO", "FM_")

        ' Because this check comes before the postback exit, every button click is checked too; a
        ' denied user gets an exception instead of the page.
        If Not Me(MODULE_ID) Then
            Throw New Exception("ACCESS DENIED<br/>You might not have permission to view this directory or page.<br/>If you believe you should be able to view this directory or page, please contact your System Administrator.")
        End If

        ' On postback the grid is rebuilt from view state, so the checkbox ticks survive until a
        ' click handler reads them.
        If IsPostBack Then Exit Sub


        CSSToolbar.UserGroupID = MyBase.LoggedOnUserGroupID
        CSSToolbar.MenuID = MODULE_ID.Trim

        setToolbarVisibleButton()

        setToolbarVisibleButton()

        ' btnGeneratedPO_Click parses this text back with the same dd-MM-yyyy format and uses it
        ' as the PO date.
        Me.lblTgl.Text = DateTime.Now.ToString("dd-MM-yyyy")

        CommonFunction.ShowPanel(Me.pnlGrid, True)
        CommonFunction.ShowPanel(Me.pnlMessage, False)

        ' Both buttons run the client function konfirmasi first; a false return cancels the
        ' postback.
        Me.btnGeneratedPO.Attributes.Add("onclick", "return konfirmasi()")
        Me.btnClosePO.Attributes.Add("onclick", "return konfirmasi()")
        ' The status list must be filled before UpdateViewgridMaintSP, because that method reads
        ' its SelectedItem.
        CommonFunction.SetDropDownLisToStdData(Me.ddlStatusPO, "STATUSPO", False)

        UpdateViewgridMaintSP()
        DataBind()
    End Sub

    ''' <summary>
    ''' Hides the toolbar buttons this page does not handle; New stays visible and acts as a
    ''' refresh.
    ''' </summary>
    Private Sub setToolbarVisibleButton()
        With CSSToolbar
            .VisibleButton(CSSToolbarItem.tidPrint) = False
            .VisibleButton(CSSToolbarItem.tidVoid) = False
            .VisibleButton(CSSToolbarItem.tidDelete) = False
            .VisibleButton(CSSToolbarItem.tidNext) = False
            .VisibleButton(CSSToolbarItem.tidPrevious) = False
            .VisibleButton(CSSToolbarItem.tidApprove) = False
            .VisibleButton(CSSToolbarItem.tidSave) = False
        End With
    End Sub

    ''' <summary>
    ''' Only New is handled; it rebinds the grid with no age filter, because UmurPO defaults to 0.
    ''' </summary>
    Private Sub mdlToolbar_commandBarClick(ByVal sender As Object, ByVal e As CSSToolbarItem) Handles CSSToolbar.CSSToolbarItemClick


        Select Case e

            Case CSSToolbarItem.tidNew

                '//Bind data to grid
                UpdateViewgridMaintSP()

        End Select

    End Sub

#End Region

#Region "Event Handler"

    ''' <summary>
    ''' Returns from the message panel to the grid and reloads the rows, which also clears all
    ''' ticks.
    ''' </summary>
    Private Sub btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDone.Click

        CommonFunction.ShowPanel(Me.pnlGrid, True)
        CommonFunction.ShowPanel(Me.pnlMessage, False)

        Me.CSSToolbar.Visible = True
        Me.gridMaintSP.Visible = True
        setToolbarVisibleButton()


        UpdateViewgridMaintSP()
        DataBind()
    End Sub

    ''' <summary>
    ''' Closes the ticked lines without creating a PO; UpdateSP throws when nothing is ticked.
    ''' </summary>
    Private Sub btnClosePO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClosePO.Click

        UpdateSP()

    End Sub

    ''' <summary>
    ''' Collects the ticked rows, then creates one PO per supplier and closes the lines whose
    ''' supplier got a PO. Results and errors for each supplier are gathered in sb and shown in the
    ''' message panel.
    ''' </summary>
    Private Sub btnGeneratedPO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGeneratedPO.Click
        Dim dgItem As DataGridItem
        Dim i As Integer = 0
        Dim sb As New StringBuilder

        Dim tblPO As DataTable = createTmpTablePO()
        Dim failedPbf As New List(Of String)
        Dim anyPO As Boolean = False
        Dim cBoxPesan, cBoxStsPaket As CheckBox
        Dim lblCounter, lblQtyOO, lblKdBarang, lblQtySisaBs, lblSatuan, lblFaktor As Label
        Dim lblHargaSat As Label
        Dim txtSuplier As TextBox
        Dim rowTblPO As DataRow

        For Each dgItem In gridMaintSP.Items
            cBoxPesan = DirectCast(dgItem.FindControl("_chkPesan"), CheckBox)
            lblCounter = DirectCast(dgItem.FindControl("_lblCounter"), Label)
            lblQtyOO = DirectCast(dgItem.FindControl("_lblNoMinta"), Label)
            txtSuplier = DirectCast(dgItem.FindControl("TxtSupplier"), TextBox)
            lblKdBarang = DirectCast(dgItem.FindControl("_lblKdBarang"), Label)
            lblQtySisaBs = DirectCast(dgItem.FindControl("_lblQtySisaBs"), Label)
            lblSatuan = DirectCast(dgItem.FindControl("_lblSatuan"), Label)
            lblFaktor = DirectCast(dgItem.FindControl("_lblFaktor"), Label)
            lblHargaSat = DirectCast(dgItem.FindControl("_lblHarga"), Label)

            If cBoxPesan.Checked = True Then

                CommonFunction.ShowPanel(Me.pnlGrid, False)
                CommonFunction.ShowPanel(Me.pnlMessage, True)

                Me.CSSToolbar.Visible = False
                Me.gridMaintSP.Visible = False

                i = i + 1
                rowTblPO = tblPO.NewRow

                rowTblPO("nominta") = Trim(lblQtyOO.Text)
                rowTblPO("counter") = Trim(lblCounter.Text)
                ' The supplier id is the text between brackets in the supplier box; for example,
                ' "Name [S01]" gives "S01".
                rowTblPO("pbf") = GetSupplierID(Trim(txtSuplier.Text))
                rowTblPO("kdbarang") = Trim(lblKdBarang.Text)
                ' CDbl throws on non-numeric label text, which ends the click before any PO is
                ' inserted.
                rowTblPO("qtyproses") = CDbl(Trim(lblQtySisaBs.Text))
                rowTblPO("satuan") = Trim(lblSatuan.Text)
                rowTblPO("faktor") = CDbl(Trim(lblFaktor.Text))
                rowTblPO("harga") = CDbl(Trim(lblHargaSat.Text))
                tblPO.Rows.Add(rowTblPO)
            End If
        Next

        ' With nothing ticked the method throws here, so the block below runs only when at least
        ' one row exists.
        If tblPO.Rows.Count = 0 Then
            Throw New Exception("Anda Belum memilih Item !")
        End If


        If tblPO.Rows.Count > 0 Then
            Dim cnt As Integer = 0
            Dim tskKode As String = ""
            Dim tblSummary As DataTable
            Dim tblDetail As DataTable
            Dim dv As DataView = tblPO.DefaultView
            ' Sorting by pbf puts each supplier's rows next to each other, so each group can be
            ' cut off where pbf changes. For example, pbf A, B, A sorts to A, A, B, which gives
            ' two groups.
            dv.Sort = "pbf ASC"

            While cnt < dv.Count

                tskKode = CStr(dv(cnt)("pbf"))

                '//Group the rows per supplier using the sorted dataview
                tblDetail = createTmpTablePO()
                ' Copies rows while pbf matches tskKode. On exit cnt is stepped back to the
                ' group's last row, and the increment at the end of the outer loop moves it to the
                ' next group's first row; for A, A, B, cnt leaves this loop at 1 and the next
                ' group starts at 2.
                While True
                    If cnt >= dv.Count Then
                        cnt -= 1
                        Exit While
                    ElseIf tskKode <> CStr(dv(cnt)("pbf")) Then
                        cnt -= 1
                        Exit While
                    End If

                    Dim rowTblDetail As DataRow = tblDetail.NewRow
                    rowTblDetail("pbf") = CStr(dv(cnt)("pbf"))
                    rowTblDetail("nominta") = CStr(dv(cnt)("nominta"))
                    rowTblDetail("counter") = CStr(dv(cnt)("counter"))
                    rowTblDetail("kdbarang") = CStr(dv(cnt)("kdbarang"))
                    rowTblDetail("qtyproses") = CDbl(dv(cnt)("qtyproses"))
                    rowTblDetail("satuan") = CStr(dv(cnt)("satuan"))
                    rowTblDetail("faktor") = CDbl(dv(cnt)("faktor"))
                    rowTblDetail("harga") = CDbl(dv(cnt)("harga"))
                    tblDetail.Rows.Add(rowTblDetail)
                    cnt += 1
                End While


                If tblDetail.Rows.Count > 0 Then

                    ' Merges this supplier's lines into one line per item code before the insert.
                    tblSummary = SumByKodeBrg(tblDetail)

                    Dim pur As New SuratPermintaan()
                    ' A failed insert is added to the message and its supplier is kept so its lines
                    ' stay open. The loop goes on with the next supplier.
                    If Not pur.Insert(tblSummary, CommonFunction.CDate(lblTgl.Text, "dd-MM-yyyy"), LoggedOnUserID) Then
                        ' A failed supplier id is remembered so its grid lines can be unticked and
                        ' stay open.
                        failedPbf.Add(tskKode)
                        sb.AppendFormat("Update statement failed<br />")
                        sb.Append("<br />")
                        sb.Append("Exception reported by the function: <br />" & pur.Exception.ToString & "<br /><br />")
                    Else
                        anyPO = True
                        ' The new PO number is shown as a link that calls openpo, registered in
                        ' Page_Load.
                        sb.AppendFormat("<img src='/qislib/images/info.png' />&nbsp; Proses Pembuatan PO Otomatis selesai. SupplierID: <b>{0}</b> No. Bukti PO baru: <a href=JavaScript:openpo('{1}')><B>{1}</B></a><br />", tskKode, pur.NewPONumber)
                    End If
                End If


                cnt += 1

            End While

            ' This must run before anything rebinds the grid, because UpdateSP reads the ticked
            ' checkboxes from the grid items. Lines of a supplier whose insert failed are unticked
            ' first, so only lines with a new PO are closed.
            For Each dgItem In gridMaintSP.Items
                cBoxPesan = DirectCast(dgItem.FindControl("_chkPesan"), CheckBox)
                txtSuplier = DirectCast(dgItem.FindControl("TxtSupplier"), TextBox)
                ' Uses the same bracket parsing as when the rows were collected, so the ids match
                ' those in failedPbf.
                If cBoxPesan.Checked AndAlso failedPbf.Contains(GetSupplierID(Trim(txtSuplier.Text))) Then
                    cBoxPesan.Checked = False
                End If
            Next
            ' When every insert failed, nothing is closed and the grid is not rebound; only the
            ' messages are shown.
            If anyPO Then
                UpdateSP()
            End If
            lblMessage.Text = sb.ToString()
            CommonFunction.ShowPanel(Me.pnlGrid, False)
            CommonFunction.ShowPanel(Me.pnlMessage, True)
        End If

    End Sub

    ''' <summary>
    ''' Splits on both bracket characters and returns the second piece; "Name [S01]" splits into
    ''' "Name ", "S01" and "", giving "S01". Text without "[" has only one piece, so the index
    ''' throws.
    ''' </summary>
    Private Function GetSupplierID(ByVal [string] As String) As String
        Dim s As String = Trim([string])
        Dim ss As String() = s.Split(New [Char]() {"["c, "]"c})
        Return ss(1)
    End Function


    ''' <summary>
    ''' Uses the same sorted-group walk as btnGeneratedPO_Click, but on kdbarang, and adds up
    ''' qtyproses for each item; for example, item X with 5 and 3 becomes one row with 8. The
    ''' counter column is left empty in the result.
    ''' </summary>
    Private Function SumByKodeBrg(ByVal tbl As DataTable) As DataTable
        Dim tblPO As DataTable = createTmpTablePO()
        If tbl.Rows.Count > 0 Then
            Dim cnt As Integer = 0
            Dim tskKode As String = ""
            Dim qty As Double = 0
            Dim dv As DataView = tbl.DefaultView
            dv.Sort = "kdbarang ASC"

            While cnt < dv.Count
                tskKode = CStr(dv(cnt)("kdbarang"))
                qty = 0
                While True
                    If cnt >= dv.Count Then
                        cnt -= 1
                        Exit While
                    ElseIf tskKode <> CStr(dv(cnt)("kdbarang")) Then
                        cnt -= 1
                        Exit While
                    End If
                    qty += CDbl(dv(cnt)("qtyproses"))
                    cnt += 1
                End While

                Dim rowTblDetail As DataRow = tblPO.NewRow
                ' After the inner loop cnt points at the group's last row, so satuan, faktor,
                ' nominta, pbf and harga come from that row.
                rowTblDetail("kdbarang") = CStr(dv(cnt)("kdbarang"))
                rowTblDetail("qtyproses") = qty
                rowTblDetail("satuan") = CStr(dv(cnt)("satuan"))
                rowTblDetail("faktor") = CDbl(dv(cnt)("faktor"))
                rowTblDetail("nominta") = CStr(dv(cnt)("nominta"))
                rowTblDetail("pbf") = CStr(dv(cnt)("pbf"))
                rowTblDetail("harga") = CDbl(dv(cnt)("harga"))
                tblPO.Rows.Add(rowTblDetail)
                cnt += 1
            End While
        End If

        Return tblPO

    End Function

    ''' <summary>
    ''' Non-empty text is parsed with CInt, which throws on non-numbers. The age only filters when
    ''' FM_TglExpiredPO is on and the value is above zero.
    ''' </summary>
    Private Sub btnUmurPO_Click(sender As Object, e As EventArgs) Handles btnUmurPO.Click
        If txtUmurPO.Text.Trim.Length > 0 Then
            UpdateViewgridMaintSP(CInt(txtUmurPO.Text.Trim))
        Else
            UpdateViewgridMaintSP()
        End If
    End Sub

#End Region

#Region "Grid Handel "

    ''' <summary>
    ''' ItemCreated also fires when items are rebuilt from view state on postback; DataItem is
    ''' Nothing then, so the highlight is applied only while binding.
    ''' </summary>
    Private Sub gridMaintSP_ItemCreated(sender As Object, e As DataGridItemEventArgs) Handles gridMaintSP.ItemCreated
        If e.Item.ItemType = ListItemType.Item _
           Or e.Item.ItemType = ListItemType.AlternatingItem Then
            Dim chkBox As CheckBox = _
                DirectCast(e.Item.FindControl("_chkPesan"), CheckBox)

            Dim txtSupplier As TextBox = _
                  DirectCast(e.Item.FindControl("TxtSupplier"), TextBox)


            '//Change Color Item Datagrid
            Dim state As New DRAVANIX.Common.SetVar
            If state.GetValue("FM_TglExpiredPO", "FM_") = True Then
                Dim rowView As DataRowView = DirectCast(e.Item.DataItem, DataRowView)
                If rowView IsNot Nothing Then
                    ' When the expiry setting is on, rows whose "checkbox" column is true get an
                    ' orange background.
                    If CBool(rowView("checkbox")) Then
                        e.Item.BackColor = System.Drawing.ColorTranslator.FromHtml("#ffd27a")
                    End If
                End If
            End If

            ' The client handlers are added on every item creation, so they are present after
            ' postbacks as well.
            chkBox.Attributes.Add("OnClick", "javascript:colorRow(this);")
            txtSupplier.Attributes.Add("OnClick", "javascript:_sdSupplierropo(this)")

        End If
    End Sub

    ''' <summary>
    ''' Because the parameter is ByRef, the caller's variable is replaced by a new table with the
    ''' nopesan, counter and kdbarang string columns that UpdateStatusPesanan receives.
    ''' </summary>
    Private Sub createTmpTable(ByRef tbl As DataTable)
        tbl = New DataTable()
        With tbl
            .Columns.Add("nopesan", Type.GetType("System.String"))
            .Columns.Add("counter", Type.GetType("System.String"))
            .Columns.Add("kdbarang", Type.GetType("System.String"))
        End With
    End Sub

    ''' <summary>
    ''' Gives one shape to the selected rows, each supplier's detail and the per-item summary;
    ''' qtyproses, faktor and harga are Double, so a CDbl failure happens before a row is added.
    ''' </summary>
    Private Function createTmpTablePO() As DataTable
        Dim tbl As New DataTable()
        With tbl
            .Columns.Add("nominta", Type.GetType("System.String"))
            .Columns.Add("counter", Type.GetType("System.String"))
            .Columns.Add("pbf", Type.GetType("System.String"))
            .Columns.Add("kdbarang", Type.GetType("System.String"))
            .Columns.Add("qtyproses", Type.GetType("System.Double"))
            .Columns.Add("satuan", Type.GetType("System.String"))
            .Columns.Add("faktor", Type.GetType("System.Double"))
            .Columns.Add("harga", Type.GetType("System.Double"))
        End With
        Return tbl
    End Function
#End Region

#Region " Bind Grid "

    ''' <summary>
    ''' Builds a RowFilter from the optional age and the chosen status; for example, UmurPO 30 and
    ''' status "O" give "UmurPO &gt;= 30 AND kdStatusPO = 'O'". An empty status and an age of 0
    ''' leave the filter empty, so all rows show.
    ''' </summary>
    Private Sub UpdateViewgridMaintSP(Optional ByVal UmurPO As Integer = 0)
        '//Implements using dataset
        Dim oPesananDT As New pesananDT
        Dim tblIncoming As DataTable = oPesananDT.SelectForMaintenanceSP
        Dim dv As New DataView
        Dim state As New DRAVANIX.Common.SetVar
        Dim filter As String = ""
        dv = tblIncoming.DefaultView

        If state.GetValue("FM_TglExpiredPO", "FM_") = True And UmurPO > 0 Then
            filter = "UmurPO >= " & UmurPO
        End If

        If Len(Me.ddlStatusPO.SelectedItem.Value.Trim) > 0 Then
            If filter <> String.Empty Then filter += " AND "
            filter += "kdStatusPO = '" & Me.ddlStatusPO.SelectedItem.Value.Trim & "'"
        End If

        dv.RowFilter = filter
        gridMaintSP.DataSource = dv
        gridMaintSP.DataBind()

        '//For datagrid sorting
        Session("DictatedDV") = tblIncoming.DefaultView

    End Sub

    ''' <summary>
    ''' Builds a table of the ticked lines and marks them through UpdateStatusPesanan. It then
    ''' updates the on-order quantity of each ticked line and rebinds, which clears the ticks.
    ''' </summary>
    Private Sub UpdateSP()
        Dim tblSP As DataTable = Nothing
        Dim objPenerimaan As penerimaanDT
        Dim noPesan As String
        Dim dgItem As DataGridItem
        Dim cBoxPesan, cBoxStsPaket As CheckBox
        Dim lblCounter, lblNopesan, lblQtyOO, lblKdBarang, lblQtySisa, lblNorecon, lblSatuan As Label
        Dim qtyList As New List(Of KeyValuePair(Of String, Double))
        Dim i As Integer = 0
        Dim sb As New StringBuilder

        createTmpTable(tblSP)

        For Each dgItem In gridMaintSP.Items
            cBoxPesan = DirectCast(dgItem.FindControl("_chkPesan"), CheckBox)
            lblCounter = DirectCast(dgItem.FindControl("_lblCounter"), Label)
            lblNopesan = DirectCast(dgItem.FindControl("_lblNoPesan"), Label)
            lblKdBarang = DirectCast(dgItem.FindControl("_lblKdBarang"), Label)
            lblQtySisa = DirectCast(dgItem.FindControl("_lblQtySisa"), Label)

            If cBoxPesan.Checked = True Then
                i = i + 1
                Dim rowSP As DataRow = tblSP.NewRow
                rowSP("nopesan") = Trim(lblNopesan.Text)
                rowSP("counter") = Trim(lblCounter.Text)
                rowSP("kdbarang") = Trim(lblKdBarang.Text)
                ' On-order quantity for each ticked row is kept here and changed only after
                ' UpdateStatusPesanan returns True.
                qtyList.Add(New KeyValuePair(Of String, Double)(lblKdBarang.Text.Trim, CDbl(lblQtySisa.Text.Trim)))
                tblSP.Rows.Add(rowSP)

            End If

        Next

        ' No ticked line throws before anything is updated.
        If i = 0 Then
            Throw New Exception("Anda belum memilih PO yang akan dibatalkan !")
        End If

        objPenerimaan = New penerimaanDT
        ' Quantities change only after the status update succeeds; on failure the object is
        ' disposed and an exception is thrown.
        If objPenerimaan.UpdateStatusPesanan(tblSP) Then

            noPesan = objPenerimaan.Nopesan.Value
            For Each kv As KeyValuePair(Of String, Double) In qtyList
                ' Called once per ticked row, so an item ticked on two rows is updated twice, each
                ' time with that row's remaining quantity.
                Call _UpdateQtyOrder(kv.Key, kv.Value)
            Next
        Else
            objPenerimaan.Dispose()
            Throw New Exception("Status pesanan gagal diperbarui !")
        End If
        objPenerimaan.Dispose()
        objPenerimaan = Nothing

        UpdateViewgridMaintSP()
    End Sub
    ''' <summary>
    ''' Sets the item code and quantity on an inventoryItem, then calls UpdateQtyOnOrder with False.
    ''' </summary>
    Private Sub _UpdateQtyOrder(ByVal _kdbarang As String, ByVal _qty As Double)
        Dim _oItem As New inventoryItem
        _oItem.KdBarang = _kdbarang.Trim
        _oItem.Qtyoo = _qty
        _oItem.UpdateQtyOnOrder(False)
    End Sub
    ''' <summary>
    ''' Clicking the same column again switches between asc and desc; a new column starts at asc.
    ''' For example, two clicks on "kdbarang" give "kdbarang asc" and then "kdbarang desc".
    ''' </summary>
    Private Sub gridMaintSP_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridMaintSP.SortCommand

        Dim currentSortExpression As String = Session("SortExp")
        Dim currentSortDir As String = Session("SortDir")

        If (currentSortExpression <> e.SortExpression) Then

            currentSortExpression = e.SortExpression
            currentSortDir = "asc"

        Else

            If (currentSortDir = "asc") Then
                currentSortDir = "desc"
            Else
                currentSortDir = "asc"
            End If

        End If

        Session("SortExp") = currentSortExpression
        Session("SortDir") = currentSortDir

        BindDataGrid(currentSortExpression & " " & currentSortDir)

    End Sub

    ''' <summary>
    ''' Uses the view that UpdateViewgridMaintSP stored in session, so that method must have run
    ''' first in the session. An empty expression keeps the current order.
    ''' </summary>
    Private Sub BindDataGrid(ByVal sortExpression As String)

        Dim dv As DataView = Session("DictatedDV")

        If (sortExpression.Length > 0) Then
            dv.Sort = sortExpression
            Session("DictatedDV") = dv
        End If

        Me.gridMaintSP.DataSource = dv
        Me.gridMaintSP.DataBind()

    End Sub

#End Region

End Class
End Namespace
