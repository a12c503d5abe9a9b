' Page helpers for inpatient prescription entry that look up master and transaction records and
' copy their fields into the page's controls. Most helpers follow one pattern: create a
' business-rule object, set its key from a text box or argument, call a select method, copy
' columns on a hit or reset the controls on a miss, then dispose the object. HitungHasil turns the
' entered dose, the R count and the item's Potong and Kadar values into the quantity for a new
' row. _SaveNocm reads back the labels that _OpenNocm or _OpenRegistrasiRI filled, so one of them
' must run first.
#Region "Imports"

Imports DRAVANIX.BussinessRules
Imports System.Data
Imports Microsoft.VisualBasic
Imports Telerik.Web.UI
Imports DRAVANIX.Common
Imports DRAVANIX.SystemFrameWork


#End Region

Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.PenjualanObatRI
    Partial Public Class resepri
        Inherits PageBase

#Region " Additional Utilities "

        ''' <summary>
        ''' Fills the item's Kadar, unit code, Satuankc and Potong labels. A code with no current
        ''' record resets the numeric labels to "0" and the unit labels to empty, so later parsing
        ''' of these labels still gets a number.
        ''' </summary>
        Private Sub _KadarObat(ByVal kdbarang As String)
            Dim ObjReadOnly As New BussinessRules.inventoryItem
            With ObjReadOnly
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
            ObjReadOnly.Dispose() : ObjReadOnly = Nothing
        End Sub

        ''' <summary>
        ''' The item code comes from the substitute-item box while PanelSubsObat is visible,
        ''' otherwise from the main item box; HitungHasil picks the code the same way.
        ''' </summary>
        Private Sub CekSatuan()
            Dim ObjReadOnly As New BussinessRules.inventoryItem
            With ObjReadOnly
                If PanelSubsObat.Visible = True Then
                    .KdBarang = AddNewRow_txtSubsBarang.Text
                Else
                    .KdBarang = AddNewRow_txtKodeBarang.Text
                End If

                If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    ' The unit label follows the selected radio button: the Satuankc unit when
                    ' counting by unit, otherwise the Kadar unit.
                    If Me.AddNewRow_rbtnSatuan.Checked Then
                        AddNewRow_Satuan.Text = GetSatuanFromSTDFIELDDT(.Satuankc)
                    Else
                        AddNewRow_Satuan.Text = GetSatKadarFromSTDFIELDDT(.Kdsatuan)
                    End If
                    ' The Kadar option is turned off when the item has no strength or no strength
                    ' unit, because HitungHasil divides by Kadar on that path.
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
            ObjReadOnly.Dispose() : ObjReadOnly = Nothing
        End Sub

        Private Sub _cekStock()



        End Sub

        ''' <summary>
        ''' Works out the quantity for a new row from the dose text, the R count and the item
        ''' record, and writes it to both the result box and the billed-quantity box.
        ''' </summary>
        Private Sub HitungHasil()
            Dim HasilHitung As Double
            Dim kadarHitung As Double

            Dim ss As String
            ss = AddNewRow_txtJumlahObat.Text.Trim
            Dim iStartPosition As Integer
            Dim ilength As Integer
            iStartPosition = ss.IndexOf("/")
            ilength = ss.Length
            Dim num1 As Double
            Dim num2 As Double
            Dim PBT As Double
            ' A dose written as a fraction is split at the first slash, e.g. "1/2" gives numerator
            ' "1", denominator "2" and PBT 0.5. Text that is not numeric makes CDbl raise an
            ' exception.
            If iStartPosition <> -1 Then
                Dim pembilang As String
                Dim penyebut As String
                pembilang = ss.Substring(0, iStartPosition)
                penyebut = ss.Substring(iStartPosition + 1, ilength - iStartPosition - 1)
                PBT = CDbl(pembilang) / CDbl(penyebut)
            Else
                PBT = CDbl(AddNewRow_txtJumlahObat.Text)
            End If

            ' A blank or zero R count is treated as 1, so the dose is used once.
            If AddNewRow_txtJumlahR.Text.Trim = "" OrElse CDbl(AddNewRow_txtJumlahR.Text) = 0 Then
                num2 = 1
            Else
                num2 = CDbl(AddNewRow_txtJumlahR.Text)
            End If


            Dim ObjReadOnly As New BussinessRules.inventoryItem
            With ObjReadOnly
                If PanelSubsObat.Visible = True Then
                    .KdBarang = Trim(AddNewRow_txtSubsBarang.Text)
                Else
                    .KdBarang = Trim(AddNewRow_txtKodeBarang.Text)
                End If
                ' An item code with no current record yields a result of 0.
                If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    num1 = .Potong.Value
                    kadarHitung = .Kadar.Value

                    ' A Potong of 2 sends the total through the KonversiPotongStock table. Any
                    ' other value rounds the total up to the next whole number.
                    If num1 = 2 Then
                        Dim pot As Double
                        pot = 0
                        If Me.AddNewRow_rbtnSatuan.Checked = True Then
                            ' Example: dose 1/2 and R 3 give pot 1.5, formatted "1.50". The last
                            ' three characters give Angka2 "0.50" and Angka1 1.00. If the table
                            ' has a row for 0.50, the result is 1.00 plus that row's Potong;
                            ' otherwise it stays 1.5.
                            pot = PBT * num2
                            Dim convert As String = Format(pot, "#,##0.00")
                            Dim Angka2 As String = "0" + Right(convert.Trim, 3)

                            Dim Angka1 As Decimal = CDec(convert) - CDec(Angka2)

                            Dim QtyBuang As Decimal = CDec(Angka2)

                            Dim konpot As New KonversiPotongStock
                            With konpot
                                .Param = QtyBuang
                                If .SelectOne_Value().Rows.Count > 0 Then
                                    HasilHitung = Angka1 + CDec(.Potong)
                                Else
                                    HasilHitung = pot
                                End If
                            End With
                            konpot.Dispose() : konpot = Nothing
                        Else
                            ' Same conversion as the unit branch, but the total is first divided
                            ' by the item's Kadar to turn a strength amount into a count of units.
                            pot = PBT * num2 / kadarHitung

                            Dim convert As String = Format(pot, "#,##0.00")
                            Dim Angka2 As String = "0" + Right(convert.Trim, 3)
                            Dim Angka1 As Decimal = CDec(convert) - CDec(Angka2)
                            Dim QtyBuang As Decimal = CDec(Angka2)

                            Dim konpot As New KonversiPotongStock
                            With konpot
                                .Param = QtyBuang
                                If .SelectOne_Value().Rows.Count > 0 Then
                                    HasilHitung = Angka1 + CDec(.Potong)
                                Else
                                    HasilHitung = pot
                                End If
                            End With
                            konpot.Dispose() : konpot = Nothing

                        End If
                    Else
                        If Me.AddNewRow_rbtnSatuan.Checked = True Then
                            ' Round up: 1.5 becomes 2, while an exact 3 stays 3.
                            If Int(PBT * num2) = PBT * num2 Then
                                HasilHitung = PBT * num2
                            Else
                                HasilHitung = Int(PBT * num2) + 1
                            End If

                        Else
                            ' Same round-up after dividing by Kadar, e.g. 0.5 × 3 / 0.25 = 6 stays
                            ' 6, while 0.5 × 3 / 0.4 = 3.75 becomes 4.
                            If Int(PBT * num2 / kadarHitung) = PBT * num2 / kadarHitung Then
                                HasilHitung = PBT * num2 / kadarHitung
                            Else
                                HasilHitung = Int(PBT * num2 / kadarHitung) + 1
                            End If

                        End If
                    End If

                Else
                    HasilHitung = 0
                End If
            End With
            ObjReadOnly.Dispose() : ObjReadOnly = Nothing

            ' The billed quantity starts equal to the computed quantity. Clearing lblError removes
            ' any message left by an earlier failed attempt.
            AddNewRow_Hasil.Text = Format(HasilHitung, "#,##0.00")
            AddNewRow_txtQtyDitagih.Text = Format(HasilHitung, "#,##0.00")
            lblError.Text = String.Empty
        End Sub


        ''' <summary>
        ''' Shows the warehouse name for the code in txtKodeGudang, or clears it when the code is
        ''' not found.
        ''' </summary>
        Private Sub _OpenGudang()
            Dim ObjReadOnly As New BussinessRules.gudang
            With ObjReadOnly
                .KdGudang = Trim(txtKodeGudang.Text)
                If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    lblNamaGudang.Text = Trim(.NmGudang.Value)
                Else
                    lblNamaGudang.Text = String.Empty
                End If
            End With
            ObjReadOnly.Dispose() : ObjReadOnly = Nothing
        End Sub

        ''' <summary>
        ''' Shows the doctor name for txtKodeDokter. _OpenRegistrasiRI calls this after it copies
        ''' the registration's doctor code.
        ''' </summary>
        Private Sub _OpenDokter()
            Dim ObjReadOnly As New BussinessRules.Dokter
            With ObjReadOnly
                .Kode = Trim(txtKodeDokter.Text)
                If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    lblNamaDokter.Text = Trim(.Nama.Value)
                Else
                    lblNamaDokter.Text = String.Empty
                End If
            End With
            ObjReadOnly.Dispose() : ObjReadOnly = Nothing
        End Sub

        ''' <summary>
        ''' An existing detail row for this prescription number supplies its form number. Otherwise
        ''' a new number is requested for the date in txtTanggal, with the prefix read from the
        ''' "prefixRFM" setting ("FM_" when the setting is absent).
        ''' </summary>
        Private Sub _OpenNomorfm()
            Dim ObjReadOnly As New BussinessRules.ResepRiDt
            Dim SetVar As New DRAVANIX.Common.SetVar
            With ObjReadOnly
                .Noresep = Me.txtNoResep.Text
                If .SelectByNoResep(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    txtNoBuktiResep.Text = Trim(.Nomorfm.Value)
                Else
                    Dim objk As New BussinessRules.ResepRiDt
                    Dim nomorfm As String = ""
                    With objk
                        nomorfm = .GetNomorFm(CDate(txtTanggal.Text), SetVar.GetValue("prefixRFM", "FM_").Trim()).Value
                    End With
                    objk.Dispose() : objk = Nothing
                    txtNoBuktiResep.Text = Trim(nomorfm)
                End If
            End With
            ObjReadOnly.Dispose() : ObjReadOnly = Nothing
        End Sub

        ''' <summary>
        ''' Returns the main form number for the prescription in txtNoResep, or an empty string when
        ''' the select finds no row.
        ''' </summary>
        Private Function _OpenNomorfmUtama() As String
            Dim ObjReadOnly As New BussinessRules.ResepRiDt
            Dim strNomorfm As String
            With ObjReadOnly
                .Noresep = Me.txtNoResep.Text.Trim()
                If .SelectNomorfmUtama_ByNoResep().Rows.Count > 0 Then
                    strNomorfm = .Nomorfm.Value.Trim()
                Else
                    strNomorfm = String.Empty
                End If
            End With
            ObjReadOnly.Dispose() : ObjReadOnly = Nothing
            Return strNomorfm
        End Function

        ''' <summary>
        ''' Loads the inpatient registration for txtNoReg and fills the patient, room, class, payer
        ''' and charge fields. The toolbar is refreshed afterwards whether or not a registration is
        ''' found.
        ''' </summary>
        Private Sub _OpenRegistrasiRI()
            Dim objRegistrasiRI As New BussinessRules.resepri
            With objRegistrasiRI
                .NoReg = Trim(txtNoReg.Text)
                If .GetPatientRIDataByNoreg(Trim(txtNoReg.Text)).Rows.Count > 0 Then
                    Me.lblNoRm.Text = Trim(.NoRM.Value)

                    ' The info link stacks name with surname, doctor and company on separate lines
                    ' through HTML breaks, while lbtnNamaPasien holds only the name and surname.
                    lbtnNamaPasienInfo.Text = Trim(.Nama.Value) + " " + Trim(.Marga.Value) + "<br />" + Trim(.NmDokter.Value) + "<br />" + Trim(.NmPerusahaan.Value)
                    Me.lbtnNamaPasien.Text = Trim(.Nama.Value) + " " + Trim(.Marga.Value)

                    ' The sex code is compared in upper case. The label texts written here are
                    ' among the ones _SaveNocm maps back to a code.
                    Select Case Trim(.KdSeks.Value.ToUpper)
                        Case "L" : Me.lblJenisKelamin.Text = "Laki - laki"
                        Case "P" : Me.lblJenisKelamin.Text = "Perempuan"
                        Case Else : Me.lblJenisKelamin.Text = String.Empty
                    End Select

                    Me.lbtnAlamat.Text = Trim(.Alamat.Value)
                    Me.lblTelp.Text = Trim(.Telp.Value)
                    Me.lbtnTglLahir.Text = Format(.TgLahir.Value.Date, "dd-MM-yyyy")
                    Me.lblKodePerusahaan.Text = Trim(.KdPerusahaan.Value.ToUpper)
                    Me.lblPerusahaan.Text = Trim(.NmPerusahaan.Value)

                    Me.lblKdRuang.Text = Trim(.KdRuang.Value)
                    Me.lblNmRuang.Text = Trim(.NmRuang.Value)

                    Me.lblKdTipeP.Text = Trim(.KdJmBayar.Value)
                    Me.lblNmTipeP.Text = Trim(.NmJmBayar.Value)

                    Me.lblKdKelas.Text = Trim(.KdKelas.Value)
                    Me.lblNmKelas.Text = Trim(.NmKelas.Value)

                    Me.lblKdJTKelas.Text = Trim(.kdjtkelas.Value)

                    Me.lblNoTT.Text = Trim(.NoTT.Value)

                    Me.lblKdCharge.Text = Trim(.KdCharge.Value)
                    Me.lblNmCharge.Text = Trim(.NmCharge.Value)
                    Me.txtAlergiPasien.Text = .Alergi.Value.Trim
                    Me.txtStatusPasien.Text = .StatusPasien.Value.Trim
                    Me.txtKodeDokter.Text = Trim(.KdDokter.Value)

                    _OpenDokter()

                    ' The company panel is shown only when the registration's payment type equals
                    ' the configured company payment type.
                    If lblKdTipeP.Text.Trim = Trim(HisConfiguration.SetVar_KdJmBayarPerusahaan) Then
                        CommonFunction.ShowPanel(pnlInstansi, True)
                    Else
                        CommonFunction.ShowPanel(pnlInstansi, False)
                    End If
                Else
                    ' A missing registration clears the displayed fields. The allergy and status
                    ' boxes and the doctor name label are not cleared here.
                    Me.lbtnNamaPasienInfo.Text = String.Empty
                    Me.lblNoRm.Text = String.Empty
                    Me.lbtnNamaPasien.Text = String.Empty
                    Me.lblJenisKelamin.Text = String.Empty
                    Me.lbtnAlamat.Text = String.Empty
                    Me.lblTelp.Text = String.Empty
                    Me.lbtnTglLahir.Text = String.Empty
                    Me.lblKodePerusahaan.Text = String.Empty
                    Me.lblPerusahaan.Text = String.Empty
                    Me.lblKdRuang.Text = String.Empty
                    Me.lblNmRuang.Text = String.Empty

                    Me.lblKdTipeP.Text = String.Empty
                    Me.lblNmTipeP.Text = String.Empty

                    Me.lblKdKelas.Text = String.Empty
                    Me.lblNmKelas.Text = String.Empty

                    Me.lblKdJTKelas.Text = String.Empty

                    Me.lblNoTT.Text = String.Empty

                    Me.lblKdCharge.Text = String.Empty
                    Me.lblNmCharge.Text = String.Empty
                    Me.lblPerusahaan.Text = String.Empty
                    Me.txtKodeDokter.Text = String.Empty

                End If
            End With
            objRegistrasiRI.Dispose() : objRegistrasiRI = Nothing
            _initToolbarAfterOpen()
        End Sub

        ''' <summary>
        ''' Fills the patient labels from the patient master for the given record number. Unlike
        ''' _OpenRegistrasiRI it compares the sex code without upper-casing and writes upper-case
        ''' labels, which _SaveNocm also accepts.
        ''' </summary>
        Private Sub _OpenNocm(ByVal nocm As String)
            Dim ObjReadOnly As New BussinessRules.Pasien
            With ObjReadOnly
                .Norm = Trim(nocm)
                If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    Me.lblNoRm.Text = Trim(.Norm.Value)
                    Me.lbtnNamaPasien.Text = Trim(.Nama.Value) + " " + Trim(.Marga.Value)

                    If Trim(.kdseks.Value) = "L" Then
                        Me.lblJenisKelamin.Text = "LAKI-LAKI"
                    ElseIf Trim(.kdseks.Value) = "P" Then
                        Me.lblJenisKelamin.Text = "PEREMPUAN"
                    Else
                        Me.lblJenisKelamin.Text = String.Empty
                    End If
                    Me.lbtnAlamat.Text = Trim(.jalan.Value)
                    Me.lblTelp.Text = Trim(.notelepon.Value)
                    Me.lbtnTglLahir.Text = Format(.TglLahir.Value.Date, "dd-MM-yyyy")
                Else
                    Me.lblNoRm.Text = String.Empty
                    Me.lbtnNamaPasien.Text = String.Empty
                    Me.lblJenisKelamin.Text = String.Empty
                    Me.lbtnAlamat.Text = String.Empty
                    Me.lblTelp.Text = String.Empty
                    Me.lbtnTglLahir.Text = String.Empty

                End If
            End With
            ObjReadOnly.Dispose() : ObjReadOnly = Nothing
        End Sub

        ''' <summary>
        ''' Writes the displayed patient into the inpatient patient table keyed by lblNoRm, updating
        ''' an existing row or inserting a new one.
        ''' </summary>
        Private Sub _SaveNocm()

            Dim isDataPatientRIExist As Boolean
            Dim objPsnri As New BussinessRules.pasienri
            isDataPatientRIExist = False
            With objPsnri
                .nocm = Trim(lblNoRm.Text)

                If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    isDataPatientRIExist = True
                Else
                    isDataPatientRIExist = False
                End If

                .nama = Trim(lbtnNamaPasien.Text)
                ' The surname stays empty because lbtnNamaPasien already holds name and surname
                ' together.
                .marga = String.Empty

                ' The labels written by _OpenNocm and _OpenRegistrasiRI map back to a sex code. Any other
                ' label text saves an empty code.
                If lblJenisKelamin.Text = "LAKI-LAKI" Or lblJenisKelamin.Text = "Laki - laki" Then
                    .kdseks = "L"
                ElseIf lblJenisKelamin.Text = "PEREMPUAN" Or lblJenisKelamin.Text = "Perempuan" Then
                    .kdseks = "P"
                Else
                    .kdseks = ""
                End If
                .alamat = lbtnAlamat.Text
                .notelp = lblTelp.Text
                ' The birth date is parsed with the same dd-MM-yyyy pattern the open methods use
                ' when they write the label.
                .tgllahir = CommonFunction.CDate(lbtnTglLahir.Text, "dd-MM-yyyy")

                If isDataPatientRIExist = True Then
                    .Update()
                Else
                    .Insert()
                End If
            End With
            objPsnri.Dispose() : objPsnri = Nothing
        End Sub


        ''' <summary>
        ''' Puts the name of the package selected in the given list into the given label. With
        ''' nothing selected it returns at once and leaves the label unchanged.
        ''' </summary>
        Private Sub _OpenKemasan(ByVal obj As System.Web.UI.WebControls.DropDownList, ByVal objlbl As System.Web.UI.WebControls.Label)
            If IsNothing(obj.SelectedItem) Then Return
            Dim ObjReadOnly As New BussinessRules.kemasanHd
            With ObjReadOnly
                .KdKemasan = Trim(obj.SelectedItem.Value)
                If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    objlbl.Text = .NmKemasan.Value
                Else
                    objlbl.Text = String.Empty
                End If
            End With
            ObjReadOnly.Dispose() : ObjReadOnly = Nothing
        End Sub

        ''' <summary>
        ''' Works out the R packaging fee for the selected package and the patient's company from
        ''' the R count.
        ''' </summary>
        Private Sub _HitungEmbalaceRAsKes()
            If Not IsNumeric(Trim(AddNewRow_txtJumlahR.Text)) Then
                AddNewRow_lblHargaKemasanR.Text = "0.00"
                Return
            End If
            ' A zero count sets the fee to "0.00" but does not return, so the lookups below may
            ' still overwrite it.
            If Trim(AddNewRow_txtJumlahR.Text) = 0 Then
                AddNewRow_lblHargaKemasanR.Text = "0.00"
            End If

            Dim UangR As New BussinessRules.UangR
            With UangR
                .KdKemasan = AddNewRow_ddlKodeKemasanR.SelectedItem.Value.Trim
                .KdInstansi = lblKodePerusahaan.Text.Trim

                ' The base R fee goes into AddNewRow_lblUangR only when a row is found. Otherwise
                ' the label keeps its earlier value, which the non-cumulative branch below then
                ' reads.
                If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    AddNewRow_lblUangR.Text = Format(System.Convert.ToDouble(.UangR.Value), "#,##0.00")
                End If
            End With

            Dim UangRDt As New BussinessRules.UangRDt
            With UangRDt
                .KdKemasan = AddNewRow_ddlKodeKemasanR.SelectedItem.Value.Trim
                .KdInstansi = lblKodePerusahaan.Text.Trim
                If .SelectByKdKemasNKdInstansi().Rows.Count > 0 Then
                    ' For a cumulative tariff, the fee is the price of the range row that matches
                    ' the R count.
                    If .Komulatif.Value Then
                        .KdKemas = AddNewRow_ddlKodeKemasanR.SelectedItem.Value.Trim
                        .Nilai = CDbl(AddNewRow_txtJumlahR.Text)
                        If .CekRange.Rows.Count > 0 Then
                            AddNewRow_lblHargaKemasanR.Text = Format(System.Convert.ToDouble(.Harga.Value), "#,##0.00")
                        End If
                    Else
                        ' Otherwise the fee is the base fee plus the unit price times the count,
                        ' e.g. base 1,000 and price 500 with R 3 give 2,500.00.
                        AddNewRow_lblHargaKemasanR.Text = Format(CDbl(AddNewRow_lblUangR.Text) + (CDbl(.Harga.Value) * CDbl(AddNewRow_txtJumlahR.Text)), "#,##0.00")
                    End If
                End If
            End With
            UangR.Dispose() : UangR = Nothing
            UangRDt.Dispose() : UangRDt = Nothing
        End Sub

#End Region

    End Class
End Namespace
