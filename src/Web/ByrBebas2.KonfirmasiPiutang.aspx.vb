Imports DRAVANIX.Common
Imports DRAVANIX.SystemFrameWork
Imports DRAVANIX.BussinessRules

Namespace Web
Partial Public Class byrBebas2
    Inherits PageBase

    ''' <summary>
    ''' Saves the payment for the prescription. Up to three payment records are written through one
    ''' byrBebas object, in a fixed order: the cashier receipt, then the patient receivable, then
    ''' the company receivable. Each is written only when its amount is above zero. Afterwards the
    ''' page reloads through _Open from the payment number left in txtNobayar.
    ''' </summary>
    Private Sub btnYesPiutang_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnYesPiutang.Click
        Dim jnRsp As String = txtJnResep.Text.Trim()
        Dim objbyrbebas As New byrBebas
        ' The posting check uses the prescription number as typed, untrimmed, and the object is
        ' disposed right after because only this answer is needed.
        Dim istransaksiposting As Boolean = objbyrbebas.IsFMBebasPosting(txtNoResep.Text)
        objbyrbebas.Dispose()
        If (istransaksiposting = False) Then
            ' Without posting nothing is saved, and _ShowKonfirmasiPiutang is not called on this
            ' path.
            CommonFunction.MsgBox(Me, "Maaf anda belum melakukan posting di transaksi resep")

        Else
            Dim bayar1 As Decimal
            Dim bayar2 As Decimal
            Dim bayar3 As Decimal
            Dim bayar4 As Decimal
            Dim bayar5 As Decimal
            Dim selisih As Decimal
            Dim pembulatan As Decimal
            Dim FeeKartu1 As Decimal
            Dim FeeKartu2 As Decimal
            Dim FeeKartu3 As Decimal
            Dim FeeKartu4 As Decimal
            Dim CoverageLimit As Decimal
            Dim FDiskon As Decimal
            Dim totalSetelahPembulatan As Decimal
            Dim PiutangPasien As Decimal
            Dim PiutangPerusahaan As Decimal

            Dim TotalBayarVocuher As Decimal

            bayar1 = 0
            ' Each amount follows the same pattern. A value IsNumeric accepts is converted to
            ' Decimal on assignment, and anything else, including an empty box, becomes 0. Under a
            ' culture using comma grouping, "12,500.00" gives 12500 and "abc" gives 0.
            bayar1 = IIf(IsNumeric(txtTotalPembayaranCash.Text), txtTotalPembayaranCash.Text, 0)

            bayar2 = 0
            bayar2 = IIf(IsNumeric(txtTotalBayarKartu1.Text), txtTotalBayarKartu1.Text, 0)

            bayar3 = 0
            bayar3 = IIf(IsNumeric(txtTotalBayarKartu2.Text), txtTotalBayarKartu2.Text, 0)

            bayar4 = 0
            bayar4 = IIf(IsNumeric(txtTotalBayarKartu3.Text), txtTotalBayarKartu3.Text, 0)

            bayar5 = 0
            bayar5 = IIf(IsNumeric(txtTotalBayarKartu4.Text), txtTotalBayarKartu4.Text, 0)

            TotalBayarVocuher = IIf(IsNumeric(txtTotalBayarVoucher.Text), txtTotalBayarVoucher.Text, 0)

            selisih = 0
            ' Change, rounding and final total are read from the raw form post instead of the
            ' control's Text. Each is written back formatted, so a posted 1500 shows as 1,500.00.
            selisih = IIf(IsNumeric(Request.Form(txtTotalKembalian.UniqueID)), Request.Form(txtTotalKembalian.UniqueID), 0)
            txtTotalKembalian.Text = Format(selisih, "#,##0.00")

            FeeKartu1 = 0
            FeeKartu1 = IIf(IsNumeric(txtFeeKartu1.Text), txtFeeKartu1.Text, 0)

            FeeKartu2 = 0
            FeeKartu2 = IIf(IsNumeric(txtFeeKartu2.Text), txtFeeKartu2.Text, 0)

            FeeKartu3 = 0
            FeeKartu3 = IIf(IsNumeric(txtFeeKartu3.Text), txtFeeKartu3.Text, 0)

            FeeKartu4 = 0
            FeeKartu4 = IIf(IsNumeric(txtFeeKartu4.Text), txtFeeKartu4.Text, 0)

            CoverageLimit = 0
            CoverageLimit = IIf(IsNumeric(txtCoverageLimit.Text), txtCoverageLimit.Text, 0)

            'Nilai Diskon
            FDiskon = 0
            FDiskon = IIf(IsNumeric(txtDiskon.Text), txtDiskon.Text, 0)

            pembulatan = 0
            pembulatan = IIf(IsNumeric(Request.Form(txtPembayaranPasien_NominalPembulatan.UniqueID)), Request.Form(txtPembayaranPasien_NominalPembulatan.UniqueID), 0)
            txtPembayaranPasien_NominalPembulatan.Text = Format(pembulatan, "#,##0.00")

            totalSetelahPembulatan = 0
            totalSetelahPembulatan = IIf(IsNumeric(Request.Form(txtPembayaranPasien_Akhir.UniqueID)), Request.Form(txtPembayaranPasien_Akhir.UniqueID), 0)
            txtPembayaranPasien_Akhir.Text = Format(totalSetelahPembulatan, "#,##0.00")

            ''Nilai Piutang Pasien
            PiutangPasien = 0
            PiutangPasien = IIf(IsNumeric(txtPiutangPasien.Text), txtPiutangPasien.Text, 0)

            ''Nilai Piutang Perusahaan
            PiutangPerusahaan = 0
            ' Both receivable amounts decide below whether their records are written, and zero or
            ' negative skips them.
            PiutangPerusahaan = IIf(IsNumeric(txtPiutangInstansi.Text), txtPiutangInstansi.Text, 0)

            Dim hTypeKartu As Integer = 1

            Dim objByrRsp As New byrBebas
            Dim isByrExist As Boolean = False
            ' Kept before any block runs, because the patient receivable block may overwrite
            ' txtNobayar with a new number.
            Dim noBayarAwal As String = Trim(txtNobayar.Text)

            Try
            With objByrRsp

                'jika semuanya dipembayaran kasir
                If bayar1 + bayar2 + bayar3 + bayar4 + bayar5 > 0 Then

                    'cek data di header berdasarkan NoBayar
                    .NoBayar = Trim(txtNobayar.Text)
                    ' A payment number found by SelectOne with CurrentRecord is updated. Otherwise
                    ' a new "KW" number, generated with today's date, replaces it before Insert.
                    isByrExist = (.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0)

                    .Tglbayar = CommonFunction.CDate(txtTanggal.Text, "dd-MM-yyyy")
                    If Not isByrExist Then .NoBayar = .NewTransactionNumber("KW", "", DateSerial(DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day))

                    ' Bayar1 is cash and Bayar2 to Bayar5 hold the first to fourth card amounts,
                    ' the same mapping _Open uses when filling the page.
                    .Bayar1 = bayar1
                    .Selisih = CDec(selisih)

                    .Pembulatan = CDec(pembulatan)

                    'Kartu1
                    Try
                        ' With nothing selected, SelectedItem is Nothing and the resulting
                        ' exception is caught, so the card type is stored empty. The bank lists
                        ' below follow the same rule.
                        .Kartu1 = listJenisKartu1.SelectedItem.Value
                    Catch Exp As Exception
                        .Kartu1 = String.Empty
                    End Try

                    'Bank1
                    Try
                        .Bank1 = listBank1.SelectedItem.Value
                    Catch Exp As Exception
                        .Bank1 = String.Empty
                    End Try

                    'NoKartu1
                    .Nokartu1 = txtNomorKartu1.Text

                    'Tgl Kartu1
                    Try
                        ' If the card date conversion throws, the current time is stored instead.
                        .Tglkartu1 = CommonFunction.CDate(txtTglKartu1.Text, "dd-MM-yyyy")
                    Catch Exp As Exception
                        .Tglkartu1 = DateTime.Now
                    End Try

                    'Bayar2
                    .Bayar2 = bayar2

                    'Kartu2
                    Try
                        .Kartu2 = listJenisKartu2.SelectedItem.Value
                    Catch Exp As Exception
                        .Kartu2 = String.Empty
                    End Try

                    'Bank2
                    Try
                        .Bank2 = listBank2.SelectedItem.Value
                    Catch Exp As Exception
                        .Bank2 = String.Empty
                    End Try

                    'NoKartu2
                    .Nokartu2 = txtNomorKartu2.Text

                    'Tgl Kartu2
                    Try
                        .Tglkartu2 = CommonFunction.CDate(txtTglKartu2.Text, "dd-MM-yyyy")
                    Catch Exp As Exception
                        .Tglkartu2 = DateTime.Now
                    End Try

                    'Bayar3
                    .Bayar3 = bayar3

                    'Kartu3
                    Try
                        .Kartu3 = listJenisKartu3.SelectedItem.Value
                    Catch Exp As Exception
                        .Kartu3 = String.Empty
                    End Try

                    'Bank3
                    Try
                        .Bank3 = listBank3.SelectedItem.Value
                    Catch Exp As Exception
                        .Bank3 = String.Empty
                    End Try

                    'NoKartu3
                    .Nokartu3 = txtNomorKartu3.Text

                    'Tgl Kartu3
                    Try
                        .Tglkartu3 = CommonFunction.CDate(txtTglKartu3.Text, "dd-MM-yyyy")
                    Catch Exp As Exception
                        .Tglkartu3 = DateTime.Now
                    End Try

                    'Bayar4
                    .Bayar4 = bayar4

                    'Kartu4
                    .Kartu4 = String.Empty

                    'Bank
                    Try
                        .Bank4 = listBank4.SelectedItem.Value
                    Catch Exp As Exception
                        .Bank4 = String.Empty
                    End Try

                    'NoKartu4
                    .Nokartu4 = txtNomorKartu4.Text

                    'Bayar5
                    .Bayar5 = bayar5

                    .Diskon = FDiskon
                    .Keterangan = txtKeterangan.Text
                    .Kdtrans = "T"
                    .kdperusahaan = txtKdPerusahaan.Text
                    .Voucher = TotalBayarVocuher
                    ' The free-voucher amount is carried only on this receipt record, and both
                    ' receivable records store 0. Voucher total and discount are copied to all
                    ' three.
                    .gratisvoucher = CDec(IIf(IsNumeric(txtGratisVoucher.Text), txtGratisVoucher.Text, 0))
                    ' Stored trimmed and upper-cased, unlike the untrimmed number used for the
                    ' lookup after the blocks.
                    .Noresep = Trim(txtNoResep.Text.ToUpper())
                    .KdResep = jnRsp.Trim
                    .Tglbayar = CommonFunction.CDate(txtTanggal.Text, "dd-MM-yyyy")
                    .Lupdate = DateTime.Now
                    .Updater = UCase(lblNamaKasir.Text)
                    .Batal = False
                    .Pembayar = txtPembayar.Text

                    'Cast Fee Kartu
                    .FeeKartu1 = FeeKartu1
                    .FeeKartu2 = FeeKartu2
                    .FeeKartu3 = FeeKartu3
                    .FeeKartu4 = FeeKartu4

                    If isByrExist = True Then
                        ' Updating leaves shift and posting untouched, since those steps run only
                        ' for a new record.
                        .Update()
                    Else
                        .Insert()

                        'update shift
                        With objByrRsp
                            ' Shift and hour are written after Insert on the same object, so
                            ' UpdateShift works on the NoBayar just inserted, followed by posting
                            ' with code "01".
                            .Shift = ddlShift.SelectedItem.Value.Trim()
                            .Jam = txtJam.Text.Trim()
                            .UpdateShift()

                            _doPosting("01") 'pembayaran resep
                        End With
                    End If
                End If

                ' The patient receivable is stored as its own payment record whose Bayar1 holds
                ' the amount. For 75,000 with no cash, only this block runs and Bayar1 is 75,000.
                If PiutangPasien > 0 Then

                    'cek data di header berdasarkan NoBayar
                    .NoBayar = Trim(txtNobayar.Text)
                    ' Existence is checked against txtNobayar, which the receipt block does not
                    ' change, so both blocks look up the same number.
                    isByrExist = (.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0)

                    .Tglbayar = CommonFunction.CDate(txtTanggal.Text, "dd-MM-yyyy")
                    ' When no record is found, the number comes from the patient receivable
                    ' sequence instead of the "KW" one.
                    If Not isByrExist Then .NoBayar = .NewTransactionNumberPiutangPribadi
                    .Kdtrans = "T"
                    .Bayar1 = PiutangPasien
                    .Selisih = 0
                    ' Every card, bank, date and fee field is reset because the object still holds
                    ' the values the receipt block assigned. Leaving them would copy the card
                    ' payments into the receivable.
                    .Pembulatan = 0

                    'Kartu1
                    .Kartu1 = String.Empty

                    'Bank1
                    .Bank1 = String.Empty

                    'NoKartu1
                    .Nokartu1 = String.Empty

                    'Tgl Kartu1
                    .Tglkartu1 = DateTime.Now

                    'Bayar2
                    .Bayar2 = Decimal.Zero

                    'Kartu2
                    .Kartu2 = String.Empty

                    'Bank2
                    .Bank2 = String.Empty

                    'NoKartu2
                    .Nokartu2 = String.Empty

                    'Tgl Kartu2
                    .Tglkartu2 = DateTime.Now

                    'Bayar3
                    .Bayar3 = Decimal.Zero

                    'Kartu3
                    .Kartu3 = String.Empty

                    'Bank3
                    .Bank3 = String.Empty

                    'NoKartu3
                    .Nokartu3 = String.Empty

                    'Tgl Kartu3
                    .Tglkartu3 = DateTime.Now

                    'Bayar4
                    .Bayar4 = Decimal.Zero

                    'Kartu4
                    .Kartu4 = String.Empty

                    'Bank4
                    .Bank4 = String.Empty

                    'NoKartu4
                    .Nokartu4 = String.Empty

                    'Bayar5
                    .Bayar5 = Decimal.Zero

                    .Diskon = FDiskon
                    .Keterangan = txtKeterangan.Text
                    .kdperusahaan = txtKdPerusahaan.Text.Trim
                    .Voucher = TotalBayarVocuher
                    .gratisvoucher = 0
                    .Noresep = Trim(txtNoResep.Text.ToUpper())
                    .KdResep = jnRsp.Trim
                    .Tglbayar = CommonFunction.CDate(txtTanggal.Text, "dd-MM-yyyy")
                    .Lupdate = DateTime.Now
                    .Updater = UCase(lblNamaKasir.Text)
                    .Batal = False
                    .Pembayar = txtPembayar.Text

                    'Cast Fee Kartu
                    .FeeKartu1 = 0
                    .FeeKartu2 = 0
                    .FeeKartu3 = 0
                    .FeeKartu4 = 0

                    If isByrExist = True Then
                        .Update()
                    Else
                        .Insert()
                        ' The new receivable number is shown at once, and the lookup after the
                        ' blocks may replace it before _Open reads it.
                        txtNobayar.Text = .NoBayar.Value

                        'update shift
                        With objByrRsp
                            .Shift = ddlShift.SelectedItem.Value.Trim()
                            .Jam = txtJam.Text.Trim()
                            .UpdateShift()

                            _doPosting("01") 'pembayaran resep
                        End With
                    End If
                End If


                ' The company receivable looks up noBayarAwal, the number from before any block
                ' ran, since txtNobayar may now hold the patient receivable number. Its card
                ' fields are reset for the same reason as above.
                If PiutangPerusahaan > 0 Then

                    'cek data di header berdasarkan NoBayar
                    .NoBayar = noBayarAwal
                    isByrExist = (.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0)

                    .Tglbayar = CommonFunction.CDate(txtTanggal.Text, "dd-MM-yyyy")
                    ' When no record is found, the number comes from the company receivable
                    ' sequence.
                    If Not isByrExist Then .NoBayar = .NewTransactionNumberPiutangInstansi

                    .Kdtrans = "T"
                    .Bayar1 = PiutangPerusahaan
                    .Selisih = 0
                    .Pembulatan = 0

                    'Kartu1
                    .Kartu1 = String.Empty

                    'Bank1
                    .Bank1 = String.Empty

                    'NoKartu1
                    .Nokartu1 = String.Empty

                    'Tgl Kartu1
                    .Tglkartu1 = DateTime.Now

                    'Bayar2
                    .Bayar2 = Decimal.Zero

                    'Kartu2
                    .Kartu2 = String.Empty

                    'Bank2
                    .Bank2 = String.Empty

                    'NoKartu2
                    .Nokartu2 = String.Empty

                    'Tgl Kartu2
                    .Tglkartu2 = DateTime.Now

                    'Bayar3
                    .Bayar3 = Decimal.Zero

                    'Kartu3
                    .Kartu3 = String.Empty

                    'Bank3
                    .Bank3 = String.Empty

                    'NoKartu3
                    .Nokartu3 = String.Empty

                    'Tgl Kartu3
                    .Tglkartu3 = DateTime.Now

                    'Bayar4
                    .Bayar4 = Decimal.Zero

                    'Kartu4
                    .Kartu4 = String.Empty

                    'Bank4
                    .Bank4 = String.Empty

                    'NoKartu4
                    .Nokartu4 = String.Empty

                    'Bayar5
                    .Bayar5 = Decimal.Zero

                    .Diskon = FDiskon
                    .Keterangan = txtKeterangan.Text
                    .kdperusahaan = txtKdPerusahaan.Text.Trim
                    .Voucher = TotalBayarVocuher
                    .gratisvoucher = 0
                    .Noresep = Trim(txtNoResep.Text.ToUpper())
                    .KdResep = jnRsp.Trim
                    .Tglbayar = CommonFunction.CDate(txtTanggal.Text, "dd-MM-yyyy")
                    .Lupdate = DateTime.Now
                    .Updater = UCase(lblNamaKasir.Text)
                    .Batal = False
                    .Pembayar = txtPembayar.Text

                    'Cast Fee Kartu
                    .FeeKartu1 = 0
                    .FeeKartu2 = 0
                    .FeeKartu3 = 0
                    .FeeKartu4 = 0

                    If isByrExist = True Then
                        .Update()
                    Else
                        .Insert()
                        txtNobayar.Text = .NoBayar.Value

                        'update shift
                        With objByrRsp
                            .Shift = ddlShift.SelectedItem.Value.Trim()
                            .Jam = txtJam.Text.Trim()
                            .UpdateShift()

                            ' Unlike the other two new records, this one is posted with code "02".
                            _doPosting("02") 'pembayaran penjualan bebas
                        End With
                    End If
                End If

                ' Lists the non-void payments for the prescription and shows the first row's
                ' number, so the reload below opens that payment rather than necessarily the last
                ' one written. With no rows, txtNobayar keeps what the blocks left.
                .Noresep = txtNoResep.Text
                Dim dView As DataTable = .SelectByNoResepNotVoid

                If dView.Rows.Count > 0 Then
                    txtNobayar.Text = dView.Rows(0)("nobayar")
                End If

            End With
            Finally
                ' Disposal runs even when a save throws. The exception still propagates and the
                ' reload steps below are skipped.
                objByrRsp.Dispose()
            End Try

            objByrRsp = Nothing

            ' The coverage limit read at the start is saved only after all payment records. Then
            ' _ShowKonfirmasiPiutang(False) runs and _Open refills the page from the stored
            ' payment.
            UpdateCoverageLimit(CoverageLimit)
            _ShowKonfirmasiPiutang(False)
            _Open(BussinessRules.DRAVANIXRecStatus.CurrentRecord)
        End If

    End Sub

End Class
End Namespace
