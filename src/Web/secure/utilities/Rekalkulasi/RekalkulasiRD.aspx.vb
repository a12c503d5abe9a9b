' Looks up a registration by the number typed into txtNoRegistrasi, fills the patient and
' guarantor header fields, and lists its resepHd rows in gridResep. When btnProses is clicked,
' each checked row is passed to _prosesRekalkulasi, which reprices every resepDt line and saves
' the results through UpdateRekal. The header methods run in a set order: _openRegistrasi fills
' NoRM and kdjmbayar first, because _openPasien and _openPenjamin read those text boxes. The
' grid's DataView is kept in session "DictatedDV", and sorting reuses it with session "SortExp"
' and "SortDir" rather than querying again.
#Region " Imports System "

Option Explicit On

Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Web.UI.WebControls
Imports System.Drawing
Imports System.Web.UI

#End Region

#Region " Imports DRAVANIX "

Imports DRAVANIX.BussinessRules
Imports DRAVANIX.BussinessRules.RawatDarurat

#End Region


Namespace Web.secure.utilities.Rekalkulasi
	Partial Public Class RekalkulasiRD
		Inherits PageBase

#Region " Private Const "
		''' <summary>
		''' The PageBase default indexer checks this ID, and a False result stops the request with
		''' an access-denied exception before any setup runs.
		''' </summary>
		Private MODULE_ID As String = "86003"
#End Region

#Region " Page Event Handlers "
		Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
			If Not Me(MODULE_ID) Then
				Throw New Exception(CommonFunction.MSG_ACCESS_DENIED)
			End If

			' Setup runs only on the first request, and on postbacks the controls keep their
			' viewstate values.
			If IsPostBack Then Exit Sub

			Me.prepareScreen()
			lblKeterangan.Visible = False

			' Add Event Handler
			lBtnNoRegistrasi.Attributes.Add("OnClick", "ShowDialogRegRd('" & txtNoRegistrasi.ClientID & "');")
			' txtNoRegistrasi has just been cleared, so the grid binds for an empty Noreg, which
			' also seeds the session DataView used by sorting.
			Me._updateViewGrid()
			Me.DataBind()
		End Sub

		''' <summary>
		''' The header is refilled before the grid is rebound, so both reflect the same registration
		''' number.
		''' </summary>
		Private Sub txtNoRegistrasi_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtNoRegistrasi.TextChanged
			lblKeterangan.Visible = False
			Me._openRegistrasi()
			Me._updateViewGrid()
		End Sub

		Private Sub btnProses_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProses.Click
			Dim myItem As DataGridItem
			Dim _chkPesan As CheckBox
			Dim _lblNoResep As Label
			' Only rows whose _chkPesan is checked are recalculated, one _prosesRekalkulasi call
			' per row. The grid is then requeried to show new totals, and lblKeterangan is shown
			' even when nothing was checked.
			For Each myItem In gridResep.Items
				_chkPesan = myItem.FindControl("_chkPesan")
				_lblNoResep = myItem.FindControl("_lblNoResep")
				If _chkPesan.Checked Then
					_prosesRekalkulasi(_lblNoResep.Text.Trim)
				End If
			Next
			Me._updateViewGrid()
			lblKeterangan.Visible = True
		End Sub

		''' <summary>
		''' Each call replaces the session DataView, so any sort set earlier by BindDataGrid is
		''' lost.
		''' </summary>
		Private Sub _updateViewGrid()
			Dim [myClass] As New DRAVANIX.BussinessRules.RawatDarurat.resepHd
			Dim dtb As DataTable
			With [myClass]
				.Noreg = txtNoRegistrasi.Text.Trim
				dtb = .SelectAll_byNoreg
			End With
			[myClass].Dispose()
			[myClass] = Nothing

			gridResep.DataSource = dtb.DefaultView
			gridResep.DataBind()
			Session("DictatedDV") = dtb.DefaultView
		End Sub

		Private Sub gridResep_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles gridResep.ItemCommand
			Dim cmdName As String = e.CommandName
			Dim _lblNoResep As Label
			Select Case cmdName
				Case "__ResepDt"
					_lblNoResep = e.Item.FindControl("_lblNoResep")
					' Writes a script into the response that opens the detail page in a new
					' window, with the trimmed resep number placed in the query string.
					Response.Write("<script language=javascript>window.open('" & DRAVANIX.Web.PageBase.UrlBase & "/utilities/Rekalkulasi/InfoResepRD.aspx?nr=" & _lblNoResep.Text.Trim & "',null,'status=no,resizable=yes,toolbar=no,menubar=no,location=no;')</script>")
			End Select
		End Sub

		Private Sub gridResep_ItemCreated(ByVal sender As Object, ByVal e As DataGridItemEventArgs) Handles gridResep.ItemCreated
			' Header and footer rows have no _chkPesan, so FindControl would return Nothing there,
			' and only data rows get the click attribute.
			If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
				Dim _chkPesan As CheckBox = e.Item.FindControl("_chkPesan")
				' add some attributes to support single key posting
				_chkPesan.Attributes.Add("OnClick", "javascript:colorRow(this);")
			End If
		End Sub


#End Region

#Region " Private Method "

		Private Sub prepareScreen()
			txtNoRegistrasi.Text = String.Empty
			txtNoRekamMedis.Text = String.Empty
			txtNamaPasien.Text = String.Empty
			txtJenisKelamin.Text = String.Empty
			txtTanggalLahir.Text = String.Empty
			txtUmur.Text = String.Empty
			txtTanggalReg.Text = String.Empty
			txtKdJMBayar.Text = String.Empty
			txtNamaPenjaminBayar.Text = String.Empty
		End Sub

		''' <summary>
		''' When no current record matches, prepareScreen clears every header box, including
		''' txtNoRegistrasi itself, so the later _updateViewGrid queries with an empty Noreg.
		''' </summary>
		Private Sub _openRegistrasi()
			Dim [myClass] As New DRAVANIX.BussinessRules.RawatDarurat.Registrasi
			With [myClass]
				.NoReg = txtNoRegistrasi.Text.Trim
				If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
					txtNoRekamMedis.Text = .NoRM.Value.Trim
					txtTanggalReg.Text = Format(.tgldatang.Value, "dd-MM-yyyy")
					txtKdJMBayar.Text = .kdjmbayar.Value.Trim
					Me._openPasien()
					Me._openPenjamin()
				Else
					prepareScreen()
				End If
			End With
			[myClass].Dispose()
			[myClass] = Nothing
		End Sub

		Private Sub _openPasien()
			Dim [myClass] As New Pasien
			With [myClass]
				.Norm = Trim(txtNoRekamMedis.Text)
				If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
					' The shown name is Nama and Marga joined by one space, and if Marga is blank
					' a trailing space remains.
					txtNamaPasien.Text = .Nama.Value.Trim & " " & .Marga.Value.Trim
					txtJenisKelamin.Text = .kdseks.Value.Trim
					txtTanggalLahir.Text = Format(.TglLahir.Value, "dd-MM-yyyy")
					Me._updateUmur(.TglLahir.Value)
				Else
					txtNamaPasien.Text = String.Empty
					txtJenisKelamin.Text = String.Empty
					txtTanggalLahir.Text = String.Empty
					txtUmur.Text = String.Empty
				End If
			End With
			[myClass].Dispose()
			[myClass] = Nothing
		End Sub

		Private Sub _openPenjamin()
			Dim [myClass] As New StdfieldDT
			With [myClass]
				' The guarantor name comes from the StdfieldDT row keyed by field "JMBAYAR" and
				' the kdjmbayar code filled by _openRegistrasi.
				.KdField = "JMBAYAR"
				.KdUser = txtKdJMBayar.Text
				If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
					txtNamaPenjaminBayar.Text = .NmKdUser.Value.Trim
				Else
					txtNamaPenjaminBayar.Text = String.Empty
				End If
			End With
			[myClass].Dispose()
			[myClass] = Nothing
		End Sub

		''' <summary>
		''' Only whole years reach txtUmur, and the months and days exist only to decide whether to
		''' borrow a year. For example, birth month 8 day 20 against current month 8 day 10 with a
		''' year gap of 24 gives day -10 and month -1 after the borrow, then month 11 and 24 becomes
		''' 23.
		''' </summary>
		Private Sub _updateUmur(ByVal dtTglLahir As Date)
			Dim intTahun As Integer
			Dim intBulan As Integer
			Dim intHari As Integer
			intTahun = (DateAndTime.Year(Now) - DateAndTime.Year(dtTglLahir))
			intBulan = (DateAndTime.Month(Now) - DateAndTime.Month(dtTglLahir))
			intHari = (DateAndTime.Day(Now) - DateAndTime.Day(dtTglLahir))
			If intHari < 0 Then
				' Now minus its own day number lands on the last day of the previous month, so
				' this adds that month's length, such as 30 or 31.
				intHari += DateAndTime.Day(Date.FromOADate(DateAndTime.Now.ToOADate - DateAndTime.Day(Date.Now)))
				intBulan -= 1
			End If
			If intBulan < 0 Then
				intBulan += 12
				intTahun -= 1
			End If
			txtUmur.Text = Convert.ToString(intTahun)
		End Sub

		Private Sub _prosesApproval(ByVal _noresep As String)

		End Sub

		Private Sub _batalApproval(ByVal _noresep As String)

		End Sub

		''' <summary>
		''' Reads the resepHd header for its Dokter code, then rebuilds one priced row per resepDt
		''' line and saves the whole table in one UpdateRekal call.
		''' </summary>
		Private Sub _prosesRekalkulasi(ByVal _noresep As String)
			' ambil resep HD untuk mendapatkan kdDokter
			Dim cTmp As New RawatDarurat.resepHd
			Dim cKdDokter As String
			With cTmp
				.Noresep = _noresep.Trim
				' If the header is missing, the doctor code stays empty and recalculation still
				' goes ahead.
				If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
					cKdDokter = .Dokter.Value.Trim
				Else : cKdDokter = String.Empty
				End If
			End With
			cTmp.Dispose()
			cTmp = Nothing

			' iterate resep derivative untuk memperbaharui rekalkulasi
			Dim dtb As DataTable
			dtb = create_tblobat()
			Dim myOrderDt As New DRAVANIX.BussinessRules.RawatDarurat.resepDt
			Dim dtl As DataTable
			With myOrderDt
				.Noresep = _noresep.Trim
				dtl = .SelectByNoResep()
			End With

			Dim drw As DataRow
			For Each drw In dtl.Rows
				Dim _Counter As Guid = CType(drw.Item("counter"), Guid)
				Dim _kdbarang As String = DRAVANIX.Common.ProcessNull.GetString(drw.Item("kdbarang")).Trim
				Dim _hasil As Decimal = DRAVANIX.Common.ProcessNull.GetDecimal(drw.Item("hasil"))
				Dim _embalace As Decimal = DRAVANIX.Common.ProcessNull.GetDecimal(drw.Item("embalace"))
				Dim _embalaceO As Decimal = DRAVANIX.Common.ProcessNull.GetDecimal(drw.Item("embalaceO"))
				Dim _uangR As Decimal = DRAVANIX.Common.ProcessNull.GetDecimal(drw.Item("uangR"))

				' cari harga obat & markup berdasarkan kelompok kelas
				Dim objListPrice As Price = CommonFunction_.GetPriceObatRDarurat(txtNoRegistrasi.Text.Trim, _kdbarang.Trim)
				Dim _markup As Decimal = objListPrice.markup
				Dim _harga As Decimal = objListPrice.komptr1
				Dim _selisih As Decimal = objListPrice.komptr1sl
				Dim _coverage As Decimal = objListPrice.komptr1bb
				Dim _pdiskon As Decimal = objListPrice.pdiskon

				' hitung diskon
				Dim _diskon As Decimal = _hasil * ((_harga + _selisih) * _pdiskon / 100)

				' hitung uang racikan
				Dim _uangRacikan As Decimal = CommonFunction.pbulat((_hasil * _harga) * (1 - (_pdiskon / 100)), 50) + _
																		 CommonFunction.pbulat((_hasil * _selisih) * (1 - (_pdiskon / 100)), 50)

				' hitung jumlah tagihan
				Dim _jumlah As Decimal = _uangRacikan + _embalace + _embalaceO + _uangR

				' Discount is hasil × (harga + selisih) × pdiskon / 100, so hasil 2, harga 1000,
				' selisih 200 and pdiskon 10 gives 240. The harga and selisih parts of
				' _uangRacikan are discounted (1800 and 360 here) and passed to pbulat with 50
				' separately before being added. Embalace, embalaceO and uangR are added
				' unchanged, while markup and coverage are only stored.
				Dim row As DataRow
				row = dtb.NewRow
				row.Item("noresep") = _noresep.Trim
				' The counter Guid of the source resepDt row is carried over so that each
				' recalculated row can be tied back to its line.
				row.Item("counter") = _Counter
				row.Item("markup") = _markup
				row.Item("harga") = _harga
				row.Item("selisih") = _selisih
				row.Item("coverage") = _coverage
				row.Item("diskonpc") = _pdiskon
				row.Item("diskon") = _diskon
				row.Item("jumlah") = _jumlah
				dtb.Rows.Add(row)
			Next

			' simpan hasil rekalkulasi
			With myOrderDt
				' These header values are set on the same object that did the select, just before
				' UpdateRekal receives the built table.
				.noReg = txtNoRegistrasi.Text.Trim
				.Noresep = _noresep.Trim
				.kdDokter = cKdDokter.Trim
				.Updater = LoggedOnUserID.Trim
				.Lupdate = DateAndTime.Now
				.UpdateRekal(dtb)
			End With
			myOrderDt.Dispose()
			myOrderDt = Nothing
		End Sub

		''' <summary>
		''' Column names and types must match the names written in _prosesRekalkulasi, since a name
		''' not in this schema throws at row.Item.
		''' </summary>
		Private Function create_tblobat() As DataTable
			Dim dtb As New DataTable
			With dtb
				.Columns.Add("noresep", Type.GetType("System.String"))
				.Columns.Add("counter", Type.GetType("System.Guid"))
				.Columns.Add("markup", Type.GetType("System.Decimal"))
				.Columns.Add("harga", Type.GetType("System.Decimal"))
				.Columns.Add("selisih", Type.GetType("System.Decimal"))
				.Columns.Add("coverage", Type.GetType("System.Decimal"))
				.Columns.Add("diskonpc", Type.GetType("System.Decimal"))
				.Columns.Add("diskon", Type.GetType("System.Decimal"))
				.Columns.Add("jumlah", Type.GetType("System.Decimal"))
			End With

			Return dtb
		End Function

#End Region

#Region " DataGrid Event, Sort, and Paging "

		''' <summary>
		''' A new column always starts ascending, and clicking the same column again toggles between
		''' asc and desc.
		''' </summary>
		Private Sub gridResep_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridResep.SortCommand
			' sorting
			Dim sortExpression As String = CStr(Session("SortExp"))
			Dim sortDirection As String = CStr(Session("SortDir"))

			' if column clicked 1st time then ...
			If Not (sortExpression = e.SortExpression) Then
				sortExpression = e.SortExpression
				sortDirection = "asc"
			Else ' column clicked more than once..
				If (sortDirection = "asc") Then
					sortDirection = "desc"
				Else
					sortDirection = "asc"
				End If
			End If
			' we need to keep this data member
			Session("SortExp") = sortExpression
			' The sort state lives in session, so it is shared by every page in the same session
			' that uses these keys.
			Session("SortDir") = sortDirection

			Call Me.BindDataGrid(sortExpression & " " & sortDirection)
		End Sub

		Private Sub BindDataGrid(ByVal sortExpression As String)
			' the dataview is retrieved from the disconnected datatable in the session object
			Dim dataView As DataView = CType(Session("DictatedDV"), DataView)

			' An empty expression keeps the DataView's current sort. Any other value is set on the
			' session DataView, and the grid is rebound without querying again.
			If (sortExpression.Length > 0) Then
				dataView.Sort = sortExpression
				Session("DictatedDV") = dataView
			End If

			gridResep.DataSource = dataView
			gridResep.DataBind()
		End Sub

#End Region

	End Class
End Namespace
