' Runs a page that calculates reorder quantities for moving stock from a source warehouse and
' location to a destination warehouse and location, then lets the user tick items and either save
' them as a distribution or print them. btnHitungReorder fills the grid through _buildList, which
' also caches the grid's DataView in Session("DictatedDV") for the sort handler, and it enables
' the generate and print buttons. btnGenDistribusi merges the ticked rows with SumByKodeBrg and
' saves them, while btnCetak copies them to a report table. Changing the destination, or pressing
' btnDone, clears the list and disables both buttons, so the list must be recalculated first.
Imports System.Data.SqlTypes
Imports System.Text

Imports DRAVANIX.Common
Imports DRAVANIX.Common.Math
Imports DRAVANIX.BussinessRules

Imports System.Web.UI.WebControls

Imports DRAVANIX.DRAVANIXException
Imports RenlaVel.SysFramework
Imports RenlaVel.SysFramework.Web.UI

Namespace Web.secure.utilities.ReOrderDist

	Partial Class reorderdistribusi
		Inherits PageBase

		''' <summary>
		''' Key for the access check in Page_Load, read through the page's default property; a False
		''' result throws before any page setup runs.
		''' </summary>
		Dim MODULE_ID As String = "83021"

		<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

		End Sub

		Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
			'This call is required by the Web Form Designer.
			InitializeComponent()
		End Sub

#Region "Page Load"
		Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
			Dim script As New StringBuilder()
			script.Append("<script language=JavaScript> function opendist(querystring){" & System.Environment.NewLine)
			script.Append("var url = '" & Me.UrlBase & "/secure/transaksi/Farmasi/DistribusiBarang/Distribusi.aspx?id='+querystring;" & System.Environment.NewLine)
			script.Append("var hwnd = window.open(url, '_blank', 'status=yes,toolbar=no,menubar=no,location=no,resizable=yes,scrollbars=yes');" & "}" & "<" & "/" & "script>")

			' Registered once under the key "opendist" so that the result links built in
			' btnGenDistribusi can call opendist(number) to open the distribution form in a new
			' window.
			If Not Me.Page.IsClientScriptBlockRegistered("opendist") Then Me.Page.RegisterClientScriptBlock("opendist", script.ToString())
			' The access check runs on every request, postbacks included.
			If Not Me(Me.MODULE_ID.Trim) Then
				Throw New Exception("ACCESS DENIED<br/>You might not have permission to view this directory or page.<br/>If you believe you should be able to view this directory or page, please contact your System Administrator.")
			End If
			' Defaults are set only on the first request, so postbacks keep the user's dropdown
			' choices and the grid.
			If IsPostBack = False Then
				btnGenDistribusi.Enabled = False
				btnCetak.Enabled = False

				Call initField()

				lblTgl.Text = Date.Now.ToString("dd-MM-yyyy")
				Call CommonFunction.ShowPanel(pnlGrid, True)
				Call CommonFunction.ShowPanel(pnlMesage, False)
			Else
			End If
		End Sub
#End Region

#Region "Private: _buildList() "
		Private Sub _buildList()
			' Only the destination warehouse is checked for a selection; the other three dropdowns
			' are read directly below.
			If ddlKeGudang.SelectedItem Is Nothing Then
				Exit Sub
			Else
				Dim ke As String = Trim(ddlKeGudang.SelectedItem.Value)
				Dim kl As String = Trim(ddlKeLokasi.SelectedItem.Value)
				Dim dari As String = Trim(ddlDariGudang.SelectedItem.Value)
				Dim ld As String = Trim(ddlDariLokasi.SelectedItem.Value)
				' The destination warehouse and location go in as properties, while the ROP
				' process choice and the source warehouse and location are passed as arguments.
				Dim cmdQuery As BussinessRules.ReorderSR = New BussinessRules.ReorderSR()
				cmdQuery.Kdgudang = New SqlString(ke)
				cmdQuery.Kdlokasi = New SqlString(kl)

				Dim dtb As DataTable = cmdQuery.GetReorderStoreRequest(ddlprosesROP.SelectedValue.Trim, dari.Trim, ld.Trim)

				grdRODistribusi.DataSource = dtb.DefaultView
				grdRODistribusi.DataBind()
				' Caches the bound view so grdRODistribusi_SortCommand can re-sort and rebind
				' without querying again.
				Session("DictatedDV") = dtb.DefaultView

				' Update the footer caption
				Dim lbl As Label = CType(_List.FindControl("SectionFooterCaption"), Label)
				' The footer shows the number of rows returned, not the number of items ticked.
				lbl.Text = "Jumlah item barang: " & dtb.Rows.Count & " item"
				cmdQuery.Dispose()
				cmdQuery = Nothing
			End If
		End Sub
#End Region


#Region "grdRODistribusi_ItemCreated"
		Private Sub grdRODistribusi_ItemCreated(sender As Object, e As DataGridItemEventArgs) Handles grdRODistribusi.ItemCreated
			Dim chk As CheckBox
			' Only data rows hold the _chkPesan checkbox, so header and footer rows are skipped.
			If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
				chk = e.Item.FindControl("_chkPesan")
				chk.Attributes.Add("OnClick", "javascript:colorRow(this);")
			End If
		End Sub
#End Region

#Region "btnHitungReorder_Click"
		Private Sub btnHitungReorder_Click(sender As Object, e As EventArgs) Handles btnHitungReorder.Click
			Call _buildList()
			btnGenDistribusi.Enabled = True
			btnCetak.Enabled = True
		End Sub
#End Region

#Region "btnGenDistribusi_Click"
		''' <summary>
		''' Refuses to distribute within a single warehouse by throwing; only the warehouses are
		''' compared, not the locations.
		''' </summary>
		Private Sub btnGenDistribusi_Click(sender As Object, e As EventArgs) Handles btnGenDistribusi.Click
			'chk gudang
			If ddlDariGudang.SelectedItem.Value = ddlKeGudang.SelectedItem.Value Then
				Throw New Exception("Gudang tidak boleh sama.")
			End If

			Dim i As Integer = 0
			Dim myTbl As DataTable = createTmpTable()
			Dim msgBuilder As New StringBuilder()
			' Reads the posted-back grid rows; the quantity comes from the editable text box, so
			' user edits are used instead of the calculated value.
			For Each item As DataGridItem In grdRODistribusi.Items
				Dim chk As System.Web.UI.WebControls.CheckBox = DirectCast(item.FindControl("_chkPesan"), System.Web.UI.WebControls.CheckBox)
				Dim _qtyRO As TextBox = DirectCast(item.FindControl("_txtQtyPesan"), TextBox)
				Dim _satKCl As Label = DirectCast(item.FindControl("_lblSatuanKcl"), Label)
				If chk.Checked Then
					i = i + 1
					Dim r As DataRow = myTbl.NewRow
					r.Item("kodeBrg") = CStr(grdRODistribusi.DataKeys(item.ItemIndex))
					' CDbl throws on an empty or non-numeric quantity, which stops the whole save.
					r.Item("qtyPesan") = CDbl(_qtyRO.Text)
					r.Item("satuanKc") = _satKCl.Text
					r.Item("faktor") = 1

					myTbl.Rows.Add(r)
				End If
			Next   ' End Loop

			' When nothing is ticked, nothing is saved and the grid panel stays visible.
			If myTbl.Rows.Count > 0 Then
				Dim i1 As Integer = 0
				Dim iView As DataView = myTbl.DefaultView
				' The inner loop copies every remaining row, so this loop saves a single batch.
				' With 3 ticked rows, rows 0–2 are copied and i1 reaches 3. It is stepped back to
				' 2 on exit, then raised to 3 below, which ends the outer loop.
				Do While i1 < iView.Count
					Dim anotherTbl As DataTable = createTmpTable()
					Do While True
						If i1 < iView.Count Then
						Else
							i1 = i1 - 1
							Exit Do
						End If

						Dim cR As DataRow = anotherTbl.NewRow
						cR.Item("kodeBrg") = CStr(iView.Item(i1)("kodeBrg"))
						cR.Item("qtyPesan") = CDbl(iView.Item(i1)("qtyPesan"))
						cR.Item("satuanKc") = CStr(iView.Item(i1)("satuanKc"))
						cR.Item("faktor") = 1

						anotherTbl.Rows.Add(cR)
						i1 = i1 + 1
					Loop

					If anotherTbl.Rows.Count > 0 Then
						Dim joinedTbl As DataTable = SumByKodeBrg(anotherTbl)
						Dim cmdSaveDistribusi As DRAVANIX.BussinessRules.reorderDistribusi = New DRAVANIX.BussinessRules.reorderDistribusi
						' One Insert per batch, dated from lblTgl, the day the page was first
						' loaded or reset. On failure, the function's exception text goes into the
						' message instead of being thrown.
						If Not cmdSaveDistribusi.Insert(joinedTbl, CommonFunction.CDate(lblTgl.Text, "dd-MM-yyyy"), Me.LoggedOnUserID, ddlDariGudang.SelectedItem.Value, ddlDariLokasi.SelectedItem.Value, ddlKeGudang.SelectedItem.Value, ddlKeLokasi.SelectedItem.Value) Then
							msgBuilder.AppendFormat("Update statement failed<br />")
							msgBuilder.Append("<br />")
							msgBuilder.Append("Exception reported by the function: <br />" & cmdSaveDistribusi.Exception.ToString & "<br /><br />")
						Else
							' The format uses only placeholder {1}, the new distribution number,
							' which fills both the opendist link argument and the bold text.
							msgBuilder.AppendFormat("<img src='/qislib/images/info.png' />&nbsp; Proses ReOrder Distribusi berhasil. No. Distribusi baru : <a href=JavaScript:opendist('{1}')><B>{1}</B></a><br />", "", cmdSaveDistribusi.NewDistribusiNumber)
						End If   'End of If 

					End If 'anotherTbl.Rows.Count > 0

					i1 = i1 + 1
				Loop 'i1

				lblMessage.Text = msgBuilder.ToString

				' Hides the grid and shows the result message, which stays until btnDone restores
				' the grid panel.
				Call CommonFunction.ShowPanel(pnlGrid, False)
				Call CommonFunction.ShowPanel(pnlMesage, True)
			End If   'End of If tbl.Rows.Count > 0
		End Sub
#End Region

#Region "SumByKodeBrg(tbl As DataTable) As DataTable"
		''' <summary>
		''' Merges rows with the same item code into one row with the summed quantity. For example,
		''' A:2, B:1, A:3 is sorted to A, A, B and gives A:5 and B:1. An empty input returns an
		''' empty table with the same columns.
		''' </summary>
		Private Function SumByKodeBrg(tbl As DataTable) As DataTable
			Dim r As DataTable = createTmpTable()

			If tbl.Rows.Count > 0 Then
				Dim i As Integer = 0
				Dim code As String
				Dim qty As Double = 0

				Dim iView As DataView = tbl.DefaultView
				' The lowercase "kodebrg" matches the "kodeBrg" column because DataView sort
				' column lookup is case-insensitive. Sorting puts equal codes next to each other,
				' which the grouping below depends on.
				iView.Sort = "kodebrg ASC"
				Do While i < iView.Count
					code = iView(i)("kodeBrg")
					qty = 0
					Do While True
						If i < iView.Count Then
							If Not (code = CStr(iView(i)("kodeBrg"))) Then
								' Steps back so i points at the last row of the current group,
								' which supplies the code and unit written below; the i + 1 after
								' the write moves to the next group.
								i = i - 1 'Balikkan agar masuk di tahap utama..
								Exit Do
							End If
						Else
							i = i - 1 'Balikkan agar masuk di tahap utama..
							Exit Do
						End If
						qty = qty + CDbl(iView(i)("qtyPesan"))
						i = i + 1
					Loop

					'write reading by code
					Dim row As DataRow = r.NewRow
					row.Item("kodeBrg") = CStr(iView(i)("kodeBrg"))
					row.Item("qtyPesan") = qty
					' The unit is taken from the group's last row, so differing units for one code
					' are not kept.
					row.Item("satuanKc") = CStr(iView(i)("satuanKc"))
					row.Item("faktor") = 1

					r.Rows.Add(row)
					i = i + 1
				Loop   'End loop
			End If   'if

			Return r
		End Function
#End Region

#Region "get table struck"
		''' <summary>
		''' Column layout shared by the ticked-row table, each batch and the merged result of
		''' SumByKodeBrg.
		''' </summary>
		Private Function createTmpTable() As DataTable
			Dim retVal As DataTable = New DataTable
			With retVal
				.Columns.Add("kodeBrg", System.Type.GetType("System.String"))
				.Columns.Add("qtyPesan", System.Type.GetType("System.Double"))
				.Columns.Add("satuanKc", System.Type.GetType("System.String"))
				.Columns.Add("faktor", System.Type.GetType("System.Double"))
			End With

			Return retVal
		End Function

		''' <summary>
		''' Column layout for the print table filled by btnCetak, one column per value shown in a
		''' grid row.
		''' </summary>
		Private Function createTmpTableROD() As DataTable
			Dim retVal As DataTable = New DataTable
			With retVal
				.Columns.Add("kdbarang", System.Type.GetType("System.String"))
				.Columns.Add("nmbarang", System.Type.GetType("System.String"))
				.Columns.Add("satuan", System.Type.GetType("System.String"))
				.Columns.Add("rodmin", System.Type.GetType("System.Double"))
				.Columns.Add("rodmax", System.Type.GetType("System.Double"))
				.Columns.Add("rata2", System.Type.GetType("System.Double"))
				.Columns.Add("stoknow", System.Type.GetType("System.Double"))
				.Columns.Add("rod", System.Type.GetType("System.Double"))
				.Columns.Add("pesan", System.Type.GetType("System.Double"))
			End With

			Return retVal
		End Function
#End Region

#Region "btnDone_Click"
		''' <summary>
		''' Returns the page to its first-load state: the list is cleared, both buttons are
		''' disabled, the dropdowns are refilled and the date is reset.
		''' </summary>
		Private Sub btnDone_Click(sender As Object, e As EventArgs) Handles btnDone.Click
			If List.Controls IsNot Nothing Then List.Controls.Clear()   'reset the panel
			btnGenDistribusi.Enabled = False
			btnCetak.Enabled = False

			Call initField()
			lblTgl.Text = Date.Now.ToString("dd-MM-yyyy")
			Call CommonFunction.ShowPanel(pnlGrid, True)
			Call CommonFunction.ShowPanel(pnlMesage, False)
		End Sub
#End Region

#Region "initialize field"
		Private Sub ddlDariGudang_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ddlDariGudang.SelectedIndexChanged
			' Refills only the source locations; the list and buttons stay as they are.
			Call CommonFunction.SetDropDownLisToLokasi(ddlDariLokasi, ddlDariGudang.SelectedItem.Value, False)
		End Sub

		Private Sub ddlKeGudang_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ddlKeGudang.SelectedIndexChanged
			' A new destination makes the calculated list stale, so it is cleared and saving and
			' printing stay disabled until the next calculation.
			Call CommonFunction.SetDropDownLisToLokasi(ddlKeLokasi, ddlKeGudang.SelectedItem.Value, False)
			Call List.Controls.Clear()
			btnGenDistribusi.Enabled = False
			btnCetak.Enabled = False
		End Sub

		Private Sub ddlKeLokasi_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ddlKeLokasi.SelectedIndexChanged
			Call List.Controls.Clear()
			btnGenDistribusi.Enabled = False
			btnCetak.Enabled = False
		End Sub

		''' <summary>
		''' Warehouses are filled first because each location list is built from its warehouse's
		''' selected value.
		''' </summary>
		Private Sub initField()
			Call CommonFunction.SetDropDownLisToGudang(ddlDariGudang, False)
			Call CommonFunction.SetDropDownLisToGudang(ddlKeGudang, False)

			Call CommonFunction.SetDropDownLisToLokasi(ddlDariLokasi, ddlDariGudang.SelectedItem.Value, False)
			Call CommonFunction.SetDropDownLisToLokasi(ddlKeLokasi, ddlKeGudang.SelectedItem.Value, False)
		End Sub
#End Region

#Region "btnCetak_Click"
		Private Sub btnCetak_Click(sender As Object, e As EventArgs) Handles btnCetak.Click
			Dim lGudang As String = ddlDariGudang.SelectedItem.Value
			Dim kGudang As String = ddlKeGudang.SelectedItem.Value
			Dim lLokasi As String = ddlDariLokasi.SelectedItem.Value
			Dim kLokasi As String = ddlKeLokasi.SelectedItem.Value

			' Unlike the save, rows are not merged by item code here, and each label's text must
			' parse as a number or CDbl throws.
			Dim myTbl As DataTable = createTmpTableROD()
			For Each item As DataGridItem In grdRODistribusi.Items
				Dim chk As System.Web.UI.WebControls.CheckBox = DirectCast(item.FindControl("_chkPesan"), System.Web.UI.WebControls.CheckBox)
				Dim _lblNmItem As Label = DirectCast(item.FindControl("_lblNmItem"), Label)
				Dim _lblSaldo As Label = DirectCast(item.FindControl("_lblSaldo"), Label)
				Dim _lblavg As Label = DirectCast(item.FindControl("_lblavg"), Label)
				Dim _lblRodmin As Label = DirectCast(item.FindControl("_lblRodmin"), Label)
				Dim _lblRodmax As Label = DirectCast(item.FindControl("_lblRodmax"), Label)
				Dim _lblRop As Label = DirectCast(item.FindControl("_lblRop"), Label)
				Dim _satKCl As Label = DirectCast(item.FindControl("_lblSatuanKcl"), Label)
				Dim _qtyRO As TextBox = DirectCast(item.FindControl("_txtQtyPesan"), TextBox)

				If chk.Checked Then
					Dim r As DataRow = myTbl.NewRow
					r.Item("kdbarang") = CStr(grdRODistribusi.DataKeys(item.ItemIndex))
					r.Item("nmbarang") = _lblNmItem.Text.Trim
					r.Item("satuan") = _satKCl.Text.Trim
					r.Item("rodmin") = CDbl(_lblRodmin.Text)
					r.Item("rodmax") = CDbl(_lblRodmax.Text)
					r.Item("rata2") = CDbl(_lblavg.Text)
					r.Item("stoknow") = CDbl(_lblSaldo.Text)
					r.Item("rod") = CDbl(_lblRop.Text)
					r.Item("pesan") = CDbl(_qtyRO.Text)

					myTbl.Rows.Add(r)
				End If
			Next   ' End Loop

			Dim objDtb As DRAVANIX.BussinessRules.reorderDistribusi = New DRAVANIX.BussinessRules.reorderDistribusi
			' Stores the ticked rows along with the source and destination, trimmed, for the
			' report page opened below.
			objDtb.Update_tblTempROD(myTbl, lGudang.Trim, lLokasi.Trim, kGudang.Trim, kLokasi.Trim)
			objDtb.Dispose()
			objDtb = Nothing

			' Writes a script that opens the report page on the request's host inside the
			' configured reports folder.
			Response.Write("<script language=javascript>window.open('http://" & Context.Request.Url.Host & HisConfiguration.ReportsFolder & "asp/tblTempROD.asp?',null,'status=no,resizable=yes,toolbar=no,menubar=no,location=no;')</script>")
		End Sub
#End Region

#Region "grdRODistribusi_SortCommand"
		Private Sub grdRODistribusi_SortCommand(source As Object, e As DataGridSortCommandEventArgs) Handles grdRODistribusi.SortCommand
			Dim sortExpression As String = CStr(Session("SortExp"))
			Dim sortDir As String = CStr(Session("SortDir"))

			' Clicking a new column sorts it ascending; clicking the same column again toggles the
			' direction, for example "nmbarang asc" and then "nmbarang desc". The choice is kept
			' in the session between postbacks.
			If sortExpression <> e.SortExpression Then
				sortExpression = e.SortExpression
				sortDir = "asc"
			Else
				If sortDir = "asc" Then
					sortDir = "desc"
				Else
					sortDir = "asc"
				End If
			End If

			Session("SortExp") = sortExpression
			Session("SortDir") = sortDir
			BindDataGrid(sortExpression & " " & sortDir)
		End Sub

		''' <summary>
		''' Re-sorts the view cached by _buildList and stores it back, so later rebinds keep the
		''' chosen order; an empty expression rebinds with no change.
		''' </summary>
		Private Sub BindDataGrid(sortExpression As String)
			Dim iView As DataView = CType(Session("DictatedDV"), DataView)
			If sortExpression.Length > 0 Then
				iView.Sort = sortExpression
				Session("DictatedDV") = iView
			End If

			grdRODistribusi.DataSource = iView
			grdRODistribusi.DataBind()

		End Sub

#End Region

	End Class

End Namespace
