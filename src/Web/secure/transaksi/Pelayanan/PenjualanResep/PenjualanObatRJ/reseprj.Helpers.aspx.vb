' Helpers for the reseprj page that look up records by the codes typed or selected on the form and
' copy the results into labels, text boxes and page fields. Each lookup follows one pattern:
' create a business object, set its key, call SelectOne (or SelectForInfoReg/SelectForHarga), then
' fill the controls from the loaded properties when a row exists, or clear them when none does.
' HitungHasil and the two _HitungEmbalace methods compute quantities and prices from the
' add-new-row inputs. _OpenRegistrasi chains into _OpenDokter, and _OpenNocm and _SaveNocm share
' one label-text convention for the kdseks field. IsPosting and TutupSementara together decide and
' apply the read-only state of the page.
#Region "Imports"

Imports System
Imports System.Data.SqlTypes

Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

Imports DRAVANIX.Common
Imports DRAVANIX.Medinfras.Web.Common
Imports DRAVANIX.Medinfras.Web.Common.Function
Imports DRAVANIX.Medinfras.Web.Common.Page
Imports DRAVANIX.Medinfras.Web.Common.Constant

Imports DRAVANIX.Common.BusinessRule
Imports DRAVANIX.Common.Factory
Imports DRAVANIX.Common.Library

Imports DRAVANIX.BussinessRules
Imports System.Web.UI.WebControls

#End Region

Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.PenjualanObatRJ
    Partial Public Class reseprj
        Inherits PageBase

#Region "Open, Save, Delete, Void, Posting"

        ''' <summary>
        ''' Sets the unit label and the rbtnKadar/rbtnSatuan choice for the item in the add-new-row
        ''' area. When PanelSubsObat is visible, the substitute code in txtSubsBarang is used
        ''' instead of txtKodeBarang, the same rule HitungHasil follows. If no item is found, only
        ''' chkNonStock is reset and the unit controls keep their previous state.
        ''' </summary>
        Private Sub CekSatuan()
            Using hp As New inventoryItem

                With hp
                    If PanelSubsObat.Visible = True Then
                        .KdBarang = AddNewRow_txtSubsBarang.Text
                    Else
                        .KdBarang = AddNewRow_txtKodeBarang.Text
                    End If

                    If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                        ' The label shows the Satuankc unit when rbtnSatuan is chosen, and
                        ' otherwise the Kdsatuan unit through the Kadar lookup.
                        If AddNewRow_rbtnSatuan.Checked = True Then
                            AddNewRow_Satuan.Text = GetSatuanFromSTDFIELDDT(.Satuankc)
                        Else
                            AddNewRow_Satuan.Text = GetSatKadarFromSTDFIELDDT(.Kdsatuan)
                        End If
                        ' An item with Kadar 0 or a blank Kdsatuan cannot be measured by Kadar, so
                        ' the Kadar option is disabled and the Satuan mode is forced. HitungHasil
                        ' divides by Kadar in that mode, so this also keeps that path from getting
                        ' a zero divisor through the UI.
                        If .Kadar.Value = 0 Or .Kdsatuan.Value.Trim = "" Then
                            AddNewRow_rbtnKadar.Enabled = False
                            AddNewRow_rbtnKadar.Checked = False
                            AddNewRow_rbtnSatuan.Checked = True
                            AddNewRow_Satuan.Text = GetSatuanFromSTDFIELDDT(.Satuankc)
                        Else
                            AddNewRow_rbtnKadar.Enabled = True
                        End If
                        chkNonStock.Checked = .NonStock.Value
                    Else
                        chkNonStock.Checked = False
                    End If
                End With
            End Using
        End Sub
        ''' <summary>
        ''' Computes the stock quantity to deduct (totpotong) and writes it to both AddNewRow_Hasil
        ''' and AddNewRow_txtQtyDitagih. The amount is jumlah × jumlahr in Satuan mode, or that
        ''' product divided by the item's Kadar otherwise. Items with Potong = 2 have their
        ''' fractional part mapped through KonversiPotongStock, and all other items are rounded up
        ''' to the next whole number.
        ''' </summary>
        Private Sub HitungHasil()
            Dim totpotong As Double
            Dim yangdipotong As Double
            Dim kadar As Double
            Dim jumlah As Double
            Dim jumlahr As Double

            Dim JumObatString As String = AddNewRow_txtJumlahObat.Text.Trim
            ' txtJumlahObat may hold a plain number or a fraction "a/b". For "3/4": indextanda =
            ' 1, indexakhir = 3, strAntar = "3", strAkhir = Substring(2, 1) = "4", so jumlah =
            ' 0.75.
            Dim indextanda As Integer = JumObatString.IndexOf("/")
            Dim indexakhir As Integer = JumObatString.Length
            Dim strAntar As String
            Dim strAkhir As String
            If indextanda = -1 Then
                jumlah = CDbl(AddNewRow_txtJumlahObat.Text)
            Else
                strAntar = JumObatString.Substring(0, indextanda)
                strAkhir = (JumObatString.Substring(indextanda + 1, ((indexakhir - indextanda) - 1)))
                jumlah = CDbl(strAntar) / CDbl(strAkhir)
            End If

            ' An empty or zero txtJumlahR counts as 1. OrElse matters here because it keeps the
            ' numeric comparison from running on an empty string.
            If AddNewRow_txtJumlahR.Text.Trim = "" OrElse AddNewRow_txtJumlahR.Text = 0 Then
                jumlahr = 1
            Else
                jumlahr = CDbl(AddNewRow_txtJumlahR.Text)
            End If

            Using hp As New inventoryItem
                With hp
                    If PanelSubsObat.Visible = True Then
                        .KdBarang = Trim(AddNewRow_txtSubsBarang.Text)
                    Else
                        .KdBarang = Trim(AddNewRow_txtKodeBarang.Text)
                    End If
                    If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                        yangdipotong = .Potong.Value
                        kadar = .Kadar.Value
                        ' Potong = 2: the total is split into a whole part and a two-decimal
                        ' fraction. The fraction is then looked up in KonversiPotongStock, and the
                        ' mapped Potong value is added back to the whole part.
                        If yangdipotong = 2 Then
                            Dim tot As Double = 0
                            If AddNewRow_rbtnSatuan.Checked = True Then
                                tot = jumlah * jumlahr
                                ' Example: tot = 1.5 formats as "1.50", Right(…, 3) = ".50",
                                ' penentuzona = "0.50", dec = 1.50 − 0.50 = 1 and bagiantot =
                                ' 0.50. If a conversion row exists for 0.50, totpotong = 1 +
                                ' obj.Potong. If not, the unrounded tot is kept.
                                Dim totformat As String = Format(tot, "#,##0.00")
                                Dim penentuzona As String = "0" & Right(totformat.Trim, 3)
                                Dim dec As Decimal = CType(totformat, Decimal) - CType(penentuzona, Decimal)
                                Dim bagiantot As Decimal = CType(penentuzona, Decimal)

                                Using obj As New KonversiPotongStock
                                    obj.Param = bagiantot
                                    If obj.SelectOne_Value.Rows.Count > 0 Then
                                        totpotong = dec + obj.Potong
                                    Else
                                        totpotong = tot
                                    End If
                                End Using
                            Else
                                ' Same split as the Satuan branch, applied to the quantity after
                                ' it is divided by Kadar.
                                tot = jumlah * jumlahr / kadar
                                Dim totformat As String = Format(tot, "#,##0.00")
                                Dim penentuzona As String = "0" & Right(totformat.Trim, 3)
                                Dim dec As Decimal = CType(totformat, Decimal) - CType(penentuzona, Decimal)
                                Dim bagiantot As Decimal = CType(penentuzona, Decimal)
                                Using obj As New KonversiPotongStock
                                    obj.Param = bagiantot
                                    If obj.SelectOne_Value.Rows.Count > 0 Then
                                        totpotong = dec + obj.Potong
                                    Else
                                        totpotong = tot
                                    End If
                                End Using
                            End If
                        Else
                            ' All other Potong values round up to a whole unit, so 1.5 gives
                            ' Int(1.5) + 1 = 2 and an exact 2 stays 2.
                            If AddNewRow_rbtnSatuan.Checked = True Then
                                If Int(jumlah * jumlahr) = jumlah * jumlahr Then
                                    totpotong = jumlah * jumlahr
                                Else
                                    totpotong = Int(jumlah * jumlahr) + 1
                                End If
                            Else
                                If Int(jumlah * jumlahr / kadar) = jumlah * jumlahr / kadar Then
                                    totpotong = jumlah * jumlahr / kadar
                                Else
                                    totpotong = Int(jumlah * jumlahr / kadar) + 1
                                End If
                            End If
                        End If
                    Else
                        ' An unknown item code produces a quantity of 0 rather than an error.
                        totpotong = 0
                    End If

                End With
            End Using
            AddNewRow_Hasil.Text = Format(totpotong, "#,##0.00")
            AddNewRow_txtQtyDitagih.Text = Format(totpotong, "#,##0.00")
        End Sub
        ''' <summary>
        ''' Shows the name of the warehouse in txtKodeGudang. An unknown code blanks the name but
        ''' leaves the typed code in place.
        ''' </summary>
        Private Sub _OpenGudang()

            Using hp As New gudang

                With hp
                    .KdGudang = Trim(txtKodeGudang.Text)
                    If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                        lblNamaGudang.Text = Trim(.NmGudang.Value)
                    Else
                        lblNamaGudang.Text = String.Empty
                    End If

                End With
            End Using

        End Sub
        ''' <summary>
        ''' Fills lblNamaDokter from txtKodeDokter. Unlike _OpenGudang, an unknown code also clears
        ''' the code box, so an invalid doctor code never stays on the form.
        ''' </summary>
        Private Sub _OpenDokter()
            Using hp As New Dokter
                With hp
                    .Kode = Trim(txtKodeDokter.Text)
                    If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                        lblNamaDokter.Text = Trim(.Nama.Value)
                    Else
                        txtKodeDokter.Text = String.Empty
                        lblNamaDokter.Text = String.Empty

                    End If
                End With
            End Using
        End Sub
        ''' <summary>
        ''' Loads the registration in _noreg and fills the patient, payer and company fields. It
        ''' copies KdDokter into txtKodeDokter before it calls _OpenDokter, because _OpenDokter
        ''' reads that box. When nothing is found, every field is cleared and ddlJenisPasien is
        ''' disabled. This method does not re-enable it on a later successful lookup.
        ''' </summary>
        Private Sub _OpenRegistrasi()
            Using hp As New Registrasi
                With hp
                    .noreg = Trim(_noreg.Trim())
                    If .SelectForInfoReg(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                        lblNoRm.Text = Trim(.Norm.Value)
                        ' The info label stacks the full name over the upper-cased company name
                        ' using an HTML line break, so the control must render its text as markup.
                        lbtnNamaPasienInfo.Text = String.Concat(Trim(.Nama.Value), " ", Trim(.Marga.Value), "<br />", Trim(.NmInstansi.Value).ToUpper())
                        lbtnNamaPasien.Text = String.Concat(Trim(.Nama.Value), " ", Trim(.Marga.Value))
                        lbtnAlamat.Text = Trim(.Alamat.Value)
                        lblTelp.Text = Trim(.NoTelepon.Value)
                        lbtnTglLahir.Text = Format(.TglLahir.Value.Date, "dd-MM-yyyy")
                        lblTipeKunjungan.Text = Trim(.TipeKunjungan.Value)
                        lblKdJaminBayar.Text = Trim(.KdJmBayar.Value)
                        lblNmJaminBayar.Text = Trim(.NmJmBayar.Value)
                        lblKodePerusahaan.Text = Trim(.KdPerusahaan.Value)
                        lblPerusahaan.Text = Trim(.NmInstansi.Value).ToUpper()
                        txtKodeDokter.Text = Trim(.KdDokter.Value)
                        txtNoReg.Text = _noreg.Trim()
                        _OpenDokter()
                        txtStatusPasien.Text = .StatusPasien.Value.Trim()
                        txtAlergiPasien.Text = .Alergi.Value.Trim()

                        ' pnlInstansi is shown only when the payer code equals
                        ' HisConfiguration.SetVar_KdJmBayarPerusahaan. Both sides are trimmed
                        ' before they are compared.
                        If lblKdJaminBayar.Text = Trim(HisConfiguration.SetVar_KdJmBayarPerusahaan) Then
                            CommonFunction.ShowPanel(pnlInstansi, True)
                        Else
                            CommonFunction.ShowPanel(pnlInstansi, False)
                        End If

                    Else
                        txtStatusPasien.Text = String.Empty
                        txtAlergiPasien.Text = String.Empty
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
                        txtKodeDokter.Text = String.Empty
                        ddlJenisPasien.Enabled = False
                        txtNoReg.Text = String.Empty

                    End If
                End With
            End Using
        End Sub
        ''' <summary>
        ''' Loads a pasienrj record keyed by both nocm and tahun and fills the patient labels.
        ''' kdseks "L" and "P" become the label texts "LAKI-LAKI" and "PEREMPUAN", and any other
        ''' value leaves the label empty. _SaveNocm reverses exactly these texts, so the two
        ''' mappings must change together.
        ''' </summary>
        Private Sub _OpenNocm(ByVal nocm As String, ByVal tahun As String)
            Using hp As New pasienrj
                With hp
                    .nocm = Trim(nocm)
                    .tahun = Trim(tahun)
                    If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                        lblNoRm.Text = Trim(.nocm.Value)
                        lbtnNamaPasien.Text = String.Concat(Trim(.nama.Value), " ", Trim(.marga.Value))
                        If Trim(.kdseks.Value) = "L" Then
                            lbtnkdseks.Text = "LAKI-LAKI"
                        ElseIf Trim(.kdseks.Value) = "P" Then
                            lbtnkdseks.Text = "PEREMPUAN"
                        Else
                            lbtnkdseks.Text = String.Empty
                        End If
                        lbtnAlamat.Text = Trim(.alamat.Value)
                        lblTelp.Text = Trim(.notelp.Value)
                        lbtnTglLahir.Text = Format(.tgllahir.Value.Date, "dd-MM-yyyy")

                    Else
                        lblNoRm.Text = String.Empty
                        lbtnNamaPasien.Text = String.Empty
                        lbtnkdseks.Text = String.Empty
                        lbtnAlamat.Text = String.Empty
                        lblTelp.Text = String.Empty
                        lbtnTglLahir.Text = String.Empty
                    End If
                End With
            End Using
        End Sub
        ''' <summary>
        ''' Writes the patient labels back to pasienrj. The key is the number in lblNoRm plus the
        ''' year of txtTglReg parsed as dd-MM-yyyy, for example "05-03-2024" → tahun "2024".
        ''' SelectOne only decides between Update and Insert, because every field it loaded is then
        ''' overwritten from the form. Marga is always saved empty, since lbtnNamaPasien already
        ''' holds name and marga joined together.
        ''' </summary>
        Private Sub _SaveNocm()
            Dim hp As New pasienrj
            Dim isDataPatientExist As Boolean = False
            Try
            With hp
                .nocm = Trim(lblNoRm.Text)
                .tahun = Trim(Year(CommonFunction.CDate(txtTglReg.Text, "dd-MM-yyyy")))
                isDataPatientExist = .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0
                .nama = Trim(lbtnNamaPasien.Text)
                .marga = String.Empty
                ' This is the inverse of the mapping in _OpenNocm. Any other label text is saved
                ' as an empty kdseks.
                If lbtnkdseks.Text = "LAKI-LAKI" Then
                    .kdseks = "L"
                ElseIf lbtnkdseks.Text = "PEREMPUAN" Then
                    .kdseks = "P"
                Else
                    .kdseks = ""
                End If

                .alamat = lbtnAlamat.Text
                .notelp = lblTelp.Text
                ' lbtnTglLahir must be in dd-MM-yyyy form, the format the open methods write.
                .tgllahir = CommonFunction.CDate(lbtnTglLahir.Text, "dd-MM-yyyy")
                If isDataPatientExist Then
                    .Update()
                Else
                    .Insert()
                End If
            End With
            Finally
                ' The object is disposed in Finally, so it is released even when the lookup,
                ' Update or Insert throws.
                hp.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' Shows the NmKemasan of the packaging chosen in a dropdown on the given label. It returns
        ''' early when nothing is selected, because SelectedItem is Nothing then.
        ''' </summary>
        Private Sub _OpenKemasan(ByVal obj As DropDownList, ByVal objlbl As Label)
            If IsNothing(obj.SelectedItem) Then Exit Sub
            Using hp As New kemasanHd
                With hp
                    .KdKemasan = Trim(obj.SelectedItem.Value)
                    If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                        objlbl.Text = .NmKemasan.Value
                    Else
                        objlbl.Text = String.Empty
                    End If
                End With
            End Using
        End Sub

        ''' <summary>
        ''' Prices the packaging for the R quantity. An empty quantity is first replaced with "0.00"
        ''' so the numeric conversions below have a value to work with. JenisHarga "1" means unit
        ''' price × quantity, for example 2,500 × 3 = 7,500.00. Any other JenisHarga takes the price
        ''' from the kemasanDt row that SelectForHarga returns for this packaging code and quantity.
        ''' An unknown packaging or no matching row gives "0.00".
        ''' </summary>
        Private Sub _HitungEmbalaceR()
            If Trim(AddNewRow_txtJumlahR.Text) = "" Then AddNewRow_txtJumlahR.Text = "0.00"
            If Trim(AddNewRow_txtJumlahR.Text) = 0 Then
                AddNewRow_lblHargaKemasanR.Text = "0.00"
            End If
            Using hp As New kemasanHd
                With hp
                    ' SelectedItem is used without a Nothing check, so the dropdown needs a
                    ' selection before this runs.
                    .KdKemasan = Trim(AddNewRow_ddlKodeKemasanR.SelectedItem.Value)
                    If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                        If .JenisHarga.Value = "1" Then
                            AddNewRow_lblHargaKemasanR.Text = Format(CType(.HargaSatuan.Value, Double) * CDbl(AddNewRow_txtJumlahR.Text), "#,##0.00")
                        Else
                            Using obj As New kemasanDt
                                With obj
                                    .KdKemas = Trim(AddNewRow_ddlKodeKemasanR.SelectedItem.Value)
                                    .Jumlah = CDbl(AddNewRow_txtJumlahR.Text)
                                    If .SelectForHarga.Rows.Count > 0 Then
                                        AddNewRow_lblHargaKemasanR.Text = Format(.Harga.Value, "#,##0.00")
                                    Else
                                        AddNewRow_lblHargaKemasanR.Text = "0.00"
                                    End If
                                End With
                            End Using
                        End If
                    Else
                        AddNewRow_lblHargaKemasanR.Text = "0.00"
                    End If
                End With
            End Using

        End Sub
        ''' <summary>
        ''' Uses the same pricing rules as _HitungEmbalaceR, applied to the O quantity and dropdown.
        ''' It does not substitute "0.00" for an empty quantity, so txtJumlahO is expected to
        ''' already hold a number.
        ''' </summary>
        Private Sub _HitungEmbalaceO()
            If Trim(AddNewRow_txtJumlahO.Text) = 0 Then
                AddNewRow_lblHargaKemasanO.Text = "0.00"
            End If
            Using hp As New kemasanHd
                With hp
                    .KdKemasan = Trim(AddNewRow_ddlKodeKemasanO.SelectedItem.Value)
                    If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                        If .JenisHarga.Value = "1" Then
                            AddNewRow_lblHargaKemasanO.Text = Format(CType(.HargaSatuan.Value, Double) * CDbl(AddNewRow_txtJumlahO.Text), "#,##0.00")
                        Else
                            Using obj As New kemasanDt
                                With obj
                                    .KdKemas = Trim(AddNewRow_ddlKodeKemasanO.SelectedItem.Value)
                                    .Jumlah = CDbl(AddNewRow_txtJumlahO.Text)
                                    If .SelectForHarga.Rows.Count > 0 Then
                                        AddNewRow_lblHargaKemasanO.Text = Format(.Harga.Value, "#,##0.00")
                                    Else
                                        AddNewRow_lblHargaKemasanO.Text = "0.00"
                                    End If
                                End With
                            End Using
                        End If
                    Else
                        AddNewRow_lblHargaKemasanO.Text = "0.00"
                    End If
                End With
            End Using
        End Sub

        ''' <summary>
        ''' Stores the company's _jaminobatrj and _jmdiscobatrj values in page fields for later use.
        ''' If the company is not found, both fields keep whatever values they already had.
        ''' </summary>
        Public Sub GetCoverageByCompany(ByVal kdinstansi As String)
            Using hp As New Instansi

                With hp
                    .Kdinstansi = Trim(kdinstansi)
                    If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                        _jaminobatrj = .Jaminobatrj.Value
                        _jmdiscobatrj = .Jmdiscobatrj.Value
                    End If
                End With
            End Using
        End Sub
        ''' <summary>
        ''' Writes the upper-cased name of the company whose code is in txt into lbl, or an empty
        ''' string when the code is unknown.
        ''' </summary>
        Private Sub _OpenInstansi(ByVal txt As TextBox, ByVal lbl As TextBox)
            Using hp As New Instansi
                With hp
                    .Kdinstansi = Trim(txt.Text)
                    If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                        lbl.Text = Trim(.Nminstansi.Value).ToUpper()

                    Else
                        lbl.Text = String.Empty

                    End If
                End With
            End Using
        End Sub

#End Region

#Region "toolbar save, new, draft, delete, approve, void"
        ''' <summary>
        ''' Fills ddlPoliklinik through the shared CommonFunction helper.
        ''' </summary>
        Private Sub LoadPoliklinik()
            CommonFunction.SetDropDownLisToPoli(ddlPoliklinik, False)
        End Sub
        ''' <summary>
        ''' Fills ddlPMedis through the shared CommonFunction helper. The flag passed here differs
        ''' from the one LoadPoliklinik passes.
        ''' </summary>
        Private Sub LoadPMedis()
            CommonFunction.SetDropDownLisToPMedis(ddlPMedis, True)
        End Sub


        ''' <summary>
        ''' Reads the Posting flag of the record in txtNoResep. An unknown or empty number counts as
        ''' not posted.
        ''' </summary>
        Private Function IsPosting() As Boolean
            Dim isPost As Boolean = False
            Using hp As New resepHd
                With hp
                    .Noresep = txtNoResep.Text.Trim
                    If .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                        isPost = .Posting.Value
                    End If
                End With
            End Using
            Return isPost
        End Function

        ''' <summary>
        ''' Locks the page after posting. It disables recalculation and adding rows, hides the first
        ''' two grid columns and shows pnlPosting. Among these four toolbar buttons only Void
        ''' remains visible, so Void is the one action still offered here.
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
#End Region

#Region "Button Add New Row Bahan"

        ''' <summary>
        ''' Handles this button entirely through CetakEtiket.
        ''' </summary>
        Private Sub btnObatDalamLuar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnObatDalamLuar.Click
            CetakEtiket()
        End Sub


#End Region

    End Class
End Namespace
