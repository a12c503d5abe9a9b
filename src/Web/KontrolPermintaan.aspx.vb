' Web page for reviewing open item requests between stores and settling them in bulk. The user
' picks a distributing store and location, plus either one requesting store and location or all
' stores. Refresh loads the matching requests into the grid through
' PermintaanBarangDT.SelectForKontrol. Process reads each row's checkboxes, cancels requests,
' creates one distribution document per requesting store and location and one purchase order per
' supplier, then shows links to the new documents. Those links call the openpo and opendist script
' functions registered on each load, and Done returns to the filter view.
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports DRAVANIX.BussinessRules
Imports DRAVANIX.Common
Imports System.Text

Namespace Web
Public Class KontrolPermintaan
	Inherits PageBase


#Region "Member Variables"
	''' <summary>
	''' Module code checked by the page access check on every request.
	''' </summary>
	Private MODULE_ID As String = "H11D"
	''' <summary>
	''' _kdgudang and _kdlokasi are the store code and location that PrepareScreen puts into the
	''' distributing filter on the first request.
	''' </summary>
	Private _kdgudang As String = String.Empty
	Private _kdlokasi As String = String.Empty

	''' <summary>
	''' ShowPanel toggles these two panels. After a successful Process, the result in lblMessage
	''' replaces the header view, and Done swaps back.
	''' </summary>
	Protected WithEvents pnlHeader As System.Web.UI.WebControls.Panel
	Protected WithEvents pnlMessage As System.Web.UI.WebControls.Panel
	Protected WithEvents lbtnKodeGudangDist As System.Web.UI.WebControls.LinkButton
	Protected WithEvents txtKodeGudangDist As System.Web.UI.WebControls.TextBox
	Protected WithEvents lbtnKodeGudangMinta As System.Web.UI.WebControls.LinkButton
	Protected WithEvents txtKodeGudangMinta As System.Web.UI.WebControls.TextBox
	''' <summary>
	''' When this is checked, the requesting-store filter is cleared and disabled, and
	''' SelectForKontrol receives True so it returns requests from every store.
	''' </summary>
	Protected WithEvents chkSemuaGudang As System.Web.UI.WebControls.CheckBox
	Protected WithEvents lblNamaGudangDist As System.Web.UI.WebControls.TextBox
	Protected WithEvents lblNamaGudangMinta As System.Web.UI.WebControls.TextBox
	Protected WithEvents ddlLokasiDist As System.Web.UI.WebControls.DropDownList
	Protected WithEvents ddlLokasiMinta As System.Web.UI.WebControls.DropDownList
	Protected WithEvents btnRefresh As System.Web.UI.WebControls.Button
	Protected WithEvents btnProcess As System.Web.UI.WebControls.Button
	Protected WithEvents gridPermintaan As System.Web.UI.WebControls.DataGrid
	Protected WithEvents lblMessage As System.Web.UI.WebControls.Label
	Protected WithEvents btnDone As System.Web.UI.WebControls.Button
#End Region

#Region " Web Form Designer Generated Code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
	End Sub

	Private designerPlaceholderDeclaration As System.Object

	Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
		InitializeComponent()
	End Sub
#End Region

#Region "Event Handlers"
	Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		' Postbacks are checked for module access before anything else, so a denied user gets no
		' scripts and no postback event handler runs.
		If IsPostBack AndAlso Not Me(Me.MODULE_ID) Then
			Throw New Exception(CommonFunction.MSG_ACCESS_DENIED)
		End If
		Dim strBuff2 As New System.Text.StringBuilder
		With strBuff2
			' Registers openpo, which opens the purchase request page for a PO number in a new
			' window. The PO links written by ProsesDataGrid call it. The block is registered on
			' every request because a registration does not carry over to the next response.
			.Append("<script language=JavaScript> function openpo(querystring){" & System.Environment.NewLine)
			.Append("var url = '" & PageBase.UrlBase & "/secure/transaksi/Farmasi/Pembelian/PurchaseRequest/PermintaanPembelian.aspx?id='+querystring;" & System.Environment.NewLine)
			.Append("var hwnd = window.open(url, '_blank', 'status=yes,toolbar=no,menubar=no,location=no,resizable=yes,scrollbars=yes');}</" & "script>")
			' The guard prevents registering the same key twice within one request.
			If Not Page.IsClientScriptBlockRegistered("openpo") Then
				Page.RegisterClientScriptBlock("openpo", .ToString)
			End If
		End With

		Dim strBuff As New System.Text.StringBuilder
		With strBuff
			' opendist does the same for the distribution page and is called by the distribution
			' links in the result message.
			.Append("<script language=JavaScript> function opendist(querystring){" & System.Environment.NewLine)
			.Append("var url = '" & PageBase.UrlBase & "/secure/transaksi/Farmasi/DistribusiBarang/Distribusi.aspx?id='+querystring;" & System.Environment.NewLine)
			.Append("var hwnd = window.open(url, '_blank', 'status=yes,toolbar=no,menubar=no,location=no,resizable=yes,scrollbars=yes');}</" & "script>")
			If Not Page.IsClientScriptBlockRegistered("opendist") Then
				Page.RegisterClientScriptBlock("opendist", .ToString)
			End If
		End With

		If Not IsPostBack Then
			' Access is checked here on the first request; postbacks are checked at the top.
			If Not Me(Me.MODULE_ID) Then
				Throw New Exception(CommonFunction.MSG_ACCESS_DENIED)
			Else
				' Wires the lookup link and the key handler to the distributing store textbox by
				' its client id. These attributes are set only on the first request.
				Me.lbtnKodeGudangDist.Attributes.Add("OnClick", "ShowDialogGudang('" & Me.txtKodeGudangDist.ClientID & "');")
				Me.txtKodeGudangDist.Attributes.Add("OnKeyDown", "HookKeyCode(urlbgudang,document.getElementById('" & Me.txtKodeGudangDist.ClientID & "').value,'" & Me.txtKodeGudangDist.ClientID & "','kdgudang');")

				' The requesting store pair gets the same wiring, which
				' chkSemuaGudang_CheckedChanged later removes and restores.
				Me.lbtnKodeGudangMinta.Attributes.Add("OnClick", "ShowDialogGudang('" & Me.txtKodeGudangMinta.ClientID & "');")
				Me.txtKodeGudangMinta.Attributes.Add("OnKeyDown", "HookKeyCode(urlbgudang,document.getElementById('" & Me.txtKodeGudangMinta.ClientID & "').value,'" & Me.txtKodeGudangMinta.ClientID & "','kdgudang');")

				' The page starts on the filter view with the message panel hidden.
				ShowPanel(Me.pnlHeader, True)
				ShowPanel(Me.pnlMessage, False)

				Me.PrepareScreen()
			End If
		End If

	End Sub

	''' <summary>
	''' Switching to all stores removes the client lookup hooks, clears the code, name and
	''' locations, and disables the inputs, so nothing from the requesting filter reaches
	''' UpdateViewGrid. Unchecking re-enables and rewires them but leaves the location list empty
	''' until a store code is entered again.
	''' </summary>
	Private Sub chkSemuaGudang_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkSemuaGudang.CheckedChanged
		If Me.chkSemuaGudang.Checked Then
			Me.lbtnKodeGudangMinta.Attributes.Remove("OnClick")
			Me.txtKodeGudangMinta.Attributes.Remove("OnKeyDown")
			Me.lbtnKodeGudangMinta.Enabled = False
			Me.txtKodeGudangMinta.Text = String.Empty
			Me.lblNamaGudangMinta.Text = String.Empty
			Me.ddlLokasiMinta.Items.Clear()
			Me.txtKodeGudangMinta.Enabled = False
			Me.ddlLokasiMinta.Enabled = False
		Else
			Me.lbtnKodeGudangMinta.Enabled = True
			Me.lbtnKodeGudangMinta.Attributes.Add("OnClick", "ShowDialogGudang('" & Me.txtKodeGudangMinta.ClientID & "');")
			Me.txtKodeGudangMinta.Attributes.Add("OnKeyDown", "HookKeyCode(urlbgudang,document.getElementById('" & Me.txtKodeGudangMinta.ClientID & "').value,'" & Me.txtKodeGudangMinta.ClientID & "','kdgudang');")
			Me.txtKodeGudangMinta.Enabled = True
			Me.ddlLokasiMinta.Enabled = True
		End If
	End Sub

	''' <summary>
	''' A new distributing store code refreshes the store name and reloads its locations.
	''' PrepareScreen also calls this handler directly with Nothing arguments, which the body never
	''' reads.
	''' </summary>
	Private Sub txtKodeGudangDist_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtKodeGudangDist.TextChanged
		Me._openGudang(Me.txtKodeGudangDist, Me.lblNamaGudangDist)
		Call SetDropDownLisToLokasi(Me.ddlLokasiDist, Me.txtKodeGudangDist.Text.Trim, False)
	End Sub

	''' <summary>
	''' Same lookup for the requesting store. UpdateViewGrid reads this store's location list
	''' whenever all stores is unchecked.
	''' </summary>
	Private Sub txtKodeGudangMinta_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtKodeGudangMinta.TextChanged
		Me._openGudang(Me.txtKodeGudangMinta, Me.lblNamaGudangMinta)
		Call SetDropDownLisToLokasi(Me.ddlLokasiMinta, Me.txtKodeGudangMinta.Text.Trim, False)
	End Sub

	Private Sub btnRefresh_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRefresh.Click
		' Without a requesting store, the filter is valid only in all-stores mode. The exception
		' stops the refresh before any query runs.
		If Me.txtKodeGudangMinta.Text.Trim.Length = 0 And Not Me.chkSemuaGudang.Checked Then
			Throw New Exception("Maaf, Anda harus mengisi filter gudang anda jika tidak ingin melihat permintaan dari semua gudang")
		End If

		Me.UpdateViewGrid()
	End Sub

	Private Sub btnProcess_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnProcess.Click
		' Reloads the grid after processing so it reflects the updates just written.
		Me.ProsesDataGrid()
		Me.UpdateViewGrid()
	End Sub

	Private Sub btnDone_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDone.Click
		' Done reloads the grid and switches from the result message back to the filter view.
		Me.UpdateViewGrid()
		ShowPanel(Me.pnlHeader, True)
		ShowPanel(Me.pnlMessage, False)
	End Sub

	Private Sub gridPermintaan_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridPermintaan.ItemCreated
		' DataItem is set only while the grid is being data bound. When items are rebuilt from
		' view state on a postback it is Nothing, and the row is left alone.
		Select Case e.Item.ItemType
			Case ListItemType.AlternatingItem, ListItemType.Item
				Dim drx As DataRowView = CType(e.Item.DataItem, DataRowView)
				If drx Is Nothing Then Exit Select

				Dim counterid As Guid = CType(drx("counter"), Guid)
				Dim mycounter As String = counterid.ToString

				Dim chkB As CheckBox = CType(e.Item.FindControl("_chkBatal"), CheckBox)
				Dim chkD As CheckBox = CType(e.Item.FindControl("_chkDistribusi"), CheckBox)
				Dim chkP As CheckBox = CType(e.Item.FindControl("_chkPesan"), CheckBox)

				Dim txtPBF As TextBox = CType(e.Item.FindControl("txtPBF"), TextBox)
				' Clicking the supplier box opens the client supplier picker. ProsesDataGrid later
				' reads the supplier code from this box's text through GetSupplierID.
				txtPBF.Attributes.Add("OnClick", "javascript:_sdSupplierropo(this)")
		End Select
	End Sub
#End Region

#Region " Private Methods "
	''' <summary>
	''' Builds the request filter from the page inputs, fetches rows through SelectForKontrol and
	''' binds them to the grid. KdGudangT and KdLokasiT are set only when a single requesting store
	''' is chosen, and the all-stores flag is passed to the query as well. The business object is
	''' disposed before binding because only the returned table is used.
	''' </summary>
	Public Sub UpdateViewGrid()
		Dim bo As New PermintaanBarangDT
		With bo
			.KdGudang = New SqlString(Me.txtKodeGudangDist.Text.Trim)
			.KdLokasi = New SqlString(Me.ddlLokasiDist.SelectedItem.Value)

			If Not chkSemuaGudang.Checked Then
				.KdGudangT = New SqlString(Me.txtKodeGudangMinta.Text.Trim)
				.KdLokasiT = New SqlString(Me.ddlLokasiMinta.SelectedItem.Value)
			End If

		End With

		Dim dt As DataTable = bo.SelectForKontrol(Me.chkSemuaGudang.Checked)

		With bo
			.Dispose()
		End With

		bo = Nothing

		Me.gridPermintaan.DataSource = dt.DefaultView
		Me.gridPermintaan.DataBind()
	End Sub

	''' <summary>
	''' Resets both filters for a first visit. It fills the distributing store from _kdgudang, loads
	''' its name and locations, and selects _kdlokasi. It then clears the requesting store and
	''' unchecks all stores.
	''' </summary>
	Private Sub PrepareScreen()
		Me.txtKodeGudangDist.Text = _kdgudang
		Me.ddlLokasiDist.Items.Clear()
		' Calling the handler directly reuses its name lookup and location fill.
		txtKodeGudangDist_TextChanged(Nothing, Nothing)
		SelectListItem(Me.ddlLokasiDist, _kdlokasi)
		Me.txtKodeGudangMinta.Text = String.Empty
		Me.ddlLokasiMinta.Items.Clear()
		Me.txtKodeGudangMinta.Enabled = True
		Me.ddlLokasiMinta.Enabled = True
		Me.chkSemuaGudang.Checked = False
	End Sub

	''' <summary>
	''' Works in two stages. First it reads every grid row into buffer tables; a bad quantity or a
	''' missing supplier throws here, before anything is written. Then it cancels requests, creates
	''' distributions per requesting store and location, and creates POs per supplier. Finally it
	''' marks the distributed requests as processed.
	''' </summary>
	Private Sub ProsesDataGrid()
		Dim iRows As Integer = 0
		' dtTmpDataBatal collects order rows for POs, and dtTmpDataDist collects distribution
		' lines. dtTmpBatal and dtTmpDist hold request number and counter pairs, used for
		' cancelling and for marking rows processed.
		Dim dtTmpDataBatal As DataTable = Me.createTmpTable
		Dim dtTmpDataDist As DataTable = Me.createTmpTableDist
		Dim dtTmpBatal As DataTable = Me.createTmpTablePermintaan
		Dim dtTmpDist As DataTable = Me.createTmpTablePermintaan
		Dim dtTmpPO As DataTable = Me.createTmpTablePermintaan

		Dim dtgCtr As DataGridItem
		Dim strBuff As New StringBuilder
		For Each dtgCtr In Me.gridPermintaan.Items
			Dim chkB As CheckBox = CType(dtgCtr.FindControl("_chkBatal"), CheckBox)
			Dim chkP As CheckBox = CType(dtgCtr.FindControl("_chkPesan"), CheckBox)
			Dim chkD As CheckBox = CType(dtgCtr.FindControl("_chkDistribusi"), CheckBox)

			Dim lblKodeBrg As Label = CType(dtgCtr.FindControl("_lblKodeBarang"), Label)
			Dim lblNmItem As Label = CType(dtgCtr.FindControl("_lblNmItem"), Label)
			Dim lblQtyMinta As Label = CType(dtgCtr.FindControl("_lblQtyMinta"), Label)
			Dim txtQtyKirim As TextBox = CType(dtgCtr.FindControl("txtQtyKirim"), TextBox)
			Dim txtQtyPesan As TextBox = CType(dtgCtr.FindControl("txtQtyPesan"), TextBox)

			Dim txtPBF As TextBox = CType(dtgCtr.FindControl("txtPBF"), TextBox)

			Dim lblSatuan As Label = CType(dtgCtr.FindControl("_lblSatuan"), Label)
			Dim lblSatuanBs As Label = CType(dtgCtr.FindControl("_lblSatuanBs"), Label)

			Dim lblKdGudang As Label = CType(dtgCtr.FindControl("_lblKdGudang"), Label)
			Dim lblKdLokasi As Label = CType(dtgCtr.FindControl("_lblKdLokasi"), Label)
			Dim lblNoMinta As Label = CType(dtgCtr.FindControl("_lblNoMinta"), Label)

			Dim lblCounter As Label = CType(dtgCtr.FindControl("_lblCounter"), Label)
			Dim lblFaktor As Label = CType(dtgCtr.FindControl("_lblFaktor"), Label)
			Dim lblFaktorBs As Label = CType(dtgCtr.FindControl("_lblFaktorBs"), Label)

			' A row with several boxes ticked is handled once, by the first checked action in this
			' order: cancel, then distribute, then order.
			If chkB.Checked Then
				iRows += 1
				Dim row As DataRow = dtTmpBatal.NewRow
				row("nominta") = lblNoMinta.Text
				row("counter") = lblCounter.Text
				dtTmpBatal.Rows.Add(row)
			ElseIf chkD.Checked Then
				iRows += 1
				Dim row As DataRow = dtTmpDataDist.NewRow
				row("kdGudang") = lblKdGudang.Text
				row("kdLokasi") = lblKdLokasi.Text
				row("kodeBrg") = lblKodeBrg.Text
				' CDbl throws on a blank or non-numeric quantity, which aborts the whole run
				' before any update.
				row("qtyMinta") = CDbl(lblQtyMinta.Text)
				row("qtyKirim") = CDbl(txtQtyKirim.Text)
				row("satuanKc") = lblSatuan.Text
				row("faktor") = CDbl(lblFaktor.Text)
				row("nominta") = lblNoMinta.Text
				dtTmpDataDist.Rows.Add(row)

				Dim rowT As DataRow = dtTmpDist.NewRow
				rowT("nominta") = lblNoMinta.Text
				rowT("counter") = lblCounter.Text
				dtTmpDist.Rows.Add(rowT)

			ElseIf chkP.Checked Then
				'supplier PBF tidak boleh blank
				iRows += 1
				' Ordered rows need a supplier code. Text without a bracketed code yields an empty
				' ID and stops the run.
				Dim sID As String = GetSupplierID(txtPBF.Text)
				If sID.Trim.Length = 0 Then
					Throw New Exception("Item yang dipilih untuk pemesanan, Suppliernya harus diisi.")
				End If

				Dim row As DataRow = dtTmpDataBatal.NewRow
				row("kdGudang") = lblKdGudang.Text
				row("kdLokasi") = lblKdLokasi.Text
				row("kodeBrg") = lblKodeBrg.Text
				row("NamaBrg") = lblNmItem.Text
				row("qtyPesan") = CDbl(txtQtyPesan.Text)
				row("satuanBsr") = lblSatuanBs.Text
				row("faktor") = CDbl(lblFaktorBs.Text)
				row("diskon") = 0
				row("pbf") = sID.Trim
				dtTmpDataBatal.Rows.Add(row)
			End If
		Next dtgCtr

		Dim isSuccessProsesPesan As Boolean = False

		'----------------------------------------------------------------------------
		'Pertama sekali proses batal dilakukan dahulu
		'----------------------------------------------------------------------------
		If dtTmpBatal.Rows.Count > 0 Then
			' The inner loop has no group key, so it copies every cancel row into one table and
			' the outer loop runs only once.
			Dim dv As DataView = dtTmpBatal.DefaultView
			Dim ctr As Integer = 0

			Do While ctr < dv.Count
				Dim dt As DataTable = Me.createTmpTablePermintaan

				Dim rowX As DataRow
				Do While True
					If Not (ctr < dv.Count) Then
						' Stepping back one offsets the ctr += 1 that follows the inner loop.
						ctr -= 1
						Exit Do
					End If

					rowX = dt.NewRow
					rowX("nominta") = CType(dv.Item(ctr)("nominta"), String)
					rowX("counter") = CType(dv.Item(ctr)("counter"), String)
					dt.Rows.Add(rowX)

					ctr += 1
				Loop

				If dt.Rows.Count > 0 Then
					Dim reorder As New PermintaanBarangDT
					Dim mydtrow As DataRow() = dt.Select

					' One PermintaanBarangDT instance is reused, and its fields are overwritten
					' before each UpdateBatal call. The counter text taken from the grid is parsed
					' back to a GUID here.
					For Each arow As DataRow In mydtrow
						With reorder
							.nominta = New SqlString(ProcessNull.GetString(arow("nominta")))
							.Counter = New SqlGuid(ProcessNull.GetString(arow("counter")))
							.Batal = New SqlBoolean(True)
							.User = New SqlString(LoggedOnUserID.Trim.ToUpper)
						End With
						reorder.UpdateBatal()
					Next
				End If

				ctr += 1
			Loop
		End If


		'----------------------------------------------------------------------------
		'Proses distribusi gudang dilakukan dan dibuat BD-nya per kdgudang, kdlokasi
		'----------------------------------------------------------------------------
		If dtTmpDataDist.Rows.Count > 0 Then
			Dim ctr As Integer = 0
			Dim kdgudang As String = ""
			Dim kdlokasi As String = ""
			Dim kodebrg As String = ""
			Dim qtyminta As Double = 0
			Dim qtykirim As Double = 0
			Dim satuanKc As String = ""

			Dim dv As DataView = dtTmpDataDist.DefaultView
			' Sorting by requesting store and location makes each group contiguous, so the scan
			' below can end a group where the key changes.
			dv.Sort = "kdGudang, kdLokasi"

			' The group scan takes the key from the current row and copies rows until the key
			' changes or the view ends. It then steps ctr back one so the ctr += 1 at the bottom
			' lands on the next group's first row. With keys A, A, B: rows 0 and 1 form group A,
			' ctr ends at 1 and becomes 2. Row 2 forms group B, ctr ends at 2 and becomes 3, and
			' the loop stops.
			Do While ctr < dv.Count
				kdgudang = CType(dv.Item(ctr)("kdGudang"), String)
				kdlokasi = CType(dv.Item(ctr)("kdLokasi"), String)

				Dim dt As DataTable = Me.createTmpTableDist

				Dim rowX As DataRow
				Do While True
					If ctr < dv.Count Then
						If Not (kdgudang = CType(dv.Item(ctr)("kdGudang"), String)) Or Not (kdlokasi = CType(dv.Item(ctr)("kdLokasi"), String)) Then
							ctr -= 1
							Exit Do
						End If
					Else
						ctr -= 1
						Exit Do
					End If

					rowX = dt.NewRow
					rowX("kdGudang") = CType(dv.Item(ctr)("kdGudang"), String)
					rowX("kdLokasi") = CType(dv.Item(ctr)("kdLokasi"), String)
					rowX("kodeBrg") = CType(dv.Item(ctr)("kodeBrg"), String)
					rowX("qtyMinta") = CType(dv.Item(ctr)("qtyMinta"), Double)
					rowX("qtyKirim") = CType(dv.Item(ctr)("qtyKirim"), Double)
					rowX("satuanKc") = CType(dv.Item(ctr)("satuanKc"), String)
					' The factor collected from the grid is not carried over. Each line uses 1,
					' the same factor passed to HitungHargaDistribusi.
					rowX("faktor") = 1
					rowX("nominta") = CType(dv.Item(ctr)("nominta"), String)

					Dim distDT As New distribusiDT
					With distDT
						' Prices are computed per line for that line's store, location and item,
						' then copied into the row. SumByKodeBrgDist later keeps the prices of the
						' last merged line.
						.HitungHargaDistribusi(Trim(CType(dv.Item(ctr)("kdGudang"), String)), Trim(CType(dv.Item(ctr)("kdLokasi"), String)), Trim(CType(dv.Item(ctr)("kodeBrg"), String)), 1)
						rowX("harga") = .Harga.Value
						rowX("hargadsr") = .HargaDsr.Value
						rowX("hargastock") = .HargaStock.Value
					End With
					distDT.Dispose()
					distDT = Nothing

					dt.Rows.Add(rowX)

					ctr += 1
				Loop

				If dt.Rows.Count > 0 Then
					' Repeated items in the group are merged before one distribution document is
					' inserted for the group.
					Dim newdt As DataTable = Me.SumByKodeBrgDist(dt)

					Dim reorder As New reorderDistribusi
					' The page's distributing store and location are passed with the grouped lines
					' and the literal "3". Only a True result adds a link to the message and
					' counts as success.
					If reorder.InsertFromKontrol(newdt, Date.Now, Me.LoggedOnUserID, Me.txtKodeGudangDist.Text.Trim, Me.ddlLokasiDist.SelectedItem.Value, "3") Then
						isSuccessProsesPesan = True
						' Format argument {0} is unused. The new document number fills {1} as both
						' the link target and the link text.
						strBuff.AppendFormat("<img src='/qislib/images/BD21298_.gif' />&nbsp; Proses Reorder Distribusi selesai. No. Bukti Distribusi baru: <a href=JavaScript:opendist('{1}')><B>{1}</B></a><br />", "", reorder.NewDistribusiNumber)
					End If

				End If

				ctr += 1
			Loop
		End If

		'----------------------------------------------------------------------------
		'Proses reorder PO dilakukan dan dibuat PO-nya per Supplier
		'----------------------------------------------------------------------------
		If dtTmpDataBatal.Rows.Count > 0 Then
			Dim ctr As Integer = 0
			Dim suppID As String = ""

			Dim dv As DataView = dtTmpDataBatal.DefaultView
			' Sorting by supplier groups the order rows, so each supplier gets one
			' InsertPermintaan call.
			dv.Sort = "pbf ASC"

			Do While ctr < dv.Count
				suppID = CType(dv.Item(ctr)("pbf"), String)

				Dim dt As DataTable = Me.createTmpTable
				Dim rowX As DataRow

				Do While True
					If ctr < dv.Count Then
						If Not suppID = CType(dv.Item(ctr)("pbf"), String) Then
							ctr -= 1
							Exit Do
						End If
					Else
						ctr -= 1
						Exit Do
					End If
					rowX = dt.NewRow
					rowX("kodeBrg") = CType(dv.Item(ctr)("kodeBrg"), String)
					rowX("NamaBrg") = CType(dv.Item(ctr)("NamaBrg"), String)
					rowX("qtyPesan") = CType(dv.Item(ctr)("qtyPesan"), Double)
					rowX("kdGudang") = CType(dv.Item(ctr)("kdGudang"), String)
					rowX("kdLokasi") = CType(dv.Item(ctr)("kdLokasi"), String)
					rowX("satuanBsr") = CType(dv.Item(ctr)("satuanBsr"), String)
					rowX("faktor") = CType(dv.Item(ctr)("faktor"), Double)
					rowX("diskon") = CType(dv.Item(ctr)("diskon"), Double)
					rowX("pbf") = CType(dv.Item(ctr)("pbf"), String)

					dt.Rows.Add(rowX)
					ctr += 1
				Loop

				If dt.Rows.Count > 0 Then
					' SumByKodeBrg merges rows for the same item within this supplier's group.
					Dim newdt As DataTable = Me.SumByKodeBrg(dt)

					Dim reorder As New reorderPO
					' The current date and its HH:mm time are passed along with the upper-cased
					' user id.
					If reorder.InsertPermintaan(newdt, Date.Now, Format(Date.Now, "HH:mm"), Me.LoggedOnUserID.Trim.ToUpper) Then
						isSuccessProsesPesan = True
						' The supplier code is HTML-encoded before it goes into the message
						' markup.
						strBuff.AppendFormat("<img src='/qislib/images/BD21298_.gif' />&nbsp; Proses Pembuatan PO selesai. Kode Supplier : <b>{0}</b> No.Bukti PO baru : <a href=JavaScript:openpo('{1}')><B>{1}</B></a><br />", Server.HtmlEncode(suppID), reorder.NewPONumber)
					End If
				End If

				ctr += 1
			Loop
		End If

		'update ke database status proses yang berupa kedua proses sudah dilakukan
		If isSuccessProsesPesan Then
			' Runs when at least one distribution or PO insert returned True, and marks every
			' request row sent for distribution as processed. As in the cancel step, the inner
			' loop takes all rows at once.
			If dtTmpDist.Rows.Count > 0 Then
				Dim ctr As Integer = 0
				Dim suppID As String = ""

				Dim dv As DataView = dtTmpDist.DefaultView

				Do While ctr < dv.Count
					Dim dt As DataTable = Me.createTmpTablePermintaan

					Dim rowX As DataRow
					Do While True
						If Not (ctr < dv.Count) Then
							ctr -= 1
							Exit Do
						End If

						rowX = dt.NewRow
						rowX("nominta") = CType(dv.Item(ctr)("nominta"), String)
						rowX("counter") = CType(dv.Item(ctr)("counter"), String)
						dt.Rows.Add(rowX)

						ctr += 1
					Loop

					If dt.Rows.Count > 0 Then
						Dim reorder As New PermintaanBarangDT
						Dim mydtrow As DataRow() = dt.Select

						For Each arow As DataRow In mydtrow
							With reorder
								.nominta = New SqlString(ProcessNull.GetString(arow("nominta")))
								.Counter = New SqlGuid(ProcessNull.GetString(arow("counter")))
								.Proses = New SqlBoolean(True)
								.User = New SqlString(LoggedOnUserID.Trim.ToUpper)
							End With
							reorder.UpdateProses()
						Next
					End If

					ctr += 1
				Loop
			End If

			' Only a successful insert switches to the message view. A run that only cancels keeps
			' the header shown, and btnProcess_Click just reloads the grid.
			Me.lblMessage.Text = strBuff.ToString
			ShowPanel(Me.pnlHeader, False)
			ShowPanel(Me.pnlMessage, True)
		End If
	End Sub

	''' <summary>
	''' Splits the trimmed text on either bracket and returns the second piece. "Name [S01]" splits
	''' into "Name ", "S01" and an empty piece, giving "S01". Text with no bracket gives a single
	''' piece and an empty result.
	''' </summary>
	Private Function GetSupplierID(ByVal [string] As String) As String
		Dim st As String = Trim([string])
		Dim arr1 As String() = st.Split(New Char() {"["c, "]"c})
		If arr1.Length < 2 Then Return String.Empty
		Return arr1(1)
	End Function

	''' <summary>
	''' Merges order rows by item code and sums qtyPesan. Name, store, location, unit, factor,
	''' discount and supplier come from the last row of each group. Example: rows ordering 2 and 3
	''' of one item give one row ordering 5. It uses the same group scan as ProsesDataGrid.
	''' </summary>
	Private Function SumByKodeBrg(ByVal tbl As DataTable) As DataTable
		Dim dtX As DataTable = Me.createTmpTable
		If tbl.Rows.Count > 0 Then
			Dim ctr As Integer = 0
			Dim kodeBrg As String
			Dim qtyTotalPesan As Double = 0

			Dim dv As DataView = tbl.DefaultView
			dv.Sort = "kodebrg ASC"
			Do While ctr < dv.Count
				kodebrg = CType(dv.Item(ctr)("kodeBrg"), String)
				qtyTotalPesan = 0

				Do While True
					If ctr < dv.Count Then
						If Not Trim(kodebrg) = Trim(CType(dv.Item(ctr)("kodeBrg"), String)) Then
							ctr -= 1
							Exit Do
						End If
					Else
						ctr -= 1
						Exit Do
					End If

					qtyTotalPesan += CType(dv.Item(ctr)("qtyPesan"), Double)
					ctr += 1
				Loop

				Dim rowX As DataRow
				rowX = dtX.NewRow
				' After the scan, ctr points at the group's last row, which supplies the fields
				' that are not summed.
				rowX("kodeBrg") = CType(dv.Item(ctr)("kodeBrg"), String)
				rowX("NamaBrg") = CType(dv.Item(ctr)("NamaBrg"), String)
				rowX("kdgudang") = CType(dv.Item(ctr)("kdgudang"), String)
				rowX("kdlokasi") = CType(dv.Item(ctr)("kdlokasi"), String)
				rowX("qtyPesan") = qtyTotalPesan
				rowX("satuanBsr") = CType(dv.Item(ctr)("satuanBsr"), String)
				rowX("faktor") = CType(dv.Item(ctr)("faktor"), Double)
				rowX("diskon") = CType(dv.Item(ctr)("diskon"), Double)
				rowX("pbf") = CType(dv.Item(ctr)("pbf"), String)

				dtX.Rows.Add(rowX)

				ctr += 1
			Loop
		End If

		Return dtX
	End Function

	''' <summary>
	''' Merges transfer rows keyed on store, location and item, summing both requested and sent
	''' quantities. Prices and the request number come from the last row of each group. Example:
	''' two rows sending 4 and 6 of one item from one location give one row sending 10.
	''' </summary>
	Private Function SumByKodeBrgDist(ByVal tbl As DataTable) As DataTable
		Dim dtX As DataTable = Me.createTmpTableDist
		If tbl.Rows.Count > 0 Then
			Dim ctr As Integer = 0
			Dim kdgudang, kdlokasi, kodebrg As String
			Dim qtyminta, qtykirim As Double
			qtyminta = 0
			qtykirim = 0

			Dim dv As DataView = tbl.DefaultView
			' The view is sorted on all three key columns, so groups are contiguous, and a change
			' in any one of them ends a group.
			dv.Sort = "kdGudang, kdLokasi, kodebrg"
			Do While ctr < dv.Count
				kdgudang = CType(dv.Item(ctr)("kdGudang"), String)
				kdlokasi = CType(dv.Item(ctr)("kdLokasi"), String)
				kodebrg = CType(dv.Item(ctr)("kodeBrg"), String)

				qtyminta = 0
				qtykirim = 0

				Do While True
					If ctr < dv.Count Then
						If Not Trim(kdgudang) = Trim(CType(dv.Item(ctr)("kdGudang"), String)) Or Not Trim(kdlokasi) = Trim(CType(dv.Item(ctr)("kdLokasi"), String)) Or Not Trim(kodebrg) = Trim(CType(dv.Item(ctr)("kodeBrg"), String)) Then
							ctr -= 1
							Exit Do
						End If
					Else
						ctr -= 1
						Exit Do
					End If

					qtyminta += CType(dv.Item(ctr)("qtyMinta"), Double)
					qtykirim += CType(dv.Item(ctr)("qtyKirim"), Double)
					ctr += 1
				Loop

				Dim rowX As DataRow
				rowX = dtX.NewRow
				rowX("kdGudang") = CType(dv.Item(ctr)("kdGudang"), String)
				rowX("kdLokasi") = CType(dv.Item(ctr)("kdLokasi"), String)
				rowX("kodeBrg") = CType(dv.Item(ctr)("kodeBrg"), String)
				rowX("qtyMinta") = qtyminta
				rowX("qtyKirim") = qtykirim
				rowX("satuanKc") = CType(dv.Item(ctr)("satuanKc"), String)
				' The factor is set to 1 whatever the input rows held.
				rowX("faktor") = 1

				rowX("harga") = CType(dv.Item(ctr)("harga"), Double)
				rowX("hargadsr") = CType(dv.Item(ctr)("hargadsr"), Double)
				rowX("hargastock") = CType(dv.Item(ctr)("hargastock"), Double)
				rowX("nominta") = CType(dv.Item(ctr)("nominta"), String)

				dtX.Rows.Add(rowX)

				ctr += 1
			Loop
		End If

		Return dtX
	End Function

	''' <summary>
	''' Column layout for order rows. It is used for the collected rows and for the per-supplier and
	''' summed tables, so the column names must match the keys read in ProsesDataGrid and
	''' SumByKodeBrg.
	''' </summary>
	Private Function createTmpTable() As DataTable
		Dim dtTable As DataTable = New DataTable()
		With dtTable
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

		Return dtTable
	End Function

	''' <summary>
	''' Column layout for distribution lines. The price columns are filled only in the per-group
	''' tables built in ProsesDataGrid and in the merged rows.
	''' </summary>
	Private Function createTmpTableDist() As DataTable
		Dim dtTable As DataTable = New DataTable()
		With dtTable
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

		Return dtTable
	End Function

	''' <summary>
	''' Holds request number and counter pairs. The counter is kept as text and converted back to a
	''' GUID when the update is sent.
	''' </summary>
	Private Function createTmpTablePermintaan() As DataTable
		Dim dtTmp As DataTable = New DataTable

		With dtTmp
			.Columns.Add("nominta", Type.GetType("System.String"))
			.Columns.Add("counter", Type.GetType("System.String"))
		End With

		Return dtTmp
	End Function

	''' <summary>
	''' Looks up the store by the trimmed code in the textbox and writes its name into the paired
	''' box, or clears the box when no current record matches. The business object is disposed after
	''' the lookup.
	''' </summary>
	Private Sub _openGudang(ByRef txtGudang As TextBox, ByRef lblGudang As TextBox)
		Dim myBO As New gudang
		With myBO
			.KdGudang = New SqlString(txtGudang.Text.Trim)

			If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
				lblGudang.Text = .NmGudang.Value.Trim
			Else
				lblGudang.Text = String.Empty
			End If
		End With

		myBO.Dispose()
		myBO = Nothing
	End Sub
#End Region

End Class
End Namespace
