Imports System.Data
Imports System.Data.SqlTypes
Imports System.Web.UI.WebControls
Imports DRAVANIX.Common
Imports DRAVANIX.BussinessRules

Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.PenjualanObat
    ''' <summary>
    ''' The helpers of the OTC sale that its other pieces call: unit, quantity and packaging of the
    ''' line being entered, the look-ups of warehouse, doctor, company, employee and discount type,
    ''' grid sorting and the prints. They follow the outpatient and emergency twins (reseprj.Helpers,
    ''' reseprj.Cetak, reseprd.Helpers).
    ''' </summary>
    Partial Public Class resepBebas
        Inherits PageBase

#Region "Add-row helpers"
        ''' <summary>
        ''' Looks up the item whose code the line uses: the substitute code when the substitution
        ''' panel is shown, else the main item code. It then sets the unit label for the chosen
        ''' mode, the strength option and the non-stock box. An unknown code leaves the label and
        ''' the strength option as they were and clears non-stock.
        ''' </summary>
        Private Sub CekSatuan()
            Dim hp As New inventoryItem
            With hp
                If PanelSubsObat.Visible = True Then
                    .KdBarang = AddNewRow_txtSubsBarang.Text
                Else
                    .KdBarang = AddNewRow_txtKodeBarang.Text
                End If

                If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    ' Unit mode shows the name of Satuankc, strength mode the name of Kdsatuan.
                    If AddNewRow_rbtnSatuan.Checked = True Then
                        AddNewRow_Satuan.Text = GetSatuanFromSTDFIELDDT(.Satuankc)
                    Else
                        AddNewRow_Satuan.Text = GetSatKadarFromSTDFIELDDT(.Kdsatuan)
                    End If
                    ' Strength mode stays unavailable for an item with zero strength or no
                    ' strength unit, because HitungHasil divides by Kadar in that mode.
                    If .Kadar.Value = 0 Or .Kdsatuan.Value.Trim = "" Then
                        AddNewRow_rbtnKadar.Enabled = False
                    Else
                        AddNewRow_rbtnKadar.Enabled = True
                    End If
                    chkNonStock.Checked = .NonStock.Value
                Else
                    chkNonStock.Checked = False
                End If
            End With
            ' Each look-up object is disposed and released once its fields are read; the other
            ' helpers below do the same.
            hp.Dispose()
            hp = Nothing
        End Sub

        ''' <summary>
        ''' The quantity to dispense and bill: the amount ("a/b" allowed) times the R count (0 counts
        ''' as 1), divided by the strength in strength mode; cut by KonversiPotongStock for Potong 2,
        ''' else rounded up to a whole unit. An unknown item gives 0.
        ''' </summary>
        Private Sub HitungHasil()
            Dim totpotong As Double
            Dim kadar As Double
            Dim jumlah As Double
            Dim jumlahr As Double

            ' The amount may be a plain number or a fraction: "2" gives 2, and "1/2" gives 1 / 2 =
            ' 0.5, using the text on each side of the first slash.
            Dim JumObatString As String = AddNewRow_txtJumlahObat.Text.Trim
            Dim indextanda As Integer = JumObatString.IndexOf("/")
            If indextanda = -1 Then
                jumlah = CDbl(AddNewRow_txtJumlahObat.Text)
            Else
                jumlah = CDbl(JumObatString.Substring(0, indextanda)) / CDbl(JumObatString.Substring(indextanda + 1))
            End If

            ' A blank R count, or one equal to 0, counts as a single R so the product never
            ' collapses to zero; "0" counts as 1, and "3" multiplies by 3.
            If AddNewRow_txtJumlahR.Text.Trim = "" OrElse AddNewRow_txtJumlahR.Text = 0 Then
                jumlahr = 1
            Else
                jumlahr = CDbl(AddNewRow_txtJumlahR.Text)
            End If

            Dim hp As New inventoryItem
            With hp
                ' Uses the same rule as CekSatuan to pick the item code, so the unit shown and the
                ' quantity computed refer to the same item.
                If PanelSubsObat.Visible = True Then
                    .KdBarang = Trim(AddNewRow_txtSubsBarang.Text)
                Else
                    .KdBarang = Trim(AddNewRow_txtKodeBarang.Text)
                End If
                If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    kadar = .Kadar.Value
                    Dim tot As Double
                    If AddNewRow_rbtnSatuan.Checked = True Then
                        tot = jumlah * jumlahr
                    Else
                        ' In strength mode, 2 R of 500 with Kadar 250 gives 500 * 2 / 250 = 4
                        ' units.
                        tot = jumlah * jumlahr / kadar
                    End If
                    ' For Potong 2, the whole part and the fractional part of the total are
                    ' separated. For tot = 3.75, totformat is "3.75", penentuzona is "0.75" and
                    ' dec is 3.00. The table is then looked up by 0.75, and the result is 3 plus
                    ' the Potong value found for 0.75. With no matching row, the unrounded total
                    ' is kept.
                    If .Potong.Value = 2 Then
                        Dim totformat As String = Format(tot, "#,##0.00")
                        Dim penentuzona As String = "0" & Right(totformat.Trim, 3)
                        Dim dec As Decimal = CType(totformat, Decimal) - CType(penentuzona, Decimal)
                        Dim obj As New KonversiPotongStock
                        obj.Param = CType(penentuzona, Decimal)
                        If obj.SelectOne_Value.Rows.Count > 0 Then
                            totpotong = dec + obj.Potong
                        Else
                            totpotong = tot
                        End If
                        obj.Dispose()
                    ElseIf Int(tot) = tot Then
                        totpotong = tot
                    Else
                        totpotong = Int(tot) + 1
                    End If
                Else
                    totpotong = 0
                End If
            End With
            hp.Dispose()
            hp = Nothing
            ' The dispensed quantity and the billed quantity start equal; both are written in the
            ' "#,##0.00" format.
            AddNewRow_Hasil.Text = Format(totpotong, "#,##0.00")
            AddNewRow_txtQtyDitagih.Text = Format(totpotong, "#,##0.00")
        End Sub

        ''' <summary>
        ''' Shows the name of the packaging selected in a drop-down list. With no selection the
        ''' label is left untouched, and an unknown code blanks it.
        ''' </summary>
        Private Sub _OpenKemasan(ByVal obj As DropDownList, ByVal objlbl As Label)
            If IsNothing(obj.SelectedItem) Then Exit Sub
            Dim brKemasan As New kemasanHd
            With brKemasan
                .KdKemasan = Trim(obj.SelectedItem.Value)
                If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    objlbl.Text = .NmKemasan.Value
                Else
                    objlbl.Text = String.Empty
                End If
            End With
            brKemasan.Dispose()
            brKemasan = Nothing
        End Sub

        Private Sub _HitungEmbalaceR()
            ' A blank R count is written back as "0.00" so that HargaKemasan's CDbl receives a
            ' number and the charge shows 0.00 until a count is typed.
            If Trim(AddNewRow_txtJumlahR.Text) = "" Then AddNewRow_txtJumlahR.Text = "0.00"
            AddNewRow_lblHargaKemasanR.Text = HargaKemasan(AddNewRow_ddlKodeKemasanR, AddNewRow_txtJumlahR.Text)
        End Sub

        Private Sub _HitungEmbalaceO()
            ' Passes the O count text exactly as typed to HargaKemasan.
            AddNewRow_lblHargaKemasanO.Text = HargaKemasan(AddNewRow_ddlKodeKemasanO, AddNewRow_txtJumlahO.Text)
        End Sub

        ''' <summary>
        ''' The packaging charge for a count: JenisHarga "1" is the unit price times the count, other
        ''' types the kemasanDt price for that count; no packaging or no price gives 0.00.
        ''' </summary>
        Private Function HargaKemasan(ByVal ddlKemasan As DropDownList, ByVal jumlah As String) As String
            If IsNothing(ddlKemasan.SelectedItem) Then Return "0.00"
            Dim harga As String = "0.00"
            Dim brKemasan As New kemasanHd
            With brKemasan
                .KdKemasan = Trim(ddlKemasan.SelectedItem.Value)
                If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    ' With JenisHarga "1", the charge scales linearly: HargaSatuan 1500 and a
                    ' count of "2" give "3,000.00".
                    If .JenisHarga.Value = "1" Then
                        harga = Format(.HargaSatuan.Value * CDbl(jumlah), "#,##0.00")
                    Else
                        Dim brKemasanDt As New kemasanDt
                        With brKemasanDt
                            ' For other price types, the packaging detail is looked up by
                            ' packaging code and count, so the price comes from the detail row
                            ' that SelectForHarga returns for that count rather than from a
                            ' multiplication.
                            .KdKemas = Trim(ddlKemasan.SelectedItem.Value)
                            .Jumlah = CDbl(jumlah)
                            If .SelectForHarga.Rows.Count > 0 Then harga = Format(.Harga.Value, "#,##0.00")
                        End With
                        brKemasanDt.Dispose()
                    End If
                End If
            End With
            brKemasan.Dispose()
            Return harga
        End Function

        ''' <summary>
        ''' A blank prescription starts with the line entry closed and its sale type free again.
        ''' </summary>
        Private Sub AddNewRow()
            CommonFunction.ShowPanel(PanelROPAddNewRow, False)
            ddlJenisPenjualan.Enabled = True
        End Sub
#End Region

#Region "Look-ups"
        ''' <summary>
        ''' Shows the name of the warehouse code typed. An unknown code blanks only the name and
        ''' keeps the typed code.
        ''' </summary>
        Private Sub _OpenGudang()
            Dim brGudang As New gudang
            With brGudang
                .KdGudang = Trim(txtKodeGudang.Text)
                If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    lblNamaGudang.Text = Trim(.NmGudang.Value)
                Else
                    lblNamaGudang.Text = String.Empty
                End If
            End With
            brGudang.Dispose()
            brGudang = Nothing
        End Sub

        ''' <summary>
        ''' Shows the name of the doctor code typed. Unlike the warehouse look-up, an unknown code
        ''' also clears the code box, so no unmatched doctor code stays on the form.
        ''' </summary>
        Private Sub _OpenDokter()
            Dim brDokter As New Dokter
            With brDokter
                .Kode = Trim(txtKodeDokter.Text)
                If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    lblNamaDokter.Text = Trim(.Nama.Value)
                Else
                    txtKodeDokter.Text = String.Empty
                    lblNamaDokter.Text = String.Empty
                End If
            End With
            brDokter.Dispose()
            brDokter = Nothing
        End Sub

        ''' <summary>
        ''' Writes the name of the company whose code is in txt into lbl in upper case. Both
        ''' arguments are text boxes, so the caller chooses which pair to fill.
        ''' </summary>
        Private Sub _OpenInstansi(ByVal txt As TextBox, ByVal lbl As TextBox)
            Dim brInstansi As New Instansi
            With brInstansi
                .Kdinstansi = Trim(txt.Text)
                If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    lbl.Text = Trim(.Nminstansi.Value).ToUpper
                Else
                    lbl.Text = String.Empty
                End If
            End With
            brInstansi.Dispose()
            brInstansi = Nothing
        End Sub

        ''' <summary>
        ''' The employee of txtNIP buys for himself: his name, street, sex and birth date fill the
        ''' buyer, and the age follows the birth date. An unknown N.I.P. clears them.
        ''' </summary>
        Private Sub _openpegawai()
            Dim brPegawai As New pegawai
            With brPegawai
                .Nopegawai = Trim(txtNIP.Text)
                ' The result is checked for Nothing before its rows are counted, so a look-up that
                ' returns no table is treated like an unknown N.I.P.
                Dim found As DataTable = .SelectOne(DRAVANIXRecStatus.CurrentRecord)
                If Not found Is Nothing AndAlso found.Rows.Count > 0 Then
                    ' The three name parts are joined with single spaces and trimmed at the ends,
                    ' then upper-cased, as the street is on the next line.
                    txtNama.Text = UCase(Trim(Trim(.Nama1.Value) & " " & Trim(.Nama2.Value) & " " & Trim(.Nama3.Value)))
                    txtAlamat.Text = UCase(Trim(.Jalan.Value))
                    CommonFunction.SelectListItem(ddlKdSeks, Trim(.Kdseks.Value))
                    If .Tgllahir.IsNull Then
                        txtTglLahir.Text = String.Empty
                    Else
                        ' The birth date is written as dd-MM-yyyy before updateUmur is called, so
                        ' the age is computed after the new date is in place.
                        txtTglLahir.Text = Format(.Tgllahir.Value, "dd-MM-yyyy")
                        updateUmur()
                    End If
                Else
                    ' An unknown employee blanks name, street and birth date and sets years,
                    ' months and days to "0". The sex selection is left as it was.
                    txtNama.Text = String.Empty
                    txtAlamat.Text = String.Empty
                    txtTglLahir.Text = String.Empty
                    txtUmurTahun.Text = "0"
                    txtUmurBulan.Text = "0"
                    txtUmurHari.Text = "0"
                End If
            End With
            brPegawai.Dispose()
            brPegawai = Nothing
        End Sub

        ''' <summary>
        ''' The discount percent of the type chosen in ddlJenisDiskon (standard field TPDISKON, the
        ''' percent in Keterangan) goes into the line and is locked; no type gives 0.00, editable.
        ''' </summary>
        Private Sub _opentipediskon()
            Dim stdDT As New StdfieldDT
            With stdDT
                ' Discount types are rows of the standard field TPDISKON, keyed by the value of
                ' the selected type.
                .KdField = "TPDISKON"
                If IsNothing(ddlJenisDiskon.SelectedItem) Then
                    .KdUser = String.Empty
                Else
                    .KdUser = ddlJenisDiskon.SelectedItem.Value.Trim
                End If
                ' The look-up runs only for a non-empty type value. A Keterangan of "10" puts
                ' "10.00" into the line's discount.
                If .KdUser.Value.Length > 0 AndAlso .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    AddNewRow_txtDiskon.Text = Format(CDbl(.Keterangan.Value.Trim), "#,##0.00")
                    AddNewRow_txtDiskon.ReadOnly = True
                Else
                    AddNewRow_txtDiskon.Text = "0.00"
                    AddNewRow_txtDiskon.ReadOnly = False
                End If
            End With
            stdDT.Dispose()
            stdDT = Nothing
        End Sub
#End Region

#Region "Grid sorting"
        ''' <summary>
        ''' The same column flips between asc and desc; another column starts at asc.
        ''' </summary>
        Private Sub gridResep_SortCommand(ByVal source As Object, ByVal e As DataGridSortCommandEventArgs) Handles gridResep.SortCommand
            ' The last sort column and direction are kept in the session under SortExp and
            ' SortDir, so the toggle survives postbacks. On the first sort both are empty, which
            ' differs from any column and so starts at asc.
            Dim strSortExp As String = Session("SortExp")
            Dim strSortDir As String = Session("SortDir")

            If strSortExp <> e.SortExpression Then
                strSortExp = e.SortExpression
                strSortDir = "asc"
            ElseIf strSortDir = "asc" Then
                strSortDir = "desc"
            Else
                strSortDir = "asc"
            End If

            Session("SortExp") = strSortExp
            Session("SortDir") = strSortDir
            ' The grid is rebound with a sort string such as "Column asc", which BindDataGrid
            ' applies to the stored view.
            BindDataGrid(strSortExp & " " & strSortDir)
        End Sub

        ''' <summary>
        ''' Rebinds the DataView that UpdateViewGridResep keeps under DictatedDV, in the given order.
        ''' </summary>
        Private Sub BindDataGrid(ByVal sortExpression As String)
            Dim dtView As DataView = DirectCast(Session("DictatedDV"), DataView)
            ' An empty sort expression rebinds the view in its current order. A non-empty one is
            ' stored back under DictatedDV, so later rebinds keep that order.
            If sortExpression.Length > 0 Then
                dtView.Sort = sortExpression
                Session("DictatedDV") = dtView
            End If
            gridResep.DataSource = dtView
            gridResep.DataBind()
        End Sub
#End Region

#Region "Print"
        ''' <summary>
        ''' The nota of the prescription in the print window, then its labels.
        ''' </summary>
        Private Sub PrintCetakNotaResepdanEtiquette_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrintCetakNotaResepdanEtiquette.Click
            ' Without a prescription number, neither the nota nor the labels print.
            If Len(txtNoResep.Text.Trim) = 0 Then Exit Sub
            ' The script sent to the browser opens the nota page on the current host. The host is
            ' escaped for JavaScript, and the prescription number is URL-encoded and then escaped,
            ' so its characters cannot break the script string.
            Response.Write("<script language=javascript>window.open('http://" & System.Web.HttpUtility.JavaScriptStringEncode(Context.Request.Url.Host) & "/prohms/rj_print/FM/CetakNotaResepBebas.aspx?noresep=" & System.Web.HttpUtility.JavaScriptStringEncode(System.Web.HttpUtility.UrlEncode(txtNoResep.Text.Trim)) & "','_CetakNotaResepBebas','left=400,top=100,height=200,width=400,status=no,resizable=no,scrollbars=no,toolbar=no,location=no,menubar=no')</script>")
            ' Labels follow the nota here without checking the DirectPrint setting that
            ' btnRightPanelPrintEtiket checks.
            PrinterZebra()
        End Sub

        Private Sub btnRightPanelPrint_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnRightPanelPrint.Click
            ' A selection not listed here prints nothing.
            Select Case rdbCetakan.SelectedValue
                Case "ctkNotaResep"
                    ' The report is selected by its code, with the prescription number as its
                    ' single parameter, and the preview URL for the current host is written into
                    ' the response.
                    Dim oReport As New DRAVANIX.Common.BussinessRules.MyReport
                    With oReport
                        .ReportCode = "89031"
                        .AddParameters(txtNoResep.Text.Trim)
                        Response.Write(.UrlPrintPreview(Context.Request.Url.Host, "medicalrecord"))
                    End With
                    oReport.Dispose()
                Case "ctkSalinanResep"
                    Dim oReport As New DRAVANIX.Common.BussinessRules.MyReport
                    With oReport
                        .ReportCode = "89032"
                        .AddParameters(txtNoResep.Text.Trim)
                        ' The copy report takes the logged-on user's ID as a second parameter
                        ' after the prescription number.
                        .AddParameters(LoggedOnUserID.Trim)
                        Response.Write(.UrlPrintPreview(Context.Request.Url.Host, "medicalrecord"))
                    End With
                    oReport.Dispose()
            End Select
        End Sub

        Private Sub btnRightPanelPrintEtiket_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnRightPanelPrintEtiket.Click
            ' Labels print only when the DirectPrint setting of "RS_" is "1".
            If Methods.GetSettingParameter("DirectPrint", "RS_") = "1" Then
                PrinterZebra()
            End If
        End Sub

        ''' <summary>
        ''' Sends the labels of the prescription to the label printer of setting DirectPrint/FMETIKET.
        ''' </summary>
        Private Sub PrinterZebra()
            ' Returns without printing when no prescription number is entered; otherwise the
            ' labels are generated for that number and the print object is disposed.
            If Len(txtNoResep.Text.Trim) = 0 Then Exit Sub
            Dim oPrint As New PrintOtomatis
            oPrint.GenerateEtiket(txtNoResep.Text.Trim)
            oPrint.dispose()
        End Sub
#End Region

    End Class
End Namespace
