' Lists items due for reorder for a chosen warehouse and location and turns the ticked rows into
' one new store request. Calculating fills the grid through _buildList and keeps its DataView in
' Session("DictatedDV"), which sorting later rebinds without querying again. Generating reads the
' ticked rows into a table shaped by createTmpTable, merges rows by item code in SumByKodeBrg, and
' sends the result to BussinessRules.ReorderSR.Insert. A message panel then replaces the grid and
' links each new request number to the opendist popup script, which the page registers on every
' load.
#Region " Imports "
Imports System.Web.UI.WebControls
#End Region

Namespace Web.secure.utilities.ReOrderSR
Public Class ReOrderSR : Inherits PageBase
#Region " PRIVATE CONSTANTS "
    Private MODULE_ID As String = "83011"
#End Region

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
    ''' Any request where the page's default property returns false for MODULE_ID is rejected with
    ''' an exception, on postbacks as well as on the first load.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim msg As System.Text.StringBuilder = New System.Text.StringBuilder

        'untuk buka detail permintaan
        msg.Append("<script language=JavaScript> function opendist(querystring){" & Environment.NewLine)
        ' opendist opens the request detail page in a new window with the given id appended to the
        ' query string. The success links built in btnGenSR call it.
        msg.Append("var url = '" & PageBase.UrlBase & "/Permintaan/PermintaanBarang.aspx?id='+querystring;" & Environment.NewLine)
        msg.Append("var hwnd = window.open(url, '_blank', 'status=yes,toolbar=no,menubar=no,location=no,resizable=yes,scrollbars=yes');}<")
        msg.Append("/")
        msg.Append("script>")

        ' The key check keeps the script from being registered twice for this page.
        If Not Me.Page.IsClientScriptBlockRegistered("opendist") Then
            Me.Page.RegisterClientScriptBlock("opendist", msg.ToString)
        End If


        If Not Me(MODULE_ID) Then
            Throw New Exception("ACCESS DENIED<br/>You might not have permission to view this directory or page.<br/>If you believe you should be able to view this directory or page, please contact your System Administrator.")
        End If

        ' On first load, Generate and Print stay disabled until btnHitungReorder has built a list.
        ' lblTgl is written as dd-MM-yyyy because btnGenSR parses it back with that same format.
        If Not IsPostBack Then
            Me.btnGenSR.Enabled = False
            Me.btnCetak.Enabled = False
            
            Call Me.initField()
            Me.lblTgl.Text = DateTime.Now.ToString("dd-MM-yyyy")
            CommonFunction.ShowPanel(Me.pnlGrid, True)
            CommonFunction.ShowPanel(Me.pnlMesage, False)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Fills grdROP from the business layer using the selected warehouse, location and reorder
    ''' mode. It returns without changing the grid when no warehouse is selected.
    ''' </summary>
    Private Sub _buildList()
        Dim gudang, lokasi As String
        Dim data As DataTable
        Dim footerLabel As Label

        If ddlGudang.SelectedItem Is Nothing Then
            Exit Sub
        End If

        gudang = Trim(Me.ddlGudang.SelectedItem.Value)
        lokasi = Trim(Me.ddlLokasi.SelectedItem.Value)
        Dim _BrgROP As New BussinessRules.ReorderSR

        With _BrgROP
            .Kdgudang = New SqlTypes.SqlString(gudang)
            .Kdlokasi = New SqlTypes.SqlString(lokasi)

            ' The view is also kept in Session so BindDataGrid can re-sort the same rows on later
            ' postbacks.
            data = .GetReorderStoreRequest(ddlprosesROP.SelectedValue.Trim, "", "")

            Me.grdROP.DataSource = data.DefaultView()
            Me.grdROP.DataBind()

            'simpan format kolom
            Session("DictatedDV") = data.DefaultView

            footerLabel = CType(_List.FindControl("SectionFooterCaption"), Label)
            ' The footer caption shows the row count, for example "Jumlah item barang: 12 item"
            ' for twelve rows.
            footerLabel.Text = "Jumlah item barang: " & data.Rows.Count & " item"
            data.Dispose()
            data = Nothing
        End With
    End Sub

    ''' <summary>
    ''' Only data rows contain _chkPesan, so header and footer items are skipped. Each checkbox
    ''' calls the client colorRow function when clicked.
    ''' </summary>
    Private Sub grdROP_ItemCreated(ByVal sender As Object, ByVal e As DataGridItemEventArgs) Handles grdROP.ItemCreated
        If e.Item.ItemType = ListItemType.Item _
                Or e.Item.ItemType = ListItemType.AlternatingItem Then
            Dim chk As CheckBox = CType(e.Item.FindControl("_chkPesan"), CheckBox)
            chk.Attributes.Add("OnClick", "javascript:colorRow(this);")
        End If
    End Sub

    ''' <summary>
    ''' Each check shows a message box and stops at the first empty or missing choice. If all checks
    ''' pass, the list is built and Generate and Print are enabled.
    ''' </summary>
    Private Sub btnHitungReorder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHitungReorder.Click
        If Me.ddlPemakai.SelectedItem.Value.Trim.Length = 0 Then
            CommonFunction.MsgBox(Me, "Pemakai belum dipilih.")
            Exit Sub
        End If

        If Me.ddlDeskripsi.SelectedItem.Value.Trim.Length = 0 Then
            CommonFunction.MsgBox(Me, "Deskripsi belum dipilih.")
            Exit Sub
        End If

        If Me.ddlLokasi.SelectedItem Is Nothing Then
            CommonFunction.MsgBox(Me, "Lokasi belum dipilih.")
            Exit Sub
        End If

        Me._buildList()

        Me.btnGenSR.Enabled = True
        Me.btnCetak.Enabled = True
    End Sub

    ''' <summary>
    ''' Collects every ticked grid row into a temporary table. The row's DataKeys entry gives the
    ''' item code, the text box gives the quantity, and faktor is always 1.
    ''' </summary>
    Private Sub btnGenSR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGenSR.Click
        Dim dgItem As DataGridItem
        Dim chk As CheckBox, qty As TextBox, satuan As Label
        Dim indexPesan As Integer = 0
        Dim data As DataTable
        Dim buffer As System.Text.StringBuilder
        Dim row As DataRow

        data = Me.createTmpTable
        buffer = New System.Text.StringBuilder

        For Each dgItem In grdROP.Items
            chk = CType(dgItem.FindControl("_chkPesan"), CheckBox)
            qty = CType(dgItem.FindControl("_txtQtyMinta"), TextBox)
            satuan = CType(dgItem.FindControl("_lblSatuanKcl"), Label)

            If chk.Checked Then
                indexPesan += 1
                row = data.NewRow
                row("kodeBrg") = CType(Me.grdROP.DataKeys(dgItem.ItemIndex), String)
                ' An empty or non-numeric quantity stops generating before any request is made.
                If Not IsNumeric(qty.Text) Then
                    CommonFunction.MsgBox(Me, "Jumlah permintaan tidak valid.")
                    Exit Sub
                End If
                row("qtyPesan") = CDbl(qty.Text)
                row("satuanKc") = satuan.Text
                row("faktor") = 1
                data.Rows.Add(row)
            End If
        Next

        Dim newTable As DataTable
        Dim loop1 As Integer
        Dim dv As DataView

        ' The inner Do loop consumes every row, and the decrement afterwards leaves loop1 at
        ' dv.Count - 1, so Next ends the For loop. For example, with three ticked rows, one table
        ' of three rows goes to Insert once. Nothing happens when no row is ticked, and the grid
        ' stays visible.
        If data.Rows.Count > 0 Then
            dv = data.DefaultView
            For loop1 = 0 To dv.Count - 1
                newTable = Me.createTmpTable
                Do While loop1 < dv.Count
                    row = newTable.NewRow
                    row("kodeBrg") = CType(dv.Item(loop1)("kodeBrg"), String)
                    row("qtyPesan") = CType(dv.Item(loop1)("qtyPesan"), Double)
                    row("satuanKc") = CType(dv.Item(loop1)("satuanKc"), String)
                    row("faktor") = 1
                    newTable.Rows.Add(row)
                    loop1 += 1
                Loop

                loop1 -= 1

                If newTable.Rows.Count > 0 Then
                    Dim dtTemp As DataTable
                    dtTemp = Me.SumByKodeBrg(newTable)

                    Dim biz As New BussinessRules.ReorderSR
                    Dim valid As Boolean
                    ' The request date comes from lblTgl. Warehouse, location, user unit and
                    ' description come from the current drop-down selections.
                    valid = biz.Insert(dtTemp, CommonFunction.CDate(Me.lblTgl.Text, "dd-MM-yyyy"), LoggedOnUserID, Me.ddlGudang.SelectedItem.Value, Me.ddlLokasi.SelectedItem.Value, Me.ddlPemakai.SelectedItem.Value, Me.ddlDeskripsi.SelectedItem.Value)
                    If Not valid Then
                        buffer.AppendFormat("Update statement failed<br />")
                        buffer.Append("<br />")
                        buffer.Append("Exception reported by the function: <br />" & biz.Exception.ToString & "<br /><br />")
                    Else
                        ' The format string uses only {1}, so the empty first argument is ignored.
                        ' The request number appears both as the opendist argument and as the bold
                        ' link text.
                        buffer.AppendFormat("<img src='/qislib/images/BD21298_.gif' />&nbsp; Proses ReOrder Permintaan Barang berhasil. No. Permintaan baru : " & _
                                            "<a href=JavaScript:opendist('{1}')><B>{1}</B></a><br />", _
                                            "", _
                                            biz.NewRequestNumber)
                    End If

                End If

            Next

            Me.lblMessage.Text = buffer.ToString

            CommonFunction.ShowPanel(Me.pnlGrid, False)
            CommonFunction.ShowPanel(Me.pnlMesage, True)
        End If
    End Sub

    ''' <summary>
    ''' Sorts the input view by item code and sums qtyPesan over each run of equal codes. For
    ''' example, A 2, B 1, A 3 becomes A 5, B 1. The satuanKc value is taken from the last row of
    ''' each run. An empty input returns an empty table with the same columns.
    ''' </summary>
    Private Function SumByKodeBrg(ByVal tbl As DataTable) As DataTable
        Dim newTable As DataTable, loop1 As Integer, newRow As DataRow, kodebrg As String, qty As Double
        Dim dv As DataView

        newTable = Me.createTmpTable

        If tbl.Rows.Count > 0 Then
            loop1 = 0
            qty = 0
            dv = tbl.DefaultView
            dv.Sort = "kodebrg ASC"
            Do While loop1 < dv.Count
                kodebrg = CType(dv.Item(loop1).Item("kodeBrg"), String)
                qty = 0

                Do While True
                    If loop1 < dv.Count Then
                        If Not kodebrg = CType(dv.Item(loop1)("kodeBrg"), String) Then
                            ' Stepping back leaves loop1 on the run's last row. The row built
                            ' below reads that row, and the following increment moves to the next
                            ' code.
                            loop1 -= 1
                            Exit Do
                        End If
                    Else
                        loop1 -= 1
                        Exit Do
                    End If

                    qty += CType(dv.Item(loop1)("qtyPesan"), Double)
                    loop1 += 1
                Loop

                newRow = newTable.NewRow
                newRow("kodeBrg") = CType(dv.Item(loop1)("kodeBrg"), String)
                newRow("qtyPesan") = qty
                newRow("satuanKc") = CType(dv.Item(loop1)("satuanKc"), String)
                newRow("faktor") = 1
                newTable.Rows.Add(newRow)
                loop1 += 1
            Loop
        End If
        Return newTable
    End Function

    ''' <summary>
    ''' The column names and types here must match the names used in btnGenSR and SumByKodeBrg.
    ''' </summary>
    Private Function createTmpTable() As DataTable
        Dim data As New DataTable
        With data
            .Columns.Add("kodeBrg", Type.GetType("System.String"))
            .Columns.Add("qtyPesan", Type.GetType("System.Double"))
            .Columns.Add("satuanKc", Type.GetType("System.String"))
            .Columns.Add("faktor", Type.GetType("System.Double"))
        End With
        Return data
    End Function

    Private Function createTmpTableROP() As DataTable
        Dim data As New DataTable
        With data
            .Columns.Add("kdbarang", Type.GetType("System.String"))
            .Columns.Add("nmbarang", Type.GetType("System.String"))
            .Columns.Add("satuan", Type.GetType("System.String"))
            .Columns.Add("rodmin", Type.GetType("System.Double"))
            .Columns.Add("rodmax", Type.GetType("System.Double"))
            .Columns.Add("rata2", Type.GetType("System.Double"))
            .Columns.Add("stoknow", Type.GetType("System.Double"))
            .Columns.Add("rop", Type.GetType("System.Double"))
            .Columns.Add("minta", Type.GetType("System.Double"))
        End With
        Return data
    End Function

    ''' <summary>
    ''' Returns the page to its first-load state by clearing List, disabling Generate and Print,
    ''' reloading the drop-downs and the date, and showing the grid again.
    ''' </summary>
    Private Sub btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDone.Click
        If Not Me.List.Controls Is Nothing Then
            Me.List.Controls.Clear()
        End If

        Me.btnGenSR.Enabled = False
        Me.btnCetak.Enabled = False
        Call Me.initField()
        Me.lblTgl.Text = DateTime.Now.ToString("dd-MM-yyyy")
        CommonFunction.ShowPanel(Me.pnlGrid, True)
        CommonFunction.ShowPanel(Me.pnlMesage, False)
    End Sub

    ''' <summary>
    ''' Locations depend on the warehouse, so the location list is rebuilt for the newly chosen
    ''' warehouse.
    ''' </summary>
    Private Sub ddlGudang_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlGudang.SelectedIndexChanged
        CommonFunction.SetDropDownLisToLokasi(Me.ddlLokasi, Me.ddlGudang.SelectedItem.Value, False)
    End Sub

    ''' <summary>
    ''' The warehouse list is filled before the location list because locations are loaded for
    ''' whichever warehouse is then selected.
    ''' </summary>
    Private Sub initField()
        CommonFunction.SetDropDownLisToGudang(Me.ddlGudang, False)
        CommonFunction.SetDropDownLisToLokasi(Me.ddlLokasi, Me.ddlGudang.SelectedItem.Value, False)
        CommonFunction.SetDropDownLisToStdData(Me.ddlPemakai, "UNITRS", True)
        CommonFunction.SetDropDownLisToStdData(Me.ddlDeskripsi, "DESCMINTA", True)

    End Sub

    Private Sub btnCetak_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCetak.Click
    End Sub

    ''' <summary>
    ''' Clicking a new column sorts it ascending. Clicking the same column again flips the
    ''' direction. For example, two clicks on nmbarang give "nmbarang asc" and then "nmbarang desc".
    ''' The expression and direction are stored in Session between postbacks.
    ''' </summary>
    Private Sub grdROP_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles grdROP.SortCommand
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
        Me.BindDataGrid(sortExpression & " " & sortDirection)
    End Sub

    ''' <summary>
    ''' Rebinds from the DataView stored by _buildList rather than querying again. An empty
    ''' expression keeps the view's current sort.
    ''' </summary>
    Private Sub BindDataGrid(ByVal sortExpression As String)
        Dim dv As DataView = CType(Session("DictatedDV"), DataView)

        If sortExpression.Length > 0 Then
            dv.Sort = sortExpression
            Session("DictatedDV") = dv
        End If

        Me.grdROP.DataSource = dv
        Me.grdROP.DataBind()
    End Sub
End Class
End Namespace
