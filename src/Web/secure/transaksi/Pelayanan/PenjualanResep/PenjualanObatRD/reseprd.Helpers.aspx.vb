' Code-behind helpers for the emergency-department prescription sale page. They look up items,
' warehouses, doctors, registrations, patients, companies, packaging and prescriptions through
' business-rule objects and copy the results into page controls. HitungHasil turns the entered
' dose and compounding count into a billed quantity. The _HitungEmbalace methods price the
' packaging. _OpenRegistrasi chains the patient, doctor and company lookups, so the registration
' number must be known first. CetakEtiket sends one raw-text label per prescription row to a
' printer chosen from configuration, and the grid sort handler keeps its column and direction in
' Session between postbacks.
#Region "Namespace"

Imports DRAVANIX.Medinfras.Common
Imports DRAVANIX.Common
Imports DRAVANIX.BussinessRules
Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Text
Imports Telerik.Web.UI

#End Region

Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.PenjualanObatRD
    Partial Class reseprd

        Inherits PageBase

        ''' <summary>
        ''' Fills the four item labels (kadar, kadar unit, small unit, potong) for the given item
        ''' code. When no current record matches, it writes "0" to kadar and potong and blanks the
        ''' unit labels, so later numeric reads of those labels still parse.
        ''' </summary>
        Private Sub _KadarObat(ByVal kdbarang As String)
            Dim brItem As New BussinessRules.inventoryItem
            With brItem
                .KdBarang = Trim(kdbarang)

                If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    lblKadar.Text = .Kadar.Value.ToString
                    lblKdSatuan.Text = .Kdsatuan.Value.ToString
                    lblSatuanKc.Text = .Satuankc.Value.ToString
                    lblPotong.Text = .Potong.Value.ToString
                Else
                    lblKadar.Text = "0"
                    lblKdSatuan.Text = String.Empty
                    lblSatuanKc.Text = String.Empty
                    lblPotong.Text = "0"
                End If
            End With
            brItem.Dispose()
            brItem = Nothing
        End Sub

        ''' <summary>
        ''' Syncs the add-row unit caption, the kadar option and the non-stock box with the item
        ''' typed in AddNewRow_txtKodeBarang. The caption comes from the small unit when the satuan
        ''' option is checked and from the kadar unit otherwise. If the item is not found, only
        ''' chkNonStock is reset and the caption and kadar option keep their previous state.
        ''' </summary>
        Private Sub CekSatuan()
            Dim brItem As New BussinessRules.inventoryItem
            With brItem
                .KdBarang = AddNewRow_txtKodeBarang.Text
                If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    If AddNewRow_rbtnSatuan.Checked = True Then
                        AddNewRow_Satuan.Text = GetSatuanFromSTDFIELDDT(.Satuankc)
                    Else
                        AddNewRow_Satuan.Text = GetSatKadarFromSTDFIELDDT(.Kdsatuan)
                    End If

                    ' The kadar option is disabled for items with no kadar or no kadar unit, so
                    ' with this method run first, HitungHasil's kadar branch is not offered for an
                    ' item whose kadar is 0.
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
            brItem.Dispose()
            brItem = Nothing
        End Sub

        Private Sub _cekStock()
        End Sub

        ''' <summary>
        ''' Computes the quantity to bill for the row being added and writes it to both
        ''' AddNewRow_Hasil and AddNewRow_txtQtyDitagih. The dose may be typed as a fraction. It is
        ''' multiplied by the compounding count and, in kadar mode, divided by the item's kadar. The
        ''' item's potong value then decides between a table conversion of the fractional part and a
        ''' plain round up.
        ''' </summary>
        Private Sub HitungHasil()

            Dim totharga As Double
            Dim tot As Double
            Dim totformat As String
            Dim y As Decimal
            Dim potong As Double
            Dim kadar As Double
            Dim pjh As Decimal
            Dim Satuan As String
            Dim KadarSisa As String

            Dim HasilRacikan As String = AddNewRow_txtJumlahObat.Text.Trim()
            Dim NomorSatu As String
            Dim NomorDua As String
            Dim PosisiGaris As Integer = HasilRacikan.IndexOf("/")
            Dim j As Integer = HasilRacikan.Length

            Dim Pecahan As Double

            ' Parses "a/b" as a fraction. For "1/2", PosisiGaris is 1 and the length is 3, so
            ' NomorSatu is "1", NomorDua takes 3-1-1 = 1 character, "2", and Pecahan is 0.5. Input
            ' without a slash is converted directly.
            If PosisiGaris <> -1 Then
                NomorSatu = HasilRacikan.Substring(0, PosisiGaris)
                NomorDua = (HasilRacikan.Substring((PosisiGaris + 1), (j - PosisiGaris) - 1))
                Pecahan = (CDbl(NomorSatu)) / (CDbl(NomorDua))
            Else
                Pecahan = (CDbl(AddNewRow_txtJumlahObat.Text))
            End If

            Dim jumlahr As Double
            ' A blank or zero compounding count is treated as 1, so the dose alone becomes the
            ' quantity instead of the product collapsing to zero.
            If AddNewRow_txtJumlahR.Text.Trim = "" OrElse AddNewRow_txtJumlahR.Text = 0 Then
                jumlahr = 1
            Else
                jumlahr = CDbl(AddNewRow_txtJumlahR.Text)
            End If

            Dim brItem As New BussinessRules.inventoryItem
            With brItem
                ' While the substitution panel is shown, the substitute item's potong and kadar
                ' drive the calculation instead of those of the originally entered item.
                If PanelSubsObat.Visible Then
                    .KdBarang = Trim(AddNewRow_txtSubsBarang.Text)
                Else
                    .KdBarang = Trim(AddNewRow_txtKodeBarang.Text)
                End If

                If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    potong = .Potong.Value
                    kadar = .Kadar.Value

                    ' With potong 2, the two-decimal fractional part is looked up in
                    ' KonversiPotongStock. If a row exists, its Potong value replaces the fraction
                    ' and is added to the whole part y. Otherwise the unrounded total is kept.
                    If potong = 2 Then
                        tot = 0
                        If AddNewRow_rbtnSatuan.Checked Then
                            tot = Pecahan * jumlahr
                            totformat = Format(tot, "#,##0.00")
                            Satuan = "0" & Right(totformat.Trim, 3)
                            ' Splits the two-decimal total into whole and fraction: for 2.5, totformat
                            ' is "2.50", the last three characters give Satuan "0.50", y is 2 and
                            ' the lookup key pjh is 0.50.
                            y = CType(totformat, Decimal) - CType(Satuan, Decimal)
                            pjh = CType(Satuan, Decimal)
                            Dim brKonversi As New BussinessRules.KonversiPotongStock
                            With brKonversi
                                .Param = pjh
                                If .SelectOne_Value.Rows.Count > 0 Then
                                    totharga = y + .Potong
                                Else
                                    totharga = tot
                                End If
                            End With
                            brKonversi.Dispose()
                            brKonversi = Nothing
                        Else
                            ' Kadar mode converts the dose into item units first. For example, 250
                            ' per dose times 1 divided by kadar 500 gives 0.5, formatted "0.50",
                            ' so KadarSisa is "0.50", y is 0 and 0.50 is the lookup key.
                            tot = Pecahan * jumlahr / kadar
                            totformat = Format(tot, "#,##0.00")
                            KadarSisa = "0" & Right(totformat.Trim, 3)
                            y = CType(totformat, Decimal) - CType(KadarSisa, Decimal)
                            pjh = CType(KadarSisa, Decimal)
                            Dim brKonversi As New BussinessRules.KonversiPotongStock
                            With brKonversi
                                .Param = pjh
                                If .SelectOne_Value.Rows.Count > 0 Then
                                    totharga = y + .Potong
                                Else
                                    totharga = tot
                                End If
                            End With
                            brKonversi.Dispose()
                            brKonversi = Nothing
                        End If
                    Else
                        ' Any other potong value rounds up to a whole unit. In satuan mode 0.5 × 1
                        ' gives Int 0, which is not 0.5, so the result is 1. An exact 2 stays 2.
                        If AddNewRow_rbtnSatuan.Checked Then
                            If Int(Pecahan * jumlahr) = Pecahan * jumlahr Then
                                totharga = Pecahan * jumlahr
                            Else
                                totharga = Int(Pecahan * jumlahr) + 1
                            End If
                        Else
                            ' The same rounding up applied to the kadar-converted amount: 250 × 3
                            ' / 500 = 1.5 becomes 2.
                            If Int(Pecahan * jumlahr / kadar) = Pecahan * jumlahr / kadar Then
                                totharga = Pecahan * jumlahr / kadar
                            Else
                                totharga = Int(Pecahan * jumlahr / kadar) + 1
                            End If
                        End If
                    End If

                Else
                    ' An unknown item yields a billed quantity of zero.
                    totharga = 0
                End If
            End With
            brItem.Dispose()
            brItem = Nothing
            AddNewRow_Hasil.Text = Format(totharga, "#,##0.00")

            AddNewRow_txtQtyDitagih.Text = Format(totharga, "#,##0.00")
        End Sub

        ''' <summary>
        ''' Shows the name of the warehouse in txtKodeGudang, or blanks the label when the code has
        ''' no current record.
        ''' </summary>
        Private Sub _OpenGudang()
            Dim brGudang As New BussinessRules.gudang
            With brGudang
                .KdGudang = Trim(txtKodeGudang.Text)
                If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    lblNamaGudang.Text = Trim(.NmGudang.Value)
                Else
                    lblNamaGudang.Text = String.Empty
                End If
            End With
            brGudang.Dispose()
            brGudang = Nothing
        End Sub

        ''' <summary>
        ''' Resolves the doctor code. An unknown code is cleared from the text box as well as the
        ''' name label, so a code without a matching doctor is not left on screen.
        ''' </summary>
        Private Sub _OpenDokter()
            Dim brDokter As New BussinessRules.Dokter
            With brDokter
                .Kode = Trim(txtKodeDokter.Text)
                If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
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
        ''' Loads the registration in _noreg and cascades into the dependent lookups. The order
        ''' matters: lblNoRm must be filled before _OpenPasien, which reads it, and
        ''' lblKodePerusahaan before _OpenInstansi, which reads it.
        ''' </summary>
        Private Sub _OpenRegistrasi()
            Dim brRegistrasi As New BussinessRules.RawatDarurat.Registrasi
            With brRegistrasi
                .NoReg = Trim(_noreg.Trim())
                If .SelectForInfoReg(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    lblNoRm.Text = Trim(.NoRM.Value)
                    _OpenPasien()
                    txtKodeDokter.Text = .kddokter.Value.Trim
                    ' The doctor's change handler is invoked directly with no sender or arguments,
                    ' so that the same resolution runs as when a user types the code.
                    txtKodeDokter_TextChanged(Nothing, Nothing)
                    lblKdJaminBayar.Text = Trim(.kdjmbayar.Value)
                    lblKodePerusahaan.Text = Trim(.kdperusahaan.Value)
                    _OpenInstansi(lblKodePerusahaan, lblPerusahaan)

                    ' The company panel is shown only when the registration's payer code equals
                    ' the configured company payer code from HisConfiguration.
                    If lblKdJaminBayar.Text = Trim(DRAVANIX.Common.HisConfiguration.SetVar_KdJmBayarPerusahaan) Then
                        CommonFunction.ShowPanel(pnlInstansi, True)
                    Else
                        CommonFunction.ShowPanel(pnlInstansi, False)
                    End If
                Else
                    ' With no registration found, the patient, payer and company fields are
                    ' blanked and the patient-type list is disabled. The status and allergy boxes
                    ' filled by _OpenPasien are not touched here.
                    lbtnNamaPasienInfo.Text = String.Empty
                    lblNoRm.Text = String.Empty
                    lbtnNamaPasien.Text = String.Empty
                    lbtnAlamat.Text = String.Empty
                    lblTelp.Text = String.Empty
                    lbtnTglLahir.Text = String.Empty
                    lblTipeKunjungan.Text = String.Empty
                    lblKdJaminBayar.Text = String.Empty
                    lblNmJaminBayar.Text = String.Empty
                    lblKodePerusahaan.Text = String.Empty
                    lblPerusahaan.Text = String.Empty
                    ddlJenisPasien.Enabled = False
                End If
            End With
            brRegistrasi.Dispose()
            brRegistrasi = Nothing
        End Sub

        ''' <summary>
        ''' Shows the name of the packaging selected in the given list in the given label. It
        ''' returns without changing the label when nothing is selected.
        ''' </summary>
        Private Sub _OpenKemasan(ByVal obj As DropDownList, ByVal objlbl As Label)
            If IsNothing(obj.SelectedItem) Then
                Exit Sub
            Else
                Dim brKemasan As New BussinessRules.kemasanHd
                With brKemasan
                    .KdKemasan = Trim(obj.SelectedItem.Value)
                    If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                        objlbl.Text = .NmKemasan.Value
                    Else
                        objlbl.Text = String.Empty
                    End If
                End With
                brKemasan.Dispose()
                brKemasan = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Prices the compounded packaging for the row being added. JenisHarga "1" means unit price
        ''' times quantity, for example 500 × 3 shown as "1,500.00". Any other type takes a price
        ''' from kemasanDt.SelectForHarga for the packaging code and quantity, and "0.00" is shown
        ''' when no price row or no packaging header is found.
        ''' </summary>
        Private Sub _HitungEmbalaceR()

            ' A blank quantity is normalised to "0.00" before the comparison and the CDbl calls
            ' below, which need numeric text.
            If Trim(AddNewRow_txtJumlahR.Text) = "" Then AddNewRow_txtJumlahR.Text = "0.00"
            If Trim(AddNewRow_txtJumlahR.Text) = 0 Then
                AddNewRow_lblHargaKemasanR.Text = "0.00"
            End If

            Dim brKemasan As New BussinessRules.kemasanHd
            With brKemasan
                .KdKemasan = Trim(AddNewRow_ddlKodeKemasanR.SelectedItem.Value)
                If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    If .JenisHarga.Value = "1" Then
                        AddNewRow_lblHargaKemasanR.Text = Format((.HargaSatuan.Value * CDbl(AddNewRow_txtJumlahR.Text)), "#,##0.00")
                    Else
                        Dim brKemasanDt As New BussinessRules.kemasanDt
                        With brKemasanDt
                            .KdKemas = Trim(AddNewRow_ddlKodeKemasanR.SelectedItem.Value)
                            .Jumlah = CDbl(AddNewRow_txtJumlahR.Text)
                            If .SelectForHarga.Rows.Count > 0 Then
                                AddNewRow_lblHargaKemasanR.Text = Format(.Harga.Value, "#,##0.00")
                            Else
                                AddNewRow_lblHargaKemasanR.Text = "0.00"
                            End If
                        End With
                        brKemasanDt.Dispose()
                        brKemasanDt = Nothing
                    End If
                Else
                    AddNewRow_lblHargaKemasanR.Text = "0.00"
                End If
            End With
            brKemasan.Dispose()
            brKemasan = Nothing
        End Sub

        ''' <summary>
        ''' Prices the non-compounded packaging from AddNewRow_txtJumlahO with the same two pricing
        ''' types as _HitungEmbalaceR. The quantity box must already hold numeric text, because this
        ''' method has no blank handling.
        ''' </summary>
        Private Sub _HitungEmbalaceO()

            If Trim(AddNewRow_txtJumlahO.Text) = 0 Then
                AddNewRow_lblHargaKemasanO.Text = "0.00"
            End If

            Dim brKemasan As New BussinessRules.kemasanHd
            With brKemasan
                .KdKemasan = Trim(AddNewRow_ddlKodeKemasanO.SelectedItem.Value)
                If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    If .JenisHarga.Value = "1" Then
                        AddNewRow_lblHargaKemasanO.Text = Format((.HargaSatuan.Value * CDbl(AddNewRow_txtJumlahO.Text)), "#,##0.00")
                    Else
                        Dim brKemasanDt As New BussinessRules.kemasanDt
                        With brKemasanDt
                            .KdKemas = Trim(AddNewRow_ddlKodeKemasanO.SelectedItem.Value)
                            .Jumlah = CDbl(AddNewRow_txtJumlahO.Text)
                            If .SelectForHarga.Rows.Count > 0 Then
                                AddNewRow_lblHargaKemasanO.Text = Format(.Harga.Value, "#,##0.00")
                            Else
                                AddNewRow_lblHargaKemasanO.Text = "0.00"
                            End If
                        End With
                        brKemasanDt.Dispose()
                        brKemasanDt = Nothing
                    End If
                Else
                    AddNewRow_lblHargaKemasanO.Text = "0.00"
                End If
            End With
            brKemasan.Dispose()
            brKemasan = Nothing
        End Sub

        ''' <summary>
        ''' Loads the company's medication coverage and discount settings into the page fields
        ''' _jaminobatrj and _jmdiscobatrj. For an unknown company the fields keep whatever values
        ''' they held before.
        ''' </summary>
        Public Sub GetCoverageByCompany(ByVal kdinstansi As String)
            Dim brInstansi As New BussinessRules.Instansi
            With brInstansi
                .Kdinstansi = Trim(kdinstansi)
                If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    _jaminobatrj = .Jaminobatrj.Value
                    _jmdiscobatrj = .Jmdiscobatrj.Value
                End If
            End With
            brInstansi.Dispose()
            brInstansi = Nothing
        End Sub

        ''' <summary>
        ''' Shows the company name, upper-cased, for the code in txt, or blanks it when the company
        ''' is not found.
        ''' </summary>
        Private Sub _OpenInstansi(ByVal txt As TextBox, ByVal lbl As TextBox)
            Dim brInstansi As New BussinessRules.Instansi
            With brInstansi
                .Kdinstansi = Trim(txt.Text)
                If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    lbl.Text = Trim(.Nminstansi.Value).ToUpper
                Else
                    lbl.Text = String.Empty
                End If
            End With
            brInstansi.Dispose()
            brInstansi = Nothing
        End Sub

        ''' <summary>
        ''' Fills the patient header, status and allergy boxes from the record number in lblNoRm,
        ''' and blanks them all when the patient is not found.
        ''' </summary>
        Private Sub _OpenPasien()
            Dim brPasien As New BussinessRules.Pasien
            With brPasien
                .Norm = lblNoRm.Text.Trim()
                If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    ' The display name is the given name followed by the marga, separated by one
                    ' space.
                    lbtnNamaPasienInfo.Text = Trim(.Nama.Value) + " " + Trim(.Marga.Value)
                    lbtnNamaPasien.Text = Trim(.Nama.Value) & " " & Trim(.Marga.Value)
                    lbtnAlamat.Text = Trim(.jalan.Value) & " " + .gang.Value.Trim()
                    lblTelp.Text = Trim(.notelepon.Value)
                    lbtnTglLahir.Text = Format(.TglLahir.Value.Date, "dd-MM-yyyy")
                    txtStatusPasien.Text = .StatusPasien.Value.Trim
                    txtAlergiPasien.Text = .Alergi.Value.Trim
                Else
                    lbtnNamaPasienInfo.Text = String.Empty
                    lbtnNamaPasien.Text = String.Empty
                    lbtnAlamat.Text = String.Empty
                    lblTelp.Text = String.Empty
                    lbtnTglLahir.Text = String.Empty
                    txtStatusPasien.Text = String.Empty
                    txtAlergiPasien.Text = String.Empty
                End If
            End With
            brPasien.Dispose()
            brPasien = Nothing
        End Sub


        ''' <summary>
        ''' Reports the Posting flag of the prescription in txtNoResep. A prescription number with
        ''' no current record counts as not posted.
        ''' </summary>
        Private Function IsPosting() As Boolean
            Dim result As Boolean = False
            Dim brResep As New BussinessRules.RawatDarurat.resepHd
            With brResep
                .Noresep = txtNoResep.Text.Trim
                If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    result = .Posting.Value
                End If
            End With
            brResep.Dispose()
            brResep = Nothing
            Return result
        End Function

        ''' <summary>
        ''' Puts the page into its posted state. Recalculation and adding rows are turned off, the
        ''' first two grid columns are hidden, the posting panel is shown, and the toolbar offers
        ''' void only, with approve, save and delete hidden.
        ''' </summary>
        Private Sub TutupSementara()
            btnReCalculate.Enabled = False
            btnAddNewRow.Enabled = False
            gridResep.Columns(0).Visible = False
            gridResep.Columns(1).Visible = False
            CommonFunction.ShowPanel(pnlPosting, True)

            With CSSToolbar

                .VisibleButton(CSSToolbarItem.tidApprove) = False
                .VisibleButton(CSSToolbarItem.tidSave) = False
                .VisibleButton(CSSToolbarItem.tidDelete) = False
                .VisibleButton(CSSToolbarItem.tidVoid) = True

            End With
        End Sub

        '-------------------------- CETAK LABEL -----------------------

        Private Sub btnObatDalamLuar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnObatDalamLuar.Click
            CetakEtiket()
        End Sub


        ''' <summary>
        ''' Prints one label per row returned by SelectForCetakEtiketRD for the current
        ''' prescription. Each label is built as a raw string with embedded printer control
        ''' characters and sent directly to a printer named in the standard-field table.
        ''' </summary>
        Private Sub CetakEtiket()

            Dim aturanminum As String
            Dim catatan As String

            With New DRAVANIX.Common.SetVar
                Dim PrinterName As String
                Dim dtPrinterLabel As DataTable

                Dim stdfield As New BussinessRules.StdfieldDT
                dtPrinterLabel = New DataTable

                With New BussinessRules.RawatDarurat.resepHd
                    .Noresep = txtNoResep.Text.Trim()

                    dtPrinterLabel = .SelectForCetakEtiketRD
                    If dtPrinterLabel.Rows.Count > 0 Then
                        Dim nomr As String
                        Dim noreg As String
                        Dim noresppnj As String
                        Dim nmpasien As String
                        Dim Hasil As String
                        Dim tanggal As String
                        Dim jam As String
                        Dim rs As String
                        Dim nmobat As String
                        Dim ObatDalam As Boolean
                        For Each row As DataRow In dtPrinterLabel.Rows
                            nomr = ProcessNull.GetString(row.Item("NoRM")).Trim
                            noreg = ProcessNull.GetString(row.Item("NoReg")).Trim
                            noresppnj = ProcessNull.GetString(row.Item("NoResep")).Trim
                            tanggal = Format(ProcessNull.GetDateTime(row.Item("TglResep")), "dd-MM-yyyy")
                            jam = ProcessNull.GetString(row.Item("JamResep")).Trim
                            nmpasien = ProcessNull.GetString(row.Item("NmPasien")).Trim
                            nmobat = ProcessNull.GetString(row.Item("nmdesc1")).Trim
                            aturanminum = ProcessNull.GetString(row.Item("aturan")).Trim
                            catatan = ProcessNull.GetString(row.Item("aturanlain")).Trim
                            ObatDalam = ProcessNull.GetBoolean(row.Item("ObatDalam"))
                            rs = ProcessNull.GetString(row.Item("nmrs"))
                            Hasil = ProcessNull.GetString(row.Item("hasil"))

                            ' The printer is chosen per row: ObatDalam rows use the DirectPrint
                            ' setting under user DPrint21, all others the one under DPrint20. A
                            ' missing setting leaves the printer name empty.
                            If ObatDalam Then
                                With stdfield
                                    .KdField = "DirectPrint"
                                    .KdUser = "DPrint21"
                                    If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                                        PrinterName = .NmKdUser.Value.Trim
                                    Else
                                        PrinterName = String.Empty
                                    End If
                                End With
                            Else
                                With stdfield
                                    .KdField = "DirectPrint"
                                    .KdUser = "DPrint20"
                                    If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                                        PrinterName = .NmKdUser.Value.Trim
                                    Else
                                        PrinterName = String.Empty
                                    End If
                                End With

                            End If

                            Dim Ps24 As New RawPrinterHelper
                            ' Label lines in order: hospital name, prescription number with date
                            ' and time, patient name, dosing rule, extra note, then the quantity
                            ' in brackets followed by the drug name. The trailing blank lines end
                            ' the label.
                            Dim sb As New StringBuilder
                            sb.Append(Chr(27) & "@" & Chr(15) & rs.Trim & vbCrLf)
                            sb.Append(Chr(27) & "E" & noresppnj.Trim & Chr(27) & "F" & Chr(0) & Chr(15) & "  " & tanggal.Trim & " " & jam.Trim & vbCrLf)
                            sb.Append(nmpasien.Trim & vbCrLf)
                            sb.Append(aturanminum.Trim & vbCrLf)
                            sb.Append(catatan.Trim & vbCrLf)
                            sb.Append("(" & Hasil & ") " & nmobat.Trim & vbCrLf)
                            sb.Append(Chr(18) & Chr(27) & Chr(120) & "0" & vbCrLf & vbCrLf & vbCrLf)

                            ' The printer is resolved again for every row, so labels from one
                            ' prescription may go to two different printers.
                            RawPrinterHelper.SendStringToPrinter(PrinterName.Trim, sb.ToString)
                        Next
                    End If
                    ' The single StdfieldDT instance is reused for every row and released only
                    ' after the loop finishes.
                    stdfield.Dispose()
                    stdfield = Nothing
                    .Dispose()
                End With
            End With

        End Sub

        'handles gridResep.SortCommand
        Private Sub gridResep_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridResep.SortCommand
            ' The last sort column and direction are kept in Session, so they survive postbacks
            ' and are shared by every page in the same session that uses these keys.
            Dim strSortCol As String = CStr(Session("SortExp"))
            Dim strSortDir As String = CStr(Session("SortDir"))

            ' Clicking the same column again flips between asc and desc, while a new column always
            ' starts at asc.
            If strSortCol = e.SortExpression Then
                If strSortDir = "asc" Then
                    strSortDir = "desc"
                Else
                    strSortDir = "asc"
                End If
            Else
                strSortCol = e.SortExpression
                strSortDir = "asc"
            End If

            ' Store the new sorting values in Session
            Session("SortExp") = strSortCol
            Session("SortDir") = strSortDir

            ' BindDataGrid receives a sort clause such as "NoResep asc", built from the column
            ' expression and the direction.
            BindDataGrid(strSortCol & " " & strSortDir)
        End Sub

    End Class
End Namespace
