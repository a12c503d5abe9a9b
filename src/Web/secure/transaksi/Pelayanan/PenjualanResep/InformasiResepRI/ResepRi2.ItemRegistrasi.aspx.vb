' Partial page code that fills the inpatient prescription entry form from the database and works
' out how much of an item to bill. The registration lookup runs first and fills the company,
' charge-class and doctor labels. The item lookup then reads those labels to decide whether the
' item is covered and to fetch its price components. The quantity calculation converts the typed
' dose into billed stock units, with or without a cut-down table. Other helpers load warehouse,
' doctor and patient names and pick or generate the prescription form number, each with a business
' object that is disposed after a single lookup.
#Region "Imports"
Imports DRAVANIX.SystemFrameWork
Imports DRAVANIX.Medinfras.Common
Imports DRAVANIX.Common
Imports DRAVANIX.BussinessRules
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports Toolkit = eWorld.UI
Imports System.Web.UI.WebControls.Expressions
Imports Telerik.Web.UI
Imports System.Web.UI.Page
Imports CrystalDecisions.Web
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
#End Region

Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.InformasiResepRI
    Partial Public Class ResepRi2
        Inherits PageBase

#Region " Send to.. "

#Region "Item"

        ''' <summary>
        ''' Looks up the item code typed in the add-row box with the given record status and fills
        ''' name, unit, strength and price fields. It depends on lblKodePerusahaan and lblKdCharge
        ''' already being set by _OpenRegistrasiRI, because coverage and price are resolved from
        ''' them. An empty code box makes it do nothing.
        ''' </summary>
        Private Sub _OpenItem(ByVal recStatus As DRAVANIXRecStatus, Optional ByVal cekJamin As Boolean = True, Optional ByVal Cito As Boolean = False, Optional ByVal LoadSemua As Boolean = True)
            If Len(AddNewRow_txtKodeBarang.Text.Trim) <> 0 Then
                Dim myItem As New inventoryItem
                With myItem
                    .KdBarang = Trim(AddNewRow_txtKodeBarang.Text)
                    If .SelectOne(recStatus).Rows.Count > 0 Then

                        ' A lookup that is not for the current record can land on a different item
                        ' than the one typed, so the found code is written back. The Jamin call
                        ' and the price lookup below read the box, so they then use the item
                        ' actually shown.
                        If recStatus <> DRAVANIXRecStatus.CurrentRecord Then
                            AddNewRow_txtKodeBarang.Text = .KdBarang.Value
                        End If
                        AddNewRow_lblNamaBarang.Text = .Nmdesc1.Value.Trim

                        ' The coverage checkbox can only be ticked when the patient's company
                        ' covers all drugs or has a coverage row for this item (see Jamin).
                        chkJamin.Enabled = Jamin(Trim(lblKodePerusahaan.Text), Trim(AddNewRow_txtKodeBarang.Text))
                        chkNonStock.Checked = .NonStock.Value
                        lblKadar.Text = (.Kadar.Value).ToString
                        lblKdSatuan.Text = (.Kdsatuan.Value).ToString
                        lblSatuanKc.Text = .Satuankc.Value.ToString()
                        lblPotong.Text = (CDbl(.Potong.Value)).ToString()
                        lblLabel.Text = Trim((.Label.Value).ToString)

                        ' These raw values are replaced further down: the base price is
                        ' reformatted, and the selling price comes from the price lookup rather
                        ' than from the item record.
                        AddNewRow_txtHpr.Text = .Hargastock.Value
                        AddNewRow_txtHargaDsr.Text = .Hargadsr.Value

                        ' The strength (kadar) option is turned off when the item has no strength
                        ' or no strength unit, since HitungHasil divides by the strength in that
                        ' mode.
                        If .Kadar.Value = 0 Or .Kdsatuan.Value.Trim = "" Then
                            AddNewRow_rbtnKadar.Enabled = False
                        Else
                            AddNewRow_rbtnKadar.Enabled = True
                        End If

                        ' Passing LoadSemua = False keeps the user's current unit/strength choice,
                        ' for example when only prices need refreshing.
                        If LoadSemua = True Then
                            AddNewRow_rbtnSatuan.Checked = True
                            AddNewRow_rbtnKadar.Checked = False
                            AddNewRow_Satuan.Text = .Satuankc.Value.Trim
                        End If

                        Dim salah As Double = 0
                        Dim hs As Double = 0
                        Dim hbpp As Double = 0
                        Dim hbotol As Double = 0
                        Dim hdsr As Double = 0
                        Dim hhdsr As Double = 0
                        Dim khdpp As String = String.Empty
                        Dim MarkUp As Double = 0
                        Dim hbotoldskr As Double = 0
                        Dim salah1 As Double = 0

                        hbotol = .Hrgjual.Value
                        hdsr = CDec(.Hargadsr.Value)
                        hhdsr = CDec(.Hargastock.Value)

                        ' The sales tax setting is read as a percentage, so a value of 10 gives a
                        ' factor of 1 + 10/100 = 1.10 on the stock and base prices.
                        Dim ppn As Double = CDec(Methods.GetSettingParameter("ppnjual", HisConfiguration.AppId))

                        hbpp = hhdsr * (1 + ppn / 100)
                        hs = hdsr * (1 + (ppn / 100))

                        MarkUp = .Markup.Value
                        khdpp = .Kdmarkup.Value

                        Dim lok As String
                        lok = ddlLokPemb.SelectedItem.Value

                        ' The displayed mark-up, price, difference, coverage and discount all come
                        ' from one price structure keyed by registration number, item code and
                        ' charge class. They are not derived from the item's own mark-up fields
                        ' read above.
                        Dim priceStruct = CommonFunction_.GetPriceObatRInap(txtNoReg.Text.Trim, AddNewRow_txtKodeBarang.Text.Trim, lblKdCharge.Text.Trim)
                        AddNewRow_txtMarkUp.Text = Format(priceStruct.markup, "#,##0.00")
                        AddNewRow_txtHarga.Text = Format(priceStruct.komptr1, "#,##0.00")
                        AddNewRow_txtSelisih.Text = Format(priceStruct.komptr1sl, "#,##0.00")
                        ' Overwrites the earlier raw base price with the same value in "#,##0.00"
                        ' format.
                        AddNewRow_txtHargaDsr.Text = Format(hdsr, "#,##0.00")
                        AddNewRow_txtCoverage.Text = Format(priceStruct.komptr1bb, "#,##0.00")

                        AddNewRow_txtDiskon.Text = Format(priceStruct.pdiskon, "#,##0.00")

                    Else
                        ' For an item that is not found, a navigation-style lookup leaves the form
                        ' as it was. Only a current-record lookup clears every item field back to
                        ' empty or zero.
                        If recStatus <> DRAVANIXRecStatus.CurrentRecord Then
                            Exit Sub
                        End If
                        AddNewRow_lblNamaBarang.Text = String.Empty
                        chkNonStock.Checked = False
                        lblKadar.Text = "0"
                        lblKdSatuan.Text = String.Empty
                        lblSatuanKc.Text = String.Empty
                        lblPotong.Text = "0"
                        chkJamin.Enabled = False
                        chkJamin.Checked = False
                        AddNewRow_rbtnSatuan.Enabled = True
                        AddNewRow_rbtnKadar.Enabled = True
                        AddNewRow_rbtnSatuan.Checked = True
                        AddNewRow_rbtnKadar.Checked = False
                        AddNewRow_txtJumlahObat.Text = "0.00"
                        AddNewRow_txtJumlahR.Enabled = True
                        AddNewRow_txtJumlahR.Text = "0.00"
                        AddNewRow_Satuan.Text = String.Empty
                        AddNewRow_txtDiskon.Text = "0.00"
                        AddNewRow_txtHarga.Text = "0.00"
                        AddNewRow_txtSelisih.Text = "0.00"
                        AddNewRow_txtJumlahR.Text = "0.00"
                        AddNewRow_Hasil.Text = "0.00"
                        AddNewRow_txtTotal.Text = "0.00"
                        AddNewRow_txtHpr.Text = "0.00"
                        AddNewRow_txtHargaDsr.Text = "0.00"
                        AddNewRow_txtMarkUp.Text = "0.00"
                        AddNewRow_txtCoverage.Text = "0.00"
                        lblLabel.Text = String.Empty
                    End If
                End With
                myItem.Dispose()
                myItem = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Refreshes only the strength, strength unit, small unit and cut-down flag labels for the
        ''' given code, zeroing them when the item is unknown. Other form fields are not touched.
        ''' </summary>
        Private Sub _KadarObat(ByVal kdbarang As String)

            Dim itm As New inventoryItem
            With itm
                .KdBarang = Trim(kdbarang)
                If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then

                    lblKadar.Text = (.Kadar.Value).ToString
                    lblKdSatuan.Text = (.Kdsatuan.Value).ToString
                    lblSatuanKc.Text = .Satuankc.Value.ToString
                    lblPotong.Text = (CDbl(.Potong.Value)).ToString()
                Else
                    lblKadar.Text = "0"
                    lblKdSatuan.Text = String.Empty
                    lblSatuanKc.Text = String.Empty
                    lblPotong.Text = "0"
                End If
            End With
            itm.Dispose()
            itm = Nothing
        End Sub

        ''' <summary>
        ''' Shows the unit matching the selected option: the small unit (Satuankc) for the unit
        ''' option, or the strength unit (Kdsatuan) for the strength option. It also re-applies the
        ''' same rule as _OpenItem for enabling the strength option.
        ''' </summary>
        Private Sub CekSatuan()
            Dim objItem As inventoryItem = New inventoryItem()
            With objItem
                .KdBarang = AddNewRow_txtKodeBarang.Text
                If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    If AddNewRow_rbtnSatuan.Checked = True Then
                        AddNewRow_Satuan.Text = .Satuankc.Value.Trim
                    Else
                        AddNewRow_Satuan.Text = .Kdsatuan.Value.ToString
                    End If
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
            objItem.Dispose()
            objItem = Nothing
        End Sub

        Private Sub _cekStock()

        End Sub

        'Pemeriksaan Coverage apabila diperlukan tidak seperti sebelumnya (Non PBF)

        Private Function Jamin(ByVal kdInstansi As String, ByVal kdBarang As String) As Boolean
            ' Starts False, so an unknown institution yields False.
            Dim success As Boolean
            Dim tempInstansi As New Instansi
            With tempInstansi
                'penjaminan nasional
                .Kdinstansi = Trim(kdInstansi)
                If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    ' A company that covers all drugs makes every item covered, so no per-item
                    ' coverage row is looked up.
                    If .Jaminobat.Value = True Then
                        success = True
                    Else
                        Dim coverage As New CoverageObat
                        With coverage
                            .KdInstansi = Trim(kdInstansi)
                            .KdBarang = Trim(kdBarang)
                            ' Otherwise the item is covered only if a coverage row exists for this
                            ' exact company and item pair.
                            If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                                success = True
                            Else
                                success = False
                            End If
                        End With
                        coverage.Dispose()
                        coverage = Nothing
                    End If
                    tempInstansi.Dispose()
                    Return success
                End If
            End With
            tempInstansi.Dispose()
            tempInstansi = Nothing
            Return success
        End Function

        '_HitunG Hrgakhir dan Hasil
        Private Sub HitungHasil()

            ' Turns the typed dose per unit (AddNewRow_txtJumlahObat) and the count to dispense
            ' (AddNewRow_txtJumlahR) into the quantity to bill. The result is written to both the
            ' result and billed-quantity boxes, and any previous error text is cleared.
            Dim hasil As Double
            Dim Jumlahobat As Double
            Dim penampung As String
            penampung = AddNewRow_txtJumlahObat.Text.Trim
            Dim penampung1 As Integer
            Dim kadpot As Double
            Dim TempKadar As String

            Dim nilaiSebelumPertama As String
            Dim nilaiSetelahPertama As String


            Dim penampung2 As Integer

            'pemisah character "/" dengan angka
            Dim karakter As String = "/"

            '1/2 1/4 1/100
            Dim posisi As Integer = penampung.IndexOf(karakter)  '1/4 = 1

            Dim posisi1 As Integer = penampung.Length  ' 1/10 (panjang 4) 

            ' A dose written as a fraction is split at the first slash. For "1/4", posisi = 1 and
            ' the length is 3, so the numerator is Substring(0, 1) = "1" and the denominator is
            ' Substring(2, 3 - 1 - 1) = "4", giving 0.25. Plain numbers go straight through CDbl.
            If posisi <> -1 Then
                nilaiSebelumPertama = penampung.Substring(0, posisi)    ' 1 = penampung mengandung 1/10 substring (0,1)  nilai sebelum pertama  = 1
                nilaiSetelahPertama = penampung.Substring(posisi + 1, posisi1 - posisi - 1) ' substring (1+1,4-1-1)  nilai sesudah pertama = 10

                Jumlahobat = CDbl(nilaiSebelumPertama) / CDbl(nilaiSetelahPertama) ' hasil 0,1
            Else
                Jumlahobat = CDbl(AddNewRow_txtJumlahObat.Text)
            End If

            Dim JumDistribusi As Double
            Dim kad As Double
            Dim Tot As Double
            Dim k As Decimal
            Dim satuanKecil As Double
            Dim Kadar As Double

            ' A blank or zero dispense count is treated as 1, so the dose alone is billed.
            If AddNewRow_txtJumlahR.Text.Trim = "" OrElse AddNewRow_txtJumlahR.Text = 0 Then
                JumDistribusi = 1 ' yg di beli
            Else
                JumDistribusi = CDbl(AddNewRow_txtJumlahR.Text)
            End If

            Dim itm As New inventoryItem
            With itm
                .KdBarang = Trim(AddNewRow_txtKodeBarang.Text)
                If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    kadpot = .Potong.Value ' 2
                    Kadar = .Kadar.Value

                    ' A cut-down flag of 2 sends the fractional part through the
                    ' KonversiPotongStock table. Any other value rounds the quantity up to the
                    ' next whole unit.
                    If kadpot = 2 Then
                        Dim JumBiayaBarang As Double = 0

                        If AddNewRow_rbtnSatuan.Checked = True Then

                            ' Unit mode bills dose × count directly. The amount is formatted to
                            ' two decimals so the fraction can be cut off as text.
                            JumBiayaBarang = (Jumlahobat * JumDistribusi)
                            Dim hasil1 As String = Format(JumBiayaBarang, "#,##0.00")

                            'ambil sebpot
                            Dim sebpot As String = "0" & Microsoft.VisualBasic.Right(hasil1.Trim, 3)
                            ' The last three characters are the decimal separator and two
                            ' decimals. For 2.5 the text is "2.50", so sebpot becomes "0.50", kiri
                            ' = 2.00, and the table is searched for 0.50.
                            Dim kiri As Decimal = CDec(hasil1) - CDec(sebpot) ' pembulatan
                            Dim setelahpot As Decimal = CDec(sebpot)

                            Dim konv As New KonversiPotongStock
                            With konv
                                .Param = setelahpot

                                ' When the table has a row for that fraction, the billed amount is
                                ' the whole part plus the table's Potong value. Without a row the
                                ' unrounded amount is billed as it is.
                                If .SelectOne_Value.Rows.Count > 0 Then
                                    hasil = CDec(kiri + .Potong)
                                Else
                                    hasil = JumBiayaBarang
                                End If

                            End With
                            konv.Dispose()
                            konv = Nothing
                        Else 'kadar
                            ' Strength mode first divides by the item's strength to get stock
                            ' units. The fraction is then handled the same way as in unit mode.
                            JumBiayaBarang = (Jumlahobat * JumDistribusi) / Kadar
                            Dim hasil2 As String = Format(JumBiayaBarang, "#,##0.00")

                            'ambil sebpot
                            Dim sebpot As String = "0" & Microsoft.VisualBasic.Right(hasil2.Trim, 3)
                            Dim kiri As Decimal = CDec(hasil2) - CDec(sebpot) ' pembulatan
                            Dim setelahpot As Decimal = CDec(sebpot)

                            Dim konv As New KonversiPotongStock
                            With konv
                                .Param = setelahpot

                                If .SelectOne_Value.Rows.Count > 0 Then
                                    hasil = CDec(kiri + .Potong)
                                Else
                                    hasil = JumBiayaBarang
                                End If

                            End With
                            konv.Dispose()
                            konv = Nothing
                        End If
                    Else
                        ' jumlah Satuan dikali jumlah yang di distribusikan dibagi dengan kadar
                        If AddNewRow_rbtnSatuan.Checked = True Then
                            ' Rounds up to the next whole unit. A dose of 0.25 × 10 = 2.5 becomes
                            ' Int(2.5) + 1 = 3, while an exact 3.0 stays 3.
                            If Int(Jumlahobat * JumDistribusi) = Jumlahobat * JumDistribusi Then
                                hasil = Jumlahobat * JumDistribusi
                            Else
                                hasil = Int(Jumlahobat * JumDistribusi) + 1
                            End If

                        Else ' klik kadar
                            ' Same rounding after dividing by the strength. With a dose of 250, a
                            ' count of 3 and a strength of 500, 750 / 500 = 1.5 bills 2 units.
                            If Int(Jumlahobat * JumDistribusi / Kadar) = Jumlahobat * JumDistribusi / Kadar Then
                                hasil = Jumlahobat * JumDistribusi / Kadar
                            Else
                                hasil = Int(Jumlahobat * JumDistribusi / Kadar) + 1
                            End If
                        End If
                    End If
                Else
                    ' An unknown item code bills zero.
                    hasil = 0
                End If
            End With
            itm.Dispose()
            itm = Nothing

            AddNewRow_Hasil.Text = Format(hasil, "#,##0.00")
            AddNewRow_txtQtyDitagih.Text = Format(hasil, "#,##0.00")
            lblError.Text = String.Empty
        End Sub
#End Region

#Region "Item"

        ''' <summary>
        ''' Shows the warehouse name for the typed warehouse code, or clears it when the code is not
        ''' found.
        ''' </summary>
        Private Sub _OpenGudang()
            Dim brGudang As New gudang
            With brGudang
                .KdGudang = Trim(txtKodeGudang.Text)
                If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    lblNamaGudang.Text = Trim((.NmGudang.Value))
                Else
                    lblNamaGudang.Text = String.Empty
                End If
            End With
            brGudang.Dispose()
            brGudang = Nothing
        End Sub

        ''' <summary>
        ''' Shows the doctor name for txtKodeDokter, or clears it when not found. _OpenRegistrasiRI
        ''' calls it after filling the code from the registration.
        ''' </summary>
        Private Sub _OpenDokter()
            Dim dokter As New Dokter
            With dokter
                .Kode = Trim(txtKodeDokter.Text)
                If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    lblNamaDokter.Text = Trim((.Nama.Value))
                Else
                    lblNamaDokter.Text = String.Empty
                End If
            End With
            dokter.Dispose()
            dokter = Nothing
        End Sub
#End Region

#Region "Noref Formulir Item"
        ' CR 18 jan
        Private Sub _OpenNomorfm()

            ' Reuses the form number already stored on this prescription's detail rows so every
            ' item shares one number. Only a prescription with no rows gets a newly generated
            ' number.
            Dim noRef As New ResepRiDt
            Dim ParamSet As New SetVar
            With noRef
                .Noresep = Trim(txtNoResep.Text)
                If .SelectByNoResep(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    txtNoBuktiResep.Text = Trim((.Nomorfm.Value))
                Else
                    Dim tmpNoRef As New ResepRiDt
                    Dim tmpVal As String = ""
                    With tmpNoRef
                        ' The new number is based on the prescription date, parsed as dd-MM-yyyy
                        ' from txtTanggal, and on the "prefixRFM" setting, which defaults to "FM_"
                        ' when unset.
                        tmpVal = .GetNomorFM(CommonFunction.CDate(txtTanggal.Text, "dd-MM-yyyy"), ParamSet.GetValue("prefixRFM", "FM_").Trim()).Value
                    End With
                    tmpNoRef.Dispose()
                    tmpNoRef = Nothing
                    txtNoBuktiResep.Text = Trim(tmpVal)
                End If
            End With
            noRef.Dispose()
            noRef = Nothing
        End Sub

        ''' <summary>
        ''' Returns the trimmed main form number stored for the current prescription number, or an
        ''' empty string when none is recorded.
        ''' </summary>
        Private Function _OpenNomorfmUtama() As String

            Dim noRef As New ResepRiDt
            Dim hasil As String
            With noRef
                .Noresep = txtNoResep.Text.Trim
                If .SelectNomorfmUtama_ByNoResep.Rows.Count > 0 Then
                    hasil = .Nomorfm.Value.Trim
                Else
                    hasil = String.Empty
                End If
            End With
            noRef.Dispose()
            noRef = Nothing
            Return hasil
        End Function

#End Region

#Region "Registration"

        ''' <summary>
        ''' Loads the inpatient registration for txtNoReg and fills the patient, room, class,
        ''' payment type, charge class and doctor fields. _OpenItem later reads the company code and
        ''' charge class set here. When the registration is not found, every one of these fields is
        ''' cleared.
        ''' </summary>
        Private Sub _OpenRegistrasiRI()
            Dim tempRI As New resepri
            With tempRI
                .NoReg = Trim(txtNoReg.Text)
                'register
                If .GetPatientRIDataByNoreg(Trim(txtNoReg.Text)).Rows.Count > 0 Then

                    lblNoRm.Text = Trim((.NoRM.Value))
                    ' The info link shows three lines joined by HTML breaks: full name with family
                    ' name, the doctor, then the company.
                    lbtnNamaPasienInfo.Text = Trim((.Nama.Value)) & " " & Trim((.Marga.Value)) & "<br />" & Trim(.NmDokter.Value) & "<br />" & Trim(.NmPerusahaan.Value)
                    lbtnNamaPasien.Text = Trim((.Nama.Value)) & " " & Trim((.Marga.Value))

                    ' The sex code is upper-cased before mapping, so "l" and "L" both show as
                    ' male; any other code shows nothing.
                    Dim sex As String = Trim(.KdSeks.Value.ToUpper)
                    If sex = "L" Then
                        lblJenisKelamin.Text = "Laki - laki"
                    ElseIf sex = "P" Then
                        lblJenisKelamin.Text = "Perempuan"
                    Else
                        lblJenisKelamin.Text = String.Empty
                    End If
                    lbtnAlamat.Text = Trim(.Alamat.Value)
                    lblTelp.Text = Trim(.Telp.Value)
                    lbtnTglLahir.Text = Format(.TgLahir.Value.Date, "dd-MM-yyyy")

                    ' The company code is upper-cased because Jamin uses it to look up the
                    ' institution and its coverage rows.
                    lblKodePerusahaan.Text = Trim((.KdPerusahaan.Value).ToUpper)
                    lblPerusahaan.Text = Trim((.NmPerusahaan.Value))

                    'register RI
                    lblKdRuang.Text = Trim(.KdRuang.Value)
                    lblNmRuang.Text = Trim(.NmRuang.Value)
                    lblKdTipeP.Text = Trim(.KdJmBayar.Value)
                    lblNmTipeP.Text = Trim(.NmJmBayar.Value)
                    lblKdKelas.Text = Trim(.KdKelas.Value)
                    lblNmKelas.Text = Trim(.NmKelas.Value)
                    lblKdJTKelas.Text = Trim((.kdjtkelas.Value))
                    lblNoTT.Text = Trim(.NoTT.Value)
                    ' The charge class code set here is one of the keys the item price lookup in
                    ' _OpenItem uses.
                    lblKdCharge.Text = Trim(.KdCharge.Value)
                    lblNmCharge.Text = Trim(.NmCharge.Value)
                    txtKodeDokter.Text = Trim(.KdDokter.Value)
                    _OpenDokter()

                    ' The institution panel is shown only when the payment type equals the
                    ' configured company payment code, and hidden for every other payment type.
                    If lblKdTipeP.Text.Trim = Trim(HisConfiguration.SetVar_KdJmBayarPerusahaan) Then
                        CommonFunction.ShowPanel(pnlInstansi, True)
                    Else
                        CommonFunction.ShowPanel(pnlInstansi, False)
                    End If

                Else

                    lbtnNamaPasienInfo.Text = String.Empty
                    lblNoRm.Text = String.Empty
                    lbtnNamaPasien.Text = String.Empty
                    lblJenisKelamin.Text = String.Empty
                    lbtnAlamat.Text = String.Empty
                    lblTelp.Text = String.Empty
                    lbtnTglLahir.Text = String.Empty
                    lblKodePerusahaan.Text = String.Empty
                    lblPerusahaan.Text = String.Empty
                    lblKdRuang.Text = String.Empty
                    lblNmRuang.Text = String.Empty
                    lblKdTipeP.Text = String.Empty
                    lblNmTipeP.Text = String.Empty
                    lblKdKelas.Text = String.Empty
                    lblNmKelas.Text = String.Empty
                    lblKdJTKelas.Text = String.Empty
                    lblNoTT.Text = String.Empty
                    lblKdCharge.Text = String.Empty
                    lblNmCharge.Text = String.Empty
                    lblPerusahaan.Text = String.Empty
                    txtKodeDokter.Text = String.Empty

                End If

            End With
            tempRI.Dispose()
            tempRI = Nothing
        End Sub
#End Region
#End Region

#Region " No Medrec, NRM "

        ''' <summary>
        ''' Fills the patient labels from the master patient record by medical record number. On a
        ''' match the address and phone labels are left as they were. Unlike the registration
        ''' lookup, the sex code is compared without upper-casing and the labels are shown in
        ''' capitals.
        ''' </summary>
        Private Sub _OpenNocm(ByVal nocm As String)
            Dim temp As New Pasien
            With temp
                .Norm = Trim(nocm)
                If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    'CR_1
                    lblNoRm.Text = Trim((.Norm.Value))
                    lbtnNamaPasien.Text = Trim(.Nama.Value) & " " & Trim(.Marga.Value)
                    If Trim((.kdseks.Value)) = "L" Then
                        lblJenisKelamin.Text = "LAKI-LAKI"
                    ElseIf Trim(.kdseks.Value) = "P" Then
                        lblJenisKelamin.Text = "PEREMPUAN"
                    Else
                        lblJenisKelamin.Text = String.Empty
                    End If
                    lbtnTglLahir.Text = Format(.TglLahir.Value.Date, "dd-MM-yyyy")
                Else
                    ' When no patient is found, the identity, address, phone and birth date labels
                    ' are cleared, but registration and company fields are kept.
                    lblNoRm.Text = String.Empty
                    lbtnNamaPasien.Text = String.Empty
                    lblJenisKelamin.Text = String.Empty
                    lbtnAlamat.Text = String.Empty
                    lblTelp.Text = String.Empty
                    lbtnTglLahir.Text = String.Empty

                End If
            End With
            temp.Dispose()
            temp = Nothing
        End Sub

#End Region


    End Class

End Namespace
