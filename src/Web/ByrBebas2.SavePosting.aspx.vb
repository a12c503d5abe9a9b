' Settles payment for a prescription number entered on the page. `_Save` first checks that the
' prescription was posted and has no other payment. It then reads the cash, card, voucher and
' rounding amounts from the form. From there it either shows a receivable confirmation or writes a
' payment record; a new record also goes through `_doPosting` to flag the prescription history as
' paid. `_Batal` voids a payment, or shows a void confirmation when several unvoided payments
' exist. All of these work from the receipt and prescription numbers held in the page's text
' boxes, so `txtNobayar` must hold the current receipt before `_Batal` or `_doPosting` runs.
#Region " Imports "

Imports System
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.Configuration
Imports System.Data
Imports System.Data.SqlTypes
Imports Telerik.Web

#End Region

Namespace Web
Partial Class byrBebas2
    Inherits PageBase

    ''' <summary>
    ''' tersimpan dalam tabel Byrbebas, ByrbebasRinci, cbpiutang
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub _Save()
        ' Without a prescription number nothing is checked or saved, and the page is left
        ' unchanged.
        If txtNoResep.Text.Trim.Length = 0 Then Exit Sub

        Dim kdResep As String = txtJnResep.Text.Trim
        Dim cekPosting As New BussinessRules.byrBebas
        ' Posting counts if either check finds it; the second check runs only when the first one
        ' fails.
        Dim isPostingBebas As Boolean = cekPosting.IsFMBebasPosting(txtNoResep.Text)
        If Not isPostingBebas Then isPostingBebas = cekPosting.IsFMRIPosting(txtNoResep.Text)
        If Not isPostingBebas Then
            CommonFunction.MsgBox(Me, "Maaf anda belum melakukan posting di transaksi resep")
            Exit Sub
        End If

        cekPosting.NoBayar = txtNobayar.Text.Trim
        ' isByrExist tells an edit of the receipt in the box apart from a new payment. CekBayar
        ' being true blocks only the new case, so a prescription that already has a payment does
        ' not get a second one.
        Dim isByrExist As Boolean = (cekPosting.SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0)
        If CekBayar(txtNoResep.Text.Trim) And Not isByrExist Then
            CommonFunction.MsgBox(Me, "No. Resep " & txtNoResep.Text.Trim & " Sudah Ada Pembayaran, Silakan Lakukan Refresh")
            Exit Sub
        End If

        ' Each amount falls back to 0 when its box is blank or not numeric. IIf evaluates both
        ' branches, which is harmless here because reading Text cannot fail, and the string result
        ' is converted to Decimal implicitly.
        Dim totalPasien As Decimal = IIf(IsNumeric(txtTotalPasien.Text), txtTotalPasien.Text, 0)
        Dim totalInstansi As Decimal = IIf(IsNumeric(txtTotalInstansi.Text), txtTotalInstansi.Text, 0)

        Dim totalBayar As Decimal = IIf(IsNumeric(txtTotalPembayaranCash.Text), txtTotalPembayaranCash.Text, 0)
        Dim totalBayarKartu1 As Decimal = IIf(IsNumeric(txtTotalBayarKartu1.Text), txtTotalBayarKartu1.Text, 0)
        Dim totalBayarKartu2 As Decimal = IIf(IsNumeric(txtTotalBayarKartu2.Text), txtTotalBayarKartu2.Text, 0)
        Dim totalBayarKartu3 As Decimal = IIf(IsNumeric(txtTotalBayarKartu3.Text), txtTotalBayarKartu3.Text, 0)
        Dim totalBayarKartu4 As Decimal = IIf(IsNumeric(txtTotalBayarKartu4.Text), txtTotalBayarKartu4.Text, 0)
        Dim totalBayarVoucher As Decimal = IIf(IsNumeric(txtTotalBayarVoucher.Text), txtTotalBayarVoucher.Text, 0)

        ' Change, rounding and the final amount are read from the raw posted form value rather
        ' than the control's Text. Each is then written back formatted, so the box shows exactly
        ' the figure that was used.
        Dim totalKembalian As Decimal = IIf(IsNumeric(Request.Form(txtTotalKembalian.UniqueID)), Request.Form(txtTotalKembalian.UniqueID), 0)
        txtTotalKembalian.Text = Format(totalKembalian, "#,##0.00")

        Dim feeKartu1 As Decimal = IIf(IsNumeric(txtFeeKartu1.Text), txtFeeKartu1.Text, 0)
        Dim feeKartu2 As Decimal = IIf(IsNumeric(txtFeeKartu2.Text), txtFeeKartu2.Text, 0)
        Dim feeKartu3 As Decimal = IIf(IsNumeric(txtFeeKartu3.Text), txtFeeKartu3.Text, 0)
        Dim feeKartu4 As Decimal = IIf(IsNumeric(txtFeeKartu4.Text), txtFeeKartu4.Text, 0)

        Dim coverageLimit As Decimal = IIf(IsNumeric(txtCoverageLimit.Text), txtCoverageLimit.Text, 0)
        Dim diskon As Decimal = IIf(IsNumeric(txtDiskon.Text), txtDiskon.Text, 0)

        Dim pembulatan As Decimal = IIf(IsNumeric(Request.Form(txtPembayaranPasien_NominalPembulatan.UniqueID)), Request.Form(txtPembayaranPasien_NominalPembulatan.UniqueID), 0)
        txtPembayaranPasien_NominalPembulatan.Text = Format(pembulatan, "#,##0.00")

        Dim akhir As Decimal = IIf(IsNumeric(Request.Form(txtPembayaranPasien_Akhir.UniqueID)), Request.Form(txtPembayaranPasien_Akhir.UniqueID), 0)
        txtPembayaranPasien_Akhir.Text = Format(akhir, "#,##0.00")

        ' Data pertama masuk berataan instansi
        If totalInstansi > 0 Then
            ' Any institution share sends the payment to the receivable confirmation. The patient
            ' part is the final amount less cash and card payments, with vouchers not counted:
            ' akhir 100,000, cash 30,000 and card 1 20,000 give 50,000.
            txtPiutangPasien.Text = Format(akhir - (totalBayar + totalBayarKartu1 + totalBayarKartu2 + totalBayarKartu3 + totalBayarKartu4), "#,##0.00")
            txtPiutangInstansi.Text = Format(totalInstansi, "#,##0.00")
            _ShowKonfirmasiPiutang(True)
        Else
            ' Jika tarif Resep tidak terpenuhi
            If totalBayar + totalBayarKartu1 + totalBayarKartu2 + totalBayarKartu3 + totalBayarKartu4 < akhir Then

                ' Reached when cash plus cards fall short of the final amount and there is no
                ' institution share. A personal receivable is offered only if the prescription
                ' header has a medical record number.
                Dim resep As New BussinessRules.resepBebasHd
                With resep
                    .Noresep = txtNoResep.Text.Trim
                    .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord)

                    If Len(Trim(resep.NoRM)) = 0 Then
                        CommonFunction.MsgBox(Me, "Proses Piutang Pribadi dibatalkan, Pasien tidak memiliki no. rekam medis")
                    Else
                        txtPiutangPasien.Text = Format(akhir - (totalBayar + totalBayarKartu1 + totalBayarKartu2 + totalBayarKartu3 + totalBayarKartu4), "#,##0.00")
                        txtPiutangInstansi.Text = Format(totalInstansi, "#,##0.00")
                        _ShowKonfirmasiPiutang(True)
                    End If
                    .Dispose()
                End With
                resep = Nothing

            Else
                ' Data tersimpan dengan jumlah pembayaran tunai
                Dim bebas As New BussinessRules.byrBebas
                Dim isExist As Boolean = False
                With bebas

                    ' The receipt date is parsed as dd-MM-yyyy; isExist decides between update and
                    ' insert further down.
                    .NoBayar = Trim(txtNobayar.Text)
                    .Tglbayar = CommonFunction.CDate(txtTanggal.Text, "dd-MM-yyyy")
                    isExist = (.SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0)

                    ' Repeats the earlier guard against a second payment, now using the lookup
                    ' made through this object.
                    If CekBayar(txtNoResep.Text.Trim) And Not isExist Then
                        CommonFunction.MsgBox(Me, "No. Resep " & txtNoResep.Text.Trim & " Sudah Ada Pembayaran, Silakan Lakukan Refresh")
                        Exit Sub
                    End If
                    ' Ambil no bayar baru dan langsung ditampilkan di textbox
                    If Not isExist Then
                        ' A new receipt gets its number from the "KW" prefix and today's date,
                        ' with the time part zero via DateSerial. The box is refreshed because
                        ' _doPosting and _Batal read the number from it.
                        .NoBayar = bebas("KW", "", DateSerial(System.DateTime.Now.Year, System.DateTime.Now.Month, System.DateTime.Now.Day))
                        txtNobayar.Text = .NoBayar.Value.Trim()
                    End If
                    ' Bayar1 holds cash, while card 1 to card 4 amounts go into Bayar2 to Bayar5,
                    ' one slot above the card number.
                    .Bayar1 = totalBayar
                    .Selisih = totalKembalian
                    ' MARK: Pembulatan
                    .Pembulatan = pembulatan

                    Try
                        ' SelectedItem is Nothing when the list has no selection, so the resulting
                        ' exception is caught and an empty code is stored. Every card's type and
                        ' bank list uses this same pattern.
                        .Kartu1 = listJenisKartu1.SelectedItem.Value
                    Catch
                        .Kartu1 = String.Empty
                    End Try
                    Try
                        .Bank1 = listBank1.SelectedItem.Value
                    Catch
                        .Bank1 = String.Empty
                    End Try
                    .Nokartu1 = txtNomorKartu1.Text
                    Try
                        ' A blank or badly formatted card date falls back to the current time
                        ' instead of stopping the save.
                        .Tglkartu1 = CommonFunction.CDate(txtTglKartu1.Text, "dd-MM-yyyy")
                    Catch
                        .Tglkartu1 = Date.Now
                    End Try
                    ' The amounts are the guarded reads above, so a blank box counts as 0.
                    .Bayar2 = totalBayarKartu1

                    Try
                        .Kartu2 = listJenisKartu2.SelectedItem.Value
                    Catch
                        .Kartu2 = String.Empty
                    End Try
                    Try
                        .Bank2 = listBank2.SelectedItem.Value
                    Catch
                        .Bank2 = String.Empty
                    End Try
                    .Nokartu2 = txtNomorKartu2.Text
                    Try
                        .Tglkartu2 = CommonFunction.CDate(txtTglKartu2.Text, "dd-MM-yyyy")
                    Catch
                        .Tglkartu2 = Date.Now
                    End Try
                    .Bayar3 = totalBayarKartu2

                    Try
                        .Kartu3 = listJenisKartu3.SelectedItem.Value
                    Catch
                        .Kartu3 = String.Empty
                    End Try
                    Try
                        .Bank3 = listBank3.SelectedItem.Value
                    Catch
                        .Bank3 = String.Empty
                    End Try
                    .Nokartu3 = txtNomorKartu3.Text
                    Try
                        .Tglkartu3 = CommonFunction.CDate(txtTglKartu3.Text, "dd-MM-yyyy")
                    Catch
                        .Tglkartu3 = Date.Now
                    End Try
                    .Bayar4 = totalBayarKartu3

                    .Kartu4 = String.Empty
                    Try
                        .Bank4 = listBank4.SelectedItem.Value
                    Catch
                        .Bank4 = String.Empty
                    End Try
                    .Nokartu4 = txtNomorKartu4.Text
                    .Bayar5 = totalBayarKartu4
                    .Diskon = diskon

                    .Keterangan = txtKeterangan.Text
                    .Kdtrans = "T"
                    .kdperusahaan = txtKdPerusahaan.Text.Trim

                    .Voucher = totalBayarVoucher
                    ' The free-voucher amount is guarded like the other amounts, but converted to
                    ' Decimal explicitly.
                    .gratisvoucher = CDec(IIf(IsNumeric(txtGratisVoucher.Text), txtGratisVoucher.Text, 0))


                    .Noresep = Trim(txtNoResep.Text.ToUpper())
                    .KdResep = kdResep.Trim
                    .Lupdate = Date.Now
                    ' The updater here is the cashier label in upper case, whereas _Batal records
                    ' LoggedOnUserID.
                    .Updater = UCase(lblNamaKasir.Text)
                    .Batal = False

                    .Pembayar = txtPembayar.Text

                    .FeeKartu1 = feeKartu1
                    .FeeKartu2 = feeKartu2
                    .FeeKartu3 = feeKartu3
                    .FeeKartu4 = feeKartu4


                    If isExist Then
                        ' Jika sudah ada maka berarti update
                        ' Jika belum ada berarti insert
                        If Not ValidasiTreasury(txtNobayar.Text.Trim) Then Exit Sub
                        ' An existing receipt is rewritten only when ValidasiTreasury accepts its
                        ' number; otherwise the save stops with nothing changed.
                        .Update()
                    Else
                        ' Lakukan Insert

                        .Insert()

                        ' After the insert, _doPosting("01") re-reads the receipt by number and
                        ' marks the prescription history paid. For a "KW" number its "P" check
                        ' fails, so no receivable is written.
                        _doPosting("01")

                        ' Shift and time are stored by a separate UpdateShift call after the
                        ' insert, so only new receipts get them.
                        bebas.Shift = ddlShift.SelectedItem.Value.Trim
                        bebas.Jam = txtJam.Text.Trim
                        bebas.UpdateShift()

                        ' MARK: Update Free Voucher
                        GetAndUpdateGratisVoucher()
                    End If

                    ' Runs for both update and insert, using the coverage limit read from the
                    ' form.
                    UpdateCoverageLimit(coverageLimit)

                End With
            End If
        End If

        ' The guarantor update button stays enabled only while no payment is recorded for the
        ' prescription. This can still be the case after a receivable confirmation or a save that
        ' stopped early.
        If CekBayar(txtNoResep.Text.Trim) Then
            lBtnUpdatePenjamin.Enabled = False
        Else
            lBtnUpdatePenjamin.Enabled = True
        End If
    End Sub

    ' MARK: Yang dipakai nomor yang di instalasi
    Private Sub createNomorPembayaran()

    End Sub

    ''' <summary>
    ''' Voids the receipt in txtNobayar once ValidasiTreasury accepts it. With one unvoided payment
    ''' for the prescription, it marks that payment cancelled, unposts it and reloads the page. With
    ''' several, it fills the void boxes and asks for confirmation. With none, it does nothing.
    ''' </summary>
    Private Sub _Batal()
        If txtNobayar.Text.Trim.Length = 0 Then Exit Sub

        If Not ValidasiTreasury(txtNobayar.Text.Trim) Then Exit Sub

        Dim bayar As New BussinessRules.byrBebas
        With bayar

            .NoBayar = Trim(txtNobayar.Text)
            .Noresep = Trim(txtNoResep.Text)
            Dim dtByr As DataTable = .SelectByNoResepNotVoid
            If dtByr.Rows.Count > 0 Then
                If dtByr.Rows.Count > 1 Then
                    Dim dr As DataRow
                    For Each dr In dtByr.Rows
                        ' Rows are sorted into the three void boxes by prefix. If two rows share a
                        ' prefix, the later one overwrites the box, and a row with any other
                        ' prefix is not shown.
                        If CStr(dr("nobayar")).StartsWith("KW") Then
                            txtVoid_nobayar.Text = CStr(dr("nobayar"))
                        ElseIf CStr(dr("nobayar")).StartsWith("PP") Then
                            txtVoid_nobayar1.Text = CStr(dr("nobayar"))
                        ElseIf CStr(dr("nobayar")).StartsWith("PI") Then
                            txtVoid_nobayar2.Text = CStr(dr("nobayar"))
                        End If
                    Next
                    _ShowKonfirmasiVoid(True)
                Else
                    ' The number of the single row found replaces the box value, so the void
                    ' applies to the record actually returned.
                    .NoBayar = CStr(dtByr.Rows(0)("nobayar"))
                    .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord)
                    .Lupdate = Date.Now
                    .Updater = LoggedOnUserID
                    .Batal = True
                    .Update()
                    ' The record is flagged and saved before unposting and reopening, so _Open
                    ' shows the cancelled state.
                    pnlBatal.Visible = True
                    _doUnPosting()

                    _Open(BussinessRules.DRAVANIXRecStatus.CurrentRecord)

                End If
            End If

        End With
        bayar = Nothing

    End Sub

    ''' <summary>
    ''' Melakukan posting yaitu pada tabel historyResep
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub _doPosting(Optional ByVal jnPiutang As String = "01")
        ' Works only from the receipt number in txtNobayar, so the caller must have saved and
        ' displayed it first. If no record with that number exists, nothing is done.
        Dim bebas As New BussinessRules.byrBebas
        ' type byrBebas
        With bebas
            .NoBayar = txtNobayar.Text.Trim

            If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                ' type HistoryResep
                Dim resep As New BussinessRules.HistoryResep
                ' Prescription number and code come from the reloaded receipt record, not from the
                ' form.
                resep.NoResep = .Noresep.Value.Trim
                resep.KdResep = .KdResep.Value.Trim
                resep.Bayar = True
                resep.Lupdate1 = Date.Now
                resep.Updater = LoggedOnUserID.Trim
                Dim ok As Boolean = resep.UpdateBayar
                ' A receivable is written only when the history update succeeded and the receipt
                ' number starts with "P". jnPiutang then picks the kind: "02" calls InsertPiutang,
                ' while "01" or any other value calls InsertPiutangPribadi.
                If ok And Microsoft.VisualBasic.Left(.NoBayar.Value.Trim, 1).Equals("P") Then
                    If jnPiutang = "02" Then
                        bebas.InsertPiutang()
                    Else
                        bebas.InsertPiutangPribadi()
                    End If
                End If
                resep.Dispose()
                resep = Nothing
            End If
        End With
        bebas.Dispose()
        bebas = Nothing
    End Sub

End Class
End Namespace
