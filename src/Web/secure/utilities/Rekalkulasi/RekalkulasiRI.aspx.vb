' Recalculates the prices of one inpatient registration's prescriptions and of the returns made
' against them, and shows the prescriptions in a grid. Page_Load checks module access, clears the
' header fields and binds the grid. Entering a registration number fills the patient, room, class
' and guarantor fields through a chain of lookups and then reloads the grid. The process button
' reprices each checked prescription, then every return document of the registration, then
' rebinds. The grid's DataView is kept in Session("DictatedDV"), and the sort column and direction
' in Session("SortExp") and Session("SortDir"), so that sorting can rebind without querying again.
#Region " Imports "

Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports DRAVANIX.BussinessRules
Imports DRAVANIX.Common.BaseType
Imports DRAVANIX.Common.ProcessNull
Imports DRAVANIX.Common.ModuleUserProperty
Imports DRAVANIX.BussinessRules.CommonFunction_
Imports DRAVANIX.Common.Facility

#End Region

Namespace Web.secure.utilities.Rekalkulasi
Partial Public Class RekalkulasiRI

    Inherits DRAVANIX.Web.PageBase

#Region " Public Properties "

    ''' <summary>
    ''' Key passed to the page's default indexer in Page_Load; a False result there throws the
    ''' access-denied exception.
    ''' </summary>
    Private MODULE_ID As String = "86001"

#End Region

#Region " Page Events "

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The check comes before the postback test, so it runs on every request, postbacks
        ' included.
        If Me(MODULE_ID) = False Then Throw New Exception(CommonFunction.MSG_ACCESS_DENIED)
        ' On postback the controls keep their posted state, so the clearing and first binding
        ' below are skipped.
        If IsPostBack Then Return

        prepareScreen()
        lblKeterangan.Visible = False

        ' The client-side dialog receives the text box's client ID so that the chosen registration
        ' number can be written back into that box.
        lBtnNoRegistrasi.Attributes.Add("OnClick", "ShowDialogRegRi('" & txtNoRegistrasi.ClientID & "');")

        ' The text box was just cleared, so the first binding queries with an empty registration
        ' number.
        _updateViewGrid()

        DataBind()

    End Sub

    ''' <summary>
    ''' The header lookup runs before the grid reload; both read the registration number from the
    ''' same text box.
    ''' </summary>
    Private Sub txtNoRegistrasi_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtNoRegistrasi.TextChanged
        lblKeterangan.Visible = False
        _openRegistrasi()
        _updateViewGrid()
    End Sub

    Private Sub btnProses_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnProses.Click
        ' Only rows whose checkbox is ticked are repriced; the prescription number is read from
        ' the row's label rather than from the data source.
        For Each dgItem As DataGridItem In gridResep.Items
            Dim _chkPesan As CheckBox = dgItem.FindControl("_chkPesan")
            Dim _lblNoResep As Label = dgItem.FindControl("_lblNoResep")
            If _chkPesan.Checked = True Then
                _prosesRekalkulasi(_lblNoResep.Text.Trim)
            End If
        Next
        ' Returns are repriced for the whole registration whether or not any row was ticked.
        _prosesRekalkulasiRetur()
        ' Rebinding also replaces the cached view in Session, so any sort chosen earlier is
        ' dropped.
        _updateViewGrid()
        lblKeterangan.Visible = True
    End Sub

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Loads the prescription headers for the registration in the text box and binds them. The
    ''' DataTable is already in hand when the business object is disposed, so it remains usable
    ''' afterwards.
    ''' </summary>
    Private Sub _updateViewGrid()
        Dim myResepRiHd As New ResepRiHd
        Dim myData As DataTable
        With myResepRiHd
            .Noreg = txtNoRegistrasi.Text.Trim
            myData = .SelectAll_byNoreg
        End With
        myResepRiHd.Dispose()
        myResepRiHd = Nothing
        gridResep.DataSource = myData.DefaultView
        gridResep.DataBind()
        ' BindDataGrid sorts this cached view; it holds the rows as of this binding and not any
        ' later changes.
        Session("DictatedDV") = myData.DefaultView
    End Sub

    ''' <summary>
    ''' The "__ResepDt" command writes a script into the response that opens the detail page in a
    ''' new window, with the row's prescription number in the query string.
    ''' </summary>
    Private Sub gridResep_ItemCommand(ByVal source As Object, ByVal e As DataGridCommandEventArgs) Handles gridResep.ItemCommand

        Select Case e.CommandName
            Case "__ResepDt"
                Dim _lblNoResep As Label = e.Item.FindControl("_lblNoResep")
                Response.Write("<script language=javascript>window.open('" & _
                               PageBase.UrlBase & _
                               "/utilities/Rekalkulasi/InfoResep.aspx?nr=" & _
                               _lblNoResep.Text.Trim & "',null,'status=no,resizable=yes,toolbar=no,menubar=no,location=no;')</script>")

            Case Else

        End Select

    End Sub

    ''' <summary>
    ''' ItemCreated also fires when items are re-created on postback, so the click script is
    ''' attached every time; header and footer items are skipped because only data rows carry the
    ''' checkbox.
    ''' </summary>
    Private Sub gridResep_ItemCreated(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridResep.ItemCreated
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            Dim _chkPesan As CheckBox = e.Item.FindControl("_chkPesan")
            _chkPesan.Attributes.Add("OnClick", "javascript:colorRow(this);")
        End If
    End Sub

    ''' <summary>
    ''' Clears every header text box, including the registration number itself.
    ''' </summary>
    Private Sub prepareScreen()
        txtNoRegistrasi.Text = String.Empty
        txtNoRekamMedis.Text = String.Empty
        txtNamaPasien.Text = String.Empty
        txtJenisKelamin.Text = String.Empty
        txtTanggalLahir.Text = String.Empty
        txtUmur.Text = String.Empty
        txtTanggalMasuk.Text = String.Empty
        txtJamMasuk.Text = String.Empty
        txtKodeRuangRawat.Text = String.Empty
        txtNamaRuangRawat.Text = String.Empty
        txtKodeKelas.Text = String.Empty
        txtNamaKelas.Text = String.Empty
        txtNomorTempatTidur.Text = String.Empty
        txtKdJMBayar.Text = String.Empty
        txtNamaPenjaminBayar.Text = String.Empty
    End Sub

    ''' <summary>
    ''' The follow-up lookups read the text boxes filled just above, so they must stay after those
    ''' assignments.
    ''' </summary>
    Private Sub _openRegistrasi()
        Dim myObj As New DRAVANIX.BussinessRules.RawatInap.Registrasi
        With myObj
            .Noreg = txtNoRegistrasi.Text.Trim
            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                txtNoRekamMedis.Text = .Norm.Value.Trim
                txtTanggalMasuk.Text = Format(.TglMasuk.Value, "dd-MM-yyyy")
                txtJamMasuk.Text = .Jammasuk.Value.Trim
                txtKodeRuangRawat.Text = .Kdruang.Value.Trim
                txtKodeKelas.Text = .Kdkelas.Value.Trim
                txtNomorTempatTidur.Text = .Nott.Value.Trim
                txtKdJMBayar.Text = .Kdjmbayar.Value.Trim

                _openPasien()
                _openRuang()
                _openKelas()
                _openPenjamin()
            Else
                ' No registration found clears the whole form, including the number typed in, so
                ' the grid that follows binds for an empty number.
                prepareScreen()
            End If
        End With
        myObj.Dispose()
        myObj = Nothing
    End Sub

    Private Sub _openPasien()
        Dim myObj As New Pasien
        With myObj
            .Norm = Trim(txtNoRekamMedis.Text)
            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                ' The displayed name joins the Nama and Marga fields with one space.
                txtNamaPasien.Text = .Nama.Value.Trim & " " & .Marga.Value.Trim
                txtJenisKelamin.Text = .kdseks.Value.Trim
                txtTanggalLahir.Text = Format(.TglLahir.Value, "dd-MM-yyyy")
                ' Only the whole years of age reach the screen.
                _updateUmur(.TglLahir.Value)
            Else
                txtNamaPasien.Text = String.Empty
                txtJenisKelamin.Text = String.Empty
                txtTanggalLahir.Text = String.Empty
                txtUmur.Text = String.Empty
            End If
        End With
        myObj.Dispose()
        myObj = Nothing
    End Sub

    Private Sub _openRuang()
        Dim myObj As New ruang
        With myObj
            .kdruang = txtKodeRuangRawat.Text.Trim
            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                txtNamaRuangRawat.Text = .nmruang.Value.ToString
            Else
                txtNamaRuangRawat.Text = String.Empty
            End If
        End With
        myObj.Dispose()
        myObj = Nothing
    End Sub

    Private Sub _openKelas()
        Dim myObj As New Kelas
        With myObj
            .KdKelas = txtKodeKelas.Text.Trim
            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                txtNamaKelas.Text = .NmKelas.Value.Trim
            Else
                txtNamaKelas.Text = String.Empty
            End If
        End With
        myObj.Dispose()
        myObj = Nothing
    End Sub

    Private Sub _openPenjamin()
        Dim myObj As New StdfieldDT
        With myObj
            .KdField = "JMBAYAR"
            .KdUser = txtKdJMBayar.Text
            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                txtNamaPenjaminBayar.Text = .NmKdUser.Value.Trim
            Else
                txtNamaPenjaminBayar.Text = String.Empty
            End If
        End With
        myObj.Dispose()
        myObj = Nothing
    End Sub

    ''' <summary>
    ''' Computes age by subtracting calendar parts and borrowing. Example: today 10 March 2024, born
    ''' 20 May 2000: years 24, months -2, days -10; the day borrow adds 29 (days in February 2024),
    ''' giving days 19 and months -3; the month borrow gives months 9 and years 23, so "23" is
    ''' shown.
    ''' </summary>
    Private Sub _updateUmur(ByVal dtTglLahir As Date)
        Dim years As Integer = Year(Now) - Year(dtTglLahir)
        Dim months As Integer = Month(Now) - Month(dtTglLahir)
        Dim days As Integer = Day(Now) - Day(dtTglLahir)
        If days < 0 Then
            ' Stepping back from today by today's day number lands on the last day of the previous
            ' month, so Day() of that date is the number of days in that month.
            days += Day(Date.FromOADate(Now.ToOADate - Day(Date.Now)))
            months -= 1
        End If
        If months < 0 Then
            months += 12
            years -= 1
        End If
        txtUmur.Text = Convert.ToString(years)
    End Sub

    Private Sub _prosesApproval(ByVal _noresep As String)
    End Sub

    Private Sub _batalApproval(ByVal _noresep As String)
    End Sub

    ''' <summary>
    ''' Reprices one prescription. The registration supplies the charge code, the prescription
    ''' header supplies byrfm, doctor, room, class and date, and each detail line is priced through
    ''' GetPriceObatRInap. The new values are gathered into a table and written in one UpdateRekal
    ''' call.
    ''' </summary>
    Private Sub _prosesRekalkulasi(ByVal _noresep As String)

        Dim byrfm As Boolean
        Dim dokter, kdRuang, kdKelas As String
        Dim tglResep As DateTime
        Dim _KdCharge As String

        Dim _Reg As New RawatInap.Registrasi
        With _Reg
            .Noreg = txtNoRegistrasi.Text.Trim
            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                _KdCharge = .Kdcharge.Value.Trim
            Else
                _KdCharge = String.Empty
            End If
        End With
        _Reg.Dispose()
        _Reg = Nothing

        Dim myO As New ResepRiHd
        With myO
            .Noresep = _noresep.Trim

            ' When the header is missing, the defaults still flow into UpdateRekal, with the
            ' current time used as the update date.
            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                byrfm = .byrfm.Value
                dokter = .Dokter.Value.Trim
                kdRuang = .KdRuang.Value.Trim
                kdKelas = .KdKelas.Value.Trim
                tglResep = .Tglresep.Value
            Else
                byrfm = False
                dokter = String.Empty
                kdRuang = String.Empty
                kdKelas = String.Empty
                tglResep = Date.Now
            End If
        End With
        myO.Dispose()
        myO = Nothing

        Dim _myObat As DataTable = create_tblobat()

        Dim myResepRiDT As New ResepRiDt
        Dim _d As DataTable
        With myResepRiDT
            .Noresep = _noresep.Trim
            _d = .SelectByNoResep(DRAVANIXRecStatus.CurrentRecord)
        End With

        Dim _i As DataRow
        Dim _counter As Guid
        Dim _hasil, _hargaJual, _hargaNetto As Decimal
        Dim _markup, _embalace, _embalaceO, _uangR, _jumlah, _pdsikon, _diskon As Decimal
        Dim _kdBarang As String

        Dim _selisih As Decimal
        Dim _harga, _harga2 As Decimal
        Dim _selQty As Decimal
        Dim dr As DataRow
        With myResepRiDT
            For Each _i In _d.Rows
                _counter = _i.Item("counter")
                _kdBarang = ProcessNull.GetString(_i.Item("kdbarang")).Trim
                _hasil = ProcessNull.GetDecimal(_i.Item("hasil"))
                _embalace = ProcessNull.GetDecimal(_i.Item("embalace"))
                _embalaceO = ProcessNull.GetDecimal(_i.Item("embalaceO"))
                _uangR = ProcessNull.GetDecimal(_i.Item("uangR"))

                ' The price depends on the registration, the item and the charge code; every line
                ' of the prescription shares the same charge code.
                Dim _pr As Price = GetPriceObatRInap(txtNoRegistrasi.Text.Trim, _kdBarang.Trim, _KdCharge.Trim)

                _markup = _pr.markup
                _harga2 = _pr.komptr1
                _selisih = _pr.komptr1sl
                _harga = _pr.komptr1bb
                _pdsikon = _pr.pdiskon

                ' The discount is not rounded. Example: hasil 3, harga 1,000, selisih 200 and
                ' pdiskon 10 give 3 × (1,200 × 10 / 100) = 360.
                _diskon = _hasil * (((_harga2 + _selisih) * _pdsikon) / 100)

                ' The base part and the selisih part are each discounted and passed through pbulat
                ' with 50 separately before being added. With the numbers above the unrounded
                ' parts are 2,700 and 540.
                _hargaJual = pbulat((_hasil * _harga2 * (1 - (_pdsikon / 100))), 50) + pbulat((_hasil * _selisih * (1 - (_pdsikon / 100))), 50)

                ' Embalace, embalaceO and uangR are taken unchanged from the stored line and are
                ' not discounted.
                _jumlah = _hargaJual + _embalace + _embalaceO + _uangR


                dr = _myObat.NewRow
                dr.Item("noresep") = _noresep.Trim
                dr.Item("counter") = _counter
                dr.Item("markup") = _markup
                dr.Item("harga") = _harga2
                dr.Item("selisih") = _selisih
                ' The coverage column receives komptr1bb, while harga receives komptr1.
                dr.Item("coverage") = _harga
                dr.Item("diskonpc") = _pdsikon
                dr.Item("diskon") = _diskon
                dr.Item("jumlah") = _jumlah
                _myObat.Rows.Add(dr)


            Next

            .NoReg = txtNoRegistrasi.Text.Trim
            .Noresep = _noresep.Trim
            .kdDokter = dokter.Trim
            .kdRuang = kdRuang.Trim
            .kdKelas = kdKelas.Trim
            .kdCharge = _KdCharge.Trim

            .Updater = LoggedOnUserID.Trim
            ' Lupdate is set to the prescription's own date, not to the time of processing.
            .Lupdate = tglResep
            .UpdateRekal(_myObat, byrfm)

        End With
        myResepRiDT.Dispose()
        myResepRiDT = Nothing

    End Sub

    ''' <summary>
    ''' Reprices every return document of the registration. Each return line is matched to its
    ''' source prescription line by buktirsp and kdbarang, and that line's stored hargajual, selisih
    ''' and diskonpc are applied to the returned quantity. GetPriceObatRInap is not called.
    ''' UpdateRekal then runs once for each return document.
    ''' </summary>
    Private Sub _prosesRekalkulasiRetur()

        Dim _kdCharge As String
        Dim _kdRuang, _kdKelas As String

        Dim _Reg As New RawatInap.Registrasi
        With _Reg
            .Noreg = txtNoRegistrasi.Text.Trim
            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                _kdCharge = .Kdcharge.Value.Trim
                _kdRuang = .Kdruang.Value.Trim
                _kdKelas = .Kdkelas.Value.Trim
            Else
                _kdCharge = String.Empty
                _kdRuang = String.Empty
                _kdKelas = String.Empty
            End If
        End With
        _Reg.Dispose()
        _Reg = Nothing

        Dim dtResR As DataTable
        Dim dtResRDt As DataTable
        Dim _drRDt As DataTable
        Dim _drR, dr As DataRow
        Dim _noBukti As String

        Dim returMyObj As New returResepRiHD
        With returMyObj
            .NoReg = txtNoRegistrasi.Text.Trim
            dtResR = .SelectAll_ByNoregForRekal
        End With


        Dim _tglTrans As DateTime
        Dim _counter As Guid
        Dim _hasil, _hargaJual, _hargaNetto As Decimal
        Dim _discItem, _discAll, _embalace, _embalaceO, _uangR, _jumlah, _pdsikon, _diskon As Decimal
        Dim _kdBarang As String

        Dim _buktiRsp As String

        Dim _selisih As Decimal
        Dim _harga, _harga2 As Decimal
        Dim _selQty, _qty As Decimal


        For Each _drR In dtResR.Rows
            _noBukti = ProcessNull.GetString(_drR.Item("nobukti")).Trim
            _tglTrans = ProcessNull.GetDateTime(_drR.Item("tgtrans"))

            dtResRDt = create_tblobatretur()
            Dim returDt As New returResepRiDT
            With returDt
                .Nobukti = _noBukti.Trim
                ' _drRDt is reassigned inside the loop below. For Each evaluates its collection
                ' only once, so the enumeration stays on these return lines while _drRDt comes to
                ' hold the lookup result.
                _drRDt = .SelectByNoBukti
            End With


            For Each dr In _drRDt.Rows
                _counter = dr.Item("counter")
                _buktiRsp = ProcessNull.GetString(dr.Item("buktirsp")).Trim
                _kdBarang = ProcessNull.GetString(dr.Item("kdbarang")).Trim
                _qty = ProcessNull.GetDecimal(dr.Item("QtySatuan"))
                _embalace = ProcessNull.GetDecimal(dr.Item("embalaceR"))
                _embalaceO = ProcessNull.GetDecimal(dr.Item("embalaceO"))
                _uangR = ProcessNull.GetDecimal(dr.Item("uangR"))
                Dim returDtResep As New ResepRiDt
                With returDtResep
                    .Noresep = _buktiRsp.Trim
                    .Kdbarang = _kdBarang.Trim
                    _drRDt = .SelectByNoResepKdBarang
                    If _drRDt.Rows.Count > 0 Then
                        Dim myI As DataRow
                        myI = _drRDt.Rows(0)

                        ' Here _hasil holds a unit price, while in the prescription repricing it
                        ' holds a quantity; the Double values are converted implicitly to Decimal.
                        _hasil = ProcessNull.GetDouble(myI.Item("hargajual"))
                        _selisih = ProcessNull.GetDouble(myI.Item("selisih"))
                        _pdsikon = ProcessNull.GetDouble(myI.Item("diskonpc"))

                        ' Example: qty 2, hargajual 1,000, selisih 200 and diskonpc 10 give 2 ×
                        ' (1,200 × 10 / 100) = 240.
                        _diskon = _qty * (((_hasil + _selisih) * _pdsikon) / 100)

                        _hargaJual = pbulat((_qty * _hasil * (1 - (_pdsikon / 100))), 50) + pbulat((_qty * _selisih * (1 - (_pdsikon / 100))), 50)

                        _jumlah = _hargaJual + _embalace + _embalaceO + _uangR
                    End If
                End With
                returDtResep.Dispose()
                returDtResep = Nothing
                ' A return line with no matching prescription line gets no row, so UpdateRekal
                ' receives nothing for that counter.
                If _drRDt.Rows.Count = 0 Then Continue For

                Dim drD As DataRow = dtResRDt.NewRow
                drD.Item("nobukti") = _noBukti.Trim
                drD.Item("counter") = _counter
                drD.Item("harga") = _hasil
                drD.Item("selisih") = _selisih
                drD.Item("diskonpc") = _pdsikon
                drD.Item("diskon") = _diskon
                drD.Item("jumlah") = _jumlah
                dtResRDt.Rows.Add(drD)
            Next

            With returDt
                .noReg = txtNoRegistrasi.Text.Trim
                .Nobukti = _noBukti.Trim
                .usrUpdate = LoggedOnUserID.Trim
                .tglTrans = _tglTrans
                ' The doctor code is left empty for returns.
                .kdDokter = String.Empty
                .kdRuang = _kdRuang.Trim
                .kdKelas = _kdKelas.Trim
                .kdCharge = _kdCharge.Trim

                ' Runs for each return document, even when none of its lines matched and the table
                ' is empty.
                .UpdateRekal(dtResRDt)
            End With
            returDt.Dispose()
            returDt = Nothing
        Next

        returMyObj.Dispose()
        returMyObj = Nothing

    End Sub

    ''' <summary>
    ''' The column names and types must match what UpdateRekal on the prescription details reads.
    ''' </summary>
    Private Function create_tblobat() As DataTable
        Dim gt As New DataTable
        With gt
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
        Return gt
    End Function

    ''' <summary>
    ''' Schema for the return lines; unlike the prescription table it has no markup or coverage
    ''' columns.
    ''' </summary>
    Private Function create_tblobatretur() As DataTable
        Dim gt As New DataTable
        With gt
            .Columns.Add("nobukti", System.Type.GetType("System.String"))
            .Columns.Add("counter", System.Type.GetType("System.Guid"))
            .Columns.Add("harga", System.Type.GetType("System.Decimal"))
            .Columns.Add("selisih", System.Type.GetType("System.Decimal"))
            .Columns.Add("diskonpc", System.Type.GetType("System.Decimal"))
            .Columns.Add("diskon", System.Type.GetType("System.Decimal"))
            .Columns.Add("jumlah", System.Type.GetType("System.Decimal"))
        End With
        Return gt
    End Function

    ''' <summary>
    ''' Clicking the current sort column again flips the direction; any other column, including the
    ''' first click when the Session values are still empty, starts ascending.
    ''' </summary>
    Private Sub gridResep_SortCommand(ByVal source As Object, ByVal e As DataGridSortCommandEventArgs) Handles gridResep.SortCommand
        Dim SortExp, SortDir As String

        SortExp = Session("SortExp")
        SortDir = Session("SortDir")

        If SortExp <> e.SortExpression Then
            SortExp = e.SortExpression
            SortDir = "asc"
        Else
            If SortDir = "asc" Then
                SortDir = "desc"
            Else
                SortDir = "asc"
            End If
        End If

        Session("SortExp") = SortExp
        Session("SortDir") = SortDir
        Me.BindDataGrid(SortExp + " " + SortDir)
    End Sub

    ''' <summary>
    ''' Sorts the view cached by _updateViewGrid and rebinds without querying again; an empty
    ''' expression binds the view with its current sort left unchanged.
    ''' </summary>
    Private Sub BindDataGrid(ByVal sortExpression As String)
        Dim dv As DataView
        dv = Session("DictatedDV")

        If sortExpression.Length > 0 Then
            dv.Sort = sortExpression
            Session("DictatedDV") = dv
        End If

        gridResep.DataSource = dv
        gridResep.DataBind()
    End Sub

#End Region

End Class
End Namespace
