' Lets a user pick an outpatient registration, fills in its patient, clinic and payer details,
' lists its prescriptions in a grid, and recomputes the prices of the prescriptions the user
' ticks. Typing or choosing a registration number raises the text-changed handler, which fills the
' header fields through a chain of lookups and then re-queries the grid. The process button walks
' the grid rows, recalculates each ticked prescription and then re-queries the grid. The grid's
' view is kept in session under "DictatedDV", and sorting reuses that stored view together with
' the column and direction also kept in session.
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Web
Imports System.Web.UI.WebControls
Imports DRAVANIX.BussinessRules
Imports DRAVANIX.Common

Namespace Web.secure.utilities.Rekalkulasi
Public Class RekalkulasiRJ
    Inherits PageBase

    ''' <summary>
    ''' Passed to the base page's indexer in Page_Load to decide whether this user may open the
    ''' page.
    ''' </summary>
    Private MODULE_ID As String = "86002"

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The access check runs on every request, postbacks included, before any other work.
        If Not Me(MODULE_ID) Then Throw New Exception("ACCESS DENIED<br/>You might not have permission to view this directory or page.<br/>If you believe you should be able to view this directory or page, please contact your System Administrator.")
        ' On postback the fields keep their values, so setup runs only on the first request.
        If IsPostBack = True Then Exit Sub

        ' Blanks every header field, the registration number included, so the first grid query
        ' below runs with an empty number.
        prepareScreen()

        lblKeterangan.Visible = False

        ' The client ID is passed because the rendered id of the textbox differs from its server
        ' ID, and the dialog script needs the rendered one to reach the box.
        lBtnNoRegistrasi.Attributes.Add("OnClick", "ShowDialogRegRj('" & txtNoRegistrasi.ClientID & "');")
        _updateViewGrid()

        DataBind()
    End Sub

    Private Sub txtNoRegistrasi_TextChanged(sender As Object, e As System.EventArgs) Handles txtNoRegistrasi.TextChanged
        lblKeterangan.Visible = False
        ' If the number is not found, every header field is cleared, the typed number included.
        ' The grid is still re-queried with the text that remains in the box.
        _openRegistrasi()
        _updateViewGrid()
    End Sub

    Private Sub btnProses_Click(sender As Object, e As System.EventArgs) Handles btnProses.Click
        ' The grid is not rebound before this loop, so the rows and their checkbox states are the
        ' ones restored from the last postback.
        For Each _item As DataGridItem In gridResep.Items
            Dim _chkPesan As CheckBox = DirectCast(_item.FindControl("_chkPesan"), CheckBox)
            Dim _lblNoResep As Label = DirectCast(_item.FindControl("_lblNoResep"), Label)
            If _chkPesan.Checked Then
                ' Each ticked prescription is recalculated and saved on its own. An exception on
                ' one row stops the loop, so the ticked rows after it are not processed.
                _prosesRekalkulasi(_lblNoResep.Text.Trim())
            End If
        Next

        ' Rebinding shows the recalculated values and replaces the stored session view. Only after
        ' that is the result label shown.
        _updateViewGrid()
        lblKeterangan.Visible = True
    End Sub

    Private Sub _updateViewGrid()
        Dim _objHD As New resepHd
        Dim _tblHD As DataTable
        With _objHD
            .Noreg = New SqlString(txtNoRegistrasi.Text.Trim)
            _tblHD = .SelectAll_byNoreg()
        End With
        ' The business object is released before binding. The table it returned stays in use.
        _objHD.Dispose() : _objHD = Nothing

        gridResep.DataSource = _tblHD.DefaultView
        gridResep.DataBind()

        ' Sorting reads this view back instead of running a new query, so a sort shows the data as
        ' of the last refresh.
        Session("DictatedDV") = _tblHD.DefaultView
    End Sub

    Private Sub gridResep_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles gridResep.ItemCommand
        Select Case e.CommandName
            Case "__ResepDt"
                Dim _lblNoResep As Label = DirectCast(e.Item.FindControl("_lblNoResep"), Label)
                ' The prescription number from the clicked row goes into the "nr" query value. The
                ' detail page opens in a new window through a script written into the response.
                Response.Write("<script language=javascript>window.open('" & UrlBase & _
                  "/utilities/Rekalkulasi/InfoResepRJ.aspx?nr=" & _lblNoResep.Text.Trim & "',null,'status=no,resizable=yes,toolbar=no,menubar=no,location=no;')</script>")
        End Select
    End Sub

    Private Sub gridResep_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridResep.ItemCreated
        ' Header and footer rows have no checkbox, and FindControl would return Nothing for them,
        ' so only data rows are wired.
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            Dim _chkPesan As CheckBox = DirectCast(e.Item.FindControl("_chkPesan"), CheckBox)
            _chkPesan.Attributes.Add("OnClick", "javascript:colorRow(this);")
        End If
    End Sub

#Region "Custom Function"
    Private Sub prepareScreen()
        txtNoRegistrasi.Text = String.Empty
        txtNoRekamMedis.Text = String.Empty
        txtNamaPasien.Text = String.Empty
        txtJenisKelamin.Text = String.Empty
        txtTanggalLahir.Text = String.Empty
        txtUmur.Text = String.Empty
        txtTanggalReg.Text = String.Empty
        txtKodePoliklinik.Text = String.Empty
        txtNamaPoliklinik.Text = String.Empty
        txtKdJMBayar.Text = String.Empty
        txtNamaPenjaminBayar.Text = String.Empty
    End Sub

    Private Sub _openRegistrasi()
        Dim _objRegistrasi As New DRAVANIX.BussinessRules.Registrasi
        With _objRegistrasi
            .noreg = New SqlString(txtNoRegistrasi.Text.Trim)

            ' The registration number, clinic code and payer code must be written to their
            ' textboxes before the three lookups below run, because each lookup takes its key from
            ' those boxes.
            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                txtNoRekamMedis.Text = .Norm.Value.Trim
                txtTanggalReg.Text = Format(.TglReg.Value, "dd-MM-yyyy")
                txtKodePoliklinik.Text = .KdPoli.Value.Trim
                txtKdJMBayar.Text = .KdJmBayar.Value.Trim

                _openPasien()
                _openPoliklinik()
                _openPenjamin()
            Else
                prepareScreen()
            End If
        End With
        _objRegistrasi.Dispose() : _objRegistrasi = Nothing
    End Sub

    Private Sub _openPasien()
        Dim _objPasien As New DRAVANIX.BussinessRules.Pasien
        With _objPasien
            ' The key comes from txtNoRekamMedis, which _openRegistrasi fills just before this
            ' call.
            .Norm = New SqlString(Trim(txtNoRekamMedis.Text))
            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                ' The displayed name joins Nama and Marga with one space.
                txtNamaPasien.Text = .Nama.Value.Trim & " " & .Marga.Value.Trim
                txtJenisKelamin.Text = .kdseks.Value.Trim
                txtTanggalLahir.Text = Format(.TglLahir.Value, "dd-MM-yyyy")

                _updateUmur(.TglLahir.Value)
            Else
                txtNamaPasien.Text = String.Empty
                txtJenisKelamin.Text = String.Empty
                txtTanggalLahir.Text = String.Empty
                txtUmur.Text = String.Empty
            End If
        End With
        _objPasien.Dispose() : _objPasien = Nothing
    End Sub

    Private Sub _openPoliklinik()
        Dim _objPoli As New Poli
        With _objPoli
            .kdpoli = New SqlString(txtKodePoliklinik.Text.Trim)
            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                txtNamaPoliklinik.Text = .nmpoli.Value.ToString
            Else
                txtNamaPoliklinik.Text = String.Empty
            End If
        End With
        _objPoli.Dispose() : _objPoli = Nothing
    End Sub

    Private Sub _openPenjamin()
        Dim _objStandard As New DRAVANIX.BussinessRules.StdfieldDT
        With _objStandard
            ' The payer name is looked up in the standard-field table by the fixed field code
            ' "JMBAYAR" and the payer code from the registration.
            .KdField = New SqlString("JMBAYAR")
            .KdUser = New SqlString(txtKdJMBayar.Text)
            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                txtNamaPenjaminBayar.Text = .NmKdUser.Value.Trim
            Else
                txtNamaPenjaminBayar.Text = String.Empty
            End If
        End With
        _objStandard.Dispose() : _objStandard = Nothing
    End Sub

    ''' <summary>
    ''' Computes age in whole years by subtracting the year, month and day parts separately and then
    ''' borrowing. Born 20-05-1990, today 10-03-2024: the raw differences are 34 years, -2 months
    ''' and -10 days. The day borrow adds 29 and sets months to -3. The month borrow sets months to
    ''' 9 and years to 33.
    ''' </summary>
    Private Sub _updateUmur(ByVal dtTglLahir As Date)
        Dim _umurThn As Integer = Year(Now) - Year(dtTglLahir)
        Dim _umurBln As Integer = Month(Now) - Month(dtTglLahir)
        Dim _umurHari As Integer = Day(Now) - Day(dtTglLahir)

        If _umurHari < 0 Then
            ' Subtracting today's day-of-month from today gives the last day of the previous
            ' month. From 10-03-2024, ten days back is 29-02-2024, so 29 days are added.
            _umurHari += DateAndTime.Day(Date.FromOADate(Now.ToOADate - DateAndTime.Day(System.DateTime.Now)))
            _umurBln -= 1
        End If

        If _umurBln < 0 Then
            _umurBln += 12
            _umurThn -= 1
        End If
        ' Only the year count is shown. The month and day values only serve the borrowing above.
        txtUmur.Text = System.Convert.ToString(_umurThn)
    End Sub

    Private Sub _prosesApproval(ByVal _noresep As String)

    End Sub

    Private Sub _batalApproval(ByVal _noresep As String)

    End Sub

    ''' <summary>
    ''' Reads the prescription's doctor from its header and builds one new price row per detail
    ''' line. UpdateRekal then applies all rows together with the registration, doctor, user and
    ''' time.
    ''' </summary>
    Private Sub _prosesRekalkulasi(ByVal _noresep As String)
        Dim _objHd As New resepHd
        Dim _dokter As String
        With _objHd
            .Noresep = New SqlString(_noresep.Trim)
            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                _dokter = .Dokter.Value.Trim
            Else
                ' If no header is found, the update below is sent an empty doctor code.
                _dokter = String.Empty
            End If
        End With
        _objHd.Dispose() : _objHd = Nothing
        Dim _objSetvar As New SetVar
        Dim _txtkdpenjamin As String = String.Empty
        Dim _kelas As String = String.Empty
        _txtkdpenjamin = _objSetvar.GetValue("kdpnjfarmasi", "RS_")
        _kelas = _objSetvar.GetValue("kdkelasrj", "RS_")
        Dim _tbl As DataTable = create_tblobat()
        Dim _objDT As New resepDt
        Dim _tblDT As DataTable
        With _objDT
            .Noresep = New SqlString(_noresep.Trim)
            _tblDT = .SelectByNoResep()
        End With

        ' Each detail line yields one output row carrying its counter GUID, so the update can be
        ' matched back to that exact line.
        For Each _rowDT As DataRow In _tblDT.Rows
            Dim _counter As Guid = CType(_rowDT.Item("counter"), Guid)
            Dim _kdbarang As String = ProcessNull.GetString(_rowDT.Item("kdbarang")).Trim
            Dim _jumlah As Decimal = ProcessNull.GetDecimal(_rowDT.Item("hasil"))
            Dim _embalace As Decimal = ProcessNull.GetDecimal(_rowDT.Item("embalace"))
            Dim _embalaceO As Decimal = ProcessNull.GetDecimal(_rowDT.Item("embalaceO"))
            Dim _jasa As Decimal = ProcessNull.GetDecimal(_rowDT.Item("uangR"))

            'AMBIL HARGA
            Dim _objPrice As Price = CommonFunction_.GetPriceObatRJalan(txtNoRegistrasi.Text.Trim, _kdbarang.Trim)
            ' Prices are fetched for each item and depend on both the registration and the item
            ' code.
            Dim _markup As Decimal = _objPrice.markup
            Dim _harga As Decimal
            Dim _hargaSelisih As Decimal
            Dim _subsidiPC As Decimal
            Dim _diskonPC As Decimal
            Dim _diskon As Decimal
            Dim _hargaDiskon As Decimal
            Dim _jumlahHarga As Decimal

            _harga = _objPrice.komptr1
            _hargaSelisih = _objPrice.komptr1sl
            _subsidiPC = _objPrice.komptr1bb
            _diskonPC = _objPrice.pdiskon


            ' With quantity 2, price 1000, price difference 200 and 10 percent: 2 × (1200 × 10 /
            ' 100) = 240. This amount is stored unrounded.
            _diskon = _jumlah * ((_harga + _hargaSelisih) * _diskonPC / 100)
            ' The base part and the difference part each go through pbulat with 50 separately and
            ' are then summed. In the example above, the unrounded parts are 2 × 1000 × 0.9 = 1800
            ' and 2 × 200 × 0.9 = 360.
            _hargaDiskon = CDec(CommonFunction.pbulat(CDbl((_jumlah * _harga) * (1 - (_diskonPC / 100))), 50) + _
                           CommonFunction.pbulat(CDbl((_jumlah * _hargaSelisih) * (1 - (_diskonPC / 100))), 50))
            ' The two packaging fees and the service fee are taken as already stored on the line
            ' and are added without any recalculation.
            _jumlahHarga = _hargaDiskon + _embalace + _embalaceO + _jasa

            Dim _rowDetail As DataRow = _tbl.NewRow()
            _rowDetail.Item("noresep") = _noresep.Trim
            _rowDetail.Item("counter") = _counter
            _rowDetail.Item("markup") = _markup
            _rowDetail.Item("harga") = _harga
            _rowDetail.Item("selisih") = _hargaSelisih
            ' The coverage percentage is saved with the row but plays no part in the computed
            ' total.
            _rowDetail.Item("coverage") = _subsidiPC
            _rowDetail.Item("diskonpc") = _diskonPC
            _rowDetail.Item("diskon") = _diskon
            _rowDetail.Item("jumlah") = _jumlahHarga
            _tbl.Rows.Add(_rowDetail)
        Next

        With _objDT
            ' The registration comes from the textbox, so the box must still hold the registration
            ' the grid was built from.
            .noReg = New SqlString(txtNoRegistrasi.Text.Trim)
            .Noresep = New SqlString(_noresep.Trim)
            .kdDokter = New SqlString(_dokter.Trim)
            .Updater = New SqlString(LoggedOnUserID.Trim)
            .Lupdate = New SqlDateTime(Now)
            .UpdateRekal(_tbl)
        End With
        _objDT.Dispose() : _objDT = Nothing
    End Sub

    ''' <summary>
    ''' Builds the schema of the table sent to UpdateRekal. The rows added in _prosesRekalkulasi use
    ''' exactly these column names.
    ''' </summary>
    Private Function create_tblobat() As DataTable
        Dim _tbl As New DataTable
        With _tbl
            .Columns.Add("noresep", System.Type.GetType("System.String"))
            .Columns.Add("counter", System.Type.GetType("System.Guid"))
            .Columns.Add("markup", System.Type.GetType("System.Decimal"))
            .Columns.Add("harga", System.Type.GetType("System.Decimal"))
            .Columns.Add("selisih", System.Type.GetType("System.Decimal"))
            .Columns.Add("coverage", System.Type.GetType("System.Decimal"))
            .Columns.Add("diskonpc", System.Type.GetType("System.Decimal"))
            .Columns.Add("diskon", System.Type.GetType("System.Decimal"))

            .Columns.Add("jumlah", System.Type.GetType("System.Decimal"))

        End With
        Return _tbl
    End Function

#End Region

    Private Sub gridResep_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridResep.SortCommand
        Dim _sortExpression As String = CType(Session.Item("SortExp"), String)
        Dim _sortDirection As String = CType(Session.Item("SortDir"), String)

        ' Choosing a new column starts at ascending order, and choosing the same column again
        ' flips the direction. Two clicks on "noresep" give "noresep asc" and then "noresep desc".
        If _sortExpression <> e.SortExpression Then
            _sortExpression = e.SortExpression
            _sortDirection = "asc"
        Else
            If _sortDirection = "asc" Then
                _sortDirection = "desc"
            Else
                _sortDirection = "asc"
            End If
        End If
        Session.Item("SortExp") = _sortExpression
        Session.Item("SortDir") = _sortDirection
        Me.BindDataGrid(_sortExpression & " " & _sortDirection)
    End Sub

    Private Sub BindDataGrid(ByVal sortExpression As String)
        ' A refresh in _updateViewGrid stores a fresh, unsorted view while SortExp and SortDir
        ' stay in session. The next click on the same column therefore flips from the direction
        ' used before the refresh.
        Dim dataView As DataView = DirectCast(Session.Item("DictatedDV"), DataView)
        ' An empty expression rebinds the stored view and keeps whatever sort it already has.
        If sortExpression.Length > 0 Then
            dataView.Sort = sortExpression
            Session.Item("DictatedDV") = dataView
        End If
        gridResep.DataSource = dataView
        gridResep.DataBind()
    End Sub

End Class
End Namespace
