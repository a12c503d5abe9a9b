' Fills the add-row section of a goods-receipt page and validates receipt lines before they are
' saved. The data comes from purchase-order detail lines, inventory items, unit conversion
' factors, warehouses and suppliers. Each helper creates one business-rule object, sets its key
' properties and calls a Select method. When rows come back, it copies the object's property
' values into page controls; otherwise it clears them. It then disposes the object. The form
' controls are the shared state: price calculations read the unit dropdown and the factor text
' box, so _OpenFaktor must run after the unit list is filled and a unit is selected. _cekQtySisa
' and _CekPerItem report rule violations by throwing exceptions that carry user-facing messages.
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient
Imports DRAVANIX.Medinfras.Web.Common
Imports DRAVANIX.Medinfras.Web.Common.Component
Imports DRAVANIX.SystemFrameWork.BaseFrameWork
Imports DRAVANIX.SystemFrameWork.Properties
Imports DRAVANIX.MedicalInformation
Imports DRAVANIX.Medinfras.Data.Common

Namespace Web.secure.transaksi.Farmasi.Pembelian.PenerimaanBarang
    Partial Public Class penerimaanBarang
        Inherits PageBase

        ''' <summary>
        ''' Loads the order detail line identified by the GUID in the counter box into the add-row
        ''' fields. If the supplier code is blank, nothing changes, not even the counter field. When
        ''' the lookup fails with a status other than CurrentRecord, the form is left as it was;
        ''' with CurrentRecord, every row field is cleared.
        ''' </summary>
        Private Sub _OpenCounter(ByVal recStatus As BussinessRules.DRAVANIXRecStatus)
            If Len(txtKodeSupplier.Text.Trim) = 0 Then Exit Sub
            Dim pID = New BussinessRules.pesananHD
            With pID
                ' An empty or non-GUID counter skips the lookup and reaches the clearing branch.
                Dim gCounter As Guid
                Dim bCounterOk As Boolean = Guid.TryParse(Trim(Penerimaan_AddNewRow_txtCounter.Text), gCounter)
                ' Counterdt is set only after a successful parse, so an unparsable counter never
                ' reaches the SqlGuid constructor.
                If bCounterOk Then .Counterdt = New SqlTypes.SqlGuid(gCounter)
                ' AndAlso short-circuits, so SelectByCounter runs only when Counterdt was set from
                ' a valid GUID.
                If bCounterOk AndAlso .SelectByCounter(recStatus).Rows.Count > 0 Then
                    Penerimaan_AddNewRow_txtNoPesan.Text = .Nopesan.Value
                    Penerimaan_AddNewRow_txtCounterTerima.Text = String.Empty
                    Penerimaan_AddNewRow_txtCounter.Text = .Counterdt.Value.ToString
                    Penerimaan_AddNewRow_txtKodeItem.Text = .Kdbarangdt.Value.Trim
                    Penerimaan_AddNewRow_lblNamaItem.Text = .Nmdesc1.Value.Trim
                    ' Both quantity boxes start from the order's remaining quantity Qtysisa. The
                    ' ordered-quantity box keeps that value beside the editable one.
                    Penerimaan_AddNewRow_txtKuantitas.Text = .Qtysisa.Value.ToString
                    Penerimaan_AddNewRow_txtKuantitasPsn.Text = .Qtysisa.Value.ToString
                    Penerimaan_AddNewRow_ddlSatuan.Items.Clear()

                    ' If the small and big units have the same code, only one list entry is added,
                    ' which avoids a duplicate item. For example, both "TAB" gives a single entry.
                    If .satuankc.Value.Trim = .satuanbs.Value.Trim Then
                        Penerimaan_AddNewRow_ddlSatuan.Items.Add(.satuankc.Value.Trim)
                    Else
                        Penerimaan_AddNewRow_ddlSatuan.Items.Add(.satuankc.Value.Trim)
                        Penerimaan_AddNewRow_ddlSatuan.Items.Add(.satuanbs.Value.Trim)
                    End If
                    ' Preselects the unit the order line was placed in (Satuandt).
                    CommonFunction.SelectListItem(Penerimaan_AddNewRow_ddlSatuan, Trim(.Satuandt.Value))
                    Penerimaan_AddNewRow_txtFaktor.Text = .Faktordt.Value.ToString
                    Penerimaan_AddNewRow_txtFaktorPsn.Text = .Faktordt.Value.ToString
                    Penerimaan_AddNewRow_txtharga.Text = .Hargadt.Value.ToString
                    Penerimaan_AddNewRow_txtDiskonPc.Text = .Diskonpcdt.Value.ToString
                    ' Only the percentage discount is carried over from the order; the rupiah
                    ' discount starts at zero.
                    Penerimaan_AddNewRow_txtDiskonRp.Text = "0.00"
                    Penerimaan_AddNewRow_chkBonus.Checked = .Bonusdt.Value
                    Penerimaan_AddNewRow_txtAcc.Checked = False
                Else
                    ' The explicit Dispose is needed because Exit Sub skips the Dispose call after
                    ' End With.
                    If recStatus <> BussinessRules.DRAVANIXRecStatus.CurrentRecord Then pID.Dispose() : Exit Sub
                    Penerimaan_AddNewRow_txtCounterTerima.Text = String.Empty
                    Penerimaan_AddNewRow_txtCounter.Text = String.Empty
                    Penerimaan_AddNewRow_txtKodeItem.Text = String.Empty
                    ' Re-enables item entry so a line without an order can be typed in. The found
                    ' branch does not change Enabled.
                    Penerimaan_AddNewRow_txtKodeItem.Enabled = True
                    Penerimaan_AddNewRow_lblNamaItem.Text = String.Empty
                    Penerimaan_AddNewRow_txtKuantitas.Text = String.Empty
                    Penerimaan_AddNewRow_ddlSatuan.Items.Clear()
                    Penerimaan_AddNewRow_txtFaktor.Text = String.Empty
                    Penerimaan_AddNewRow_txtharga.Text = String.Empty
                    Penerimaan_AddNewRow_txtDiskonPc.Text = String.Empty
                    Penerimaan_AddNewRow_txtDiskonRp.Text = String.Empty
                    Penerimaan_AddNewRow_chkBonus.Checked = False
                    Penerimaan_AddNewRow_txtAcc.Checked = False
                    Penerimaan_AddNewRow_txtNoPesan.Text = String.Empty
                End If
            End With
            pID.Dispose()
            pID = Nothing
        End Sub

        'Untuk pencocokan qty pesan.
        Private Sub _cekQtySisa()
            ' Checks the whole receipt against its orders using SelectForValidatePenerimaan and
            ' throws on the first failing rule. The order is price mismatch, then quantity above
            ' the order, then tender mismatch. Each rule needs both flags of its pair to be true.
            ' For example, fKonfirmHarga true with fKonfirmHarga1 false passes. Finding no rows
            ' passes as well.
            Dim objDT As New BussinessRules.penerimaanDT
            Try
            With objDT
                .Noterima = Trim(txtNoPenerimaan.Text)
                If .SelectForValidatePenerimaan.Rows.Count > 0 Then
                    ' And evaluates both flags; the message says a price differs from the order
                    ' and has not been confirmed.
                    If .fKonfirmHarga.Value And .fKonfirmHarga1.Value Then
                        Throw New Exception("Maaf, Ada item pada penerimaan ini yang Harganya tidak sesuai pesanan dan belum di konfirmasi.")
                    ElseIf .fKonfirmQtyLebih.Value And .fKonfirmQtyLebih1.Value Then
                        Throw New Exception("Maaf, Ada item pada penerimaan ini Jumlahnya lebih besar dari pesanan dan belum di konfirmasi.")
                    ElseIf .fKonfirmTender.Value And .fKonfirmTender1.Value Then
                        Throw New Exception("Maaf, Ada item pada penerimaan ini yang tidak sesuai tender dan belum di konfirmasi.")
                    End If
                End If
            End With
            Finally
                ' The Finally block disposes the object even when one of the checks has thrown.
                objDT.Dispose()
                objDT = Nothing
            End Try

        End Sub

        Private Sub _CheckPenerimaanIsPosting()
            Dim objHd As New BussinessRules.PenerimaanHD
        End Sub

        ''' <summary>
        ''' Shows the warehouse name for the trimmed warehouse code. The lookup always uses
        ''' CurrentRecord, and a miss blanks the label.
        ''' </summary>
        Private Sub _OpenGudang()
            Dim gdId = New BussinessRules.gudang
            With gdId
                .KdGudang = Trim(txtGudang.Text)
                If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    lblNamaGudang.Text = Trim(.NmGudang.Value)
                Else
                    lblNamaGudang.Text = String.Empty
                End If
            End With
            gdId.Dispose()
            gdId = Nothing
        End Sub

        ''' <summary>
        ''' Fills the supplier labels and the PPn checkbox from the supplier record, using the code
        ''' as typed without trimming. On a miss, every label is blanked and the information label
        ''' reads "undefined".
        ''' </summary>
        Private Sub _openSupplier(ByVal recStatus As BussinessRules.DRAVANIXRecStatus)
            Dim oSupplier = New BussinessRules.supplier

            With oSupplier
                .KdSupplier = txtKodeSupplier.Text
                If oSupplier.SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    ' The PPn checkbox follows the supplier's stored tax setting.
                    chkPPn.Checked = .Ppn.Value
                    lblNamaSupplier.Text = .NamaSupplier.Value.Trim
                    lblInformasiSupplier.Text = "Informasi supplier : " + .NamaSupplier.Value.Trim
                    lblAlamat.Text = .Alamat.Value.Trim
                    lblKota.Text = .Kota.Value.Trim
                    lblTelepon.Text = .Telepon.Value.Trim
                    lblFax.Text = .Faximili.Value.Trim
                    lblKodePos.Text = .Kodepos.Value.Trim
                    lblContact.Text = .Cperson.Value.Trim
                Else
                    chkPPn.Checked = False
                    lblNamaSupplier.Text = String.Empty
                    lblInformasiSupplier.Text = "Informasi supplier : undefined"
                    lblAlamat.Text = String.Empty
                    lblKota.Text = String.Empty
                    lblTelepon.Text = String.Empty
                    lblFax.Text = String.Empty
                    lblKodePos.Text = String.Empty
                    lblContact.Text = String.Empty
                End If
            End With
            oSupplier.Dispose()
            oSupplier = Nothing
        End Sub

        ''' <summary>
        ''' Rebuilds the unit dropdown for the entered item. This happens only when the item exists;
        ''' otherwise the current list is kept.
        ''' </summary>
        Private Sub loadSatuanItem(ByVal recStatus As BussinessRules.DRAVANIXRecStatus)
            Dim objInv As New BussinessRules.inventoryItem
            With objInv
                .KdBarang = Penerimaan_AddNewRow_txtKodeItem.Text
                If .SelectOne(recStatus).Rows.Count > 0 Then
                    If Penerimaan_AddNewRow_ddlSatuan.Items.Count > 0 Then Penerimaan_AddNewRow_ddlSatuan.Items.Clear()
                    CommonFunction.SetDropDownLisToSatuan(Penerimaan_AddNewRow_ddlSatuan, Trim(Penerimaan_AddNewRow_txtKodeItem.Text), False)
                End If
            End With
            objInv.Dispose()
            objInv = Nothing
        End Sub

        ''' <summary>
        ''' Fills the add-row fields for an item entered directly, without an order, and prices it
        ''' from the item master. A blank code resets the fields to zero defaults with bonus
        ''' checked. An item that is not found clears the fields with bonus unchecked.
        ''' </summary>
        Private Sub _OpenItem(ByVal recStatus As BussinessRules.DRAVANIXRecStatus)
            If Len(Penerimaan_AddNewRow_txtKodeItem.Text.Trim()) = 0 Then
                Penerimaan_AddNewRow_lblNamaItem.Text = String.Empty
                Penerimaan_AddNewRow_ddlSatuan.Items.Clear()
                Penerimaan_AddNewRow_txtKuantitas.Text = "0.00"
                Penerimaan_AddNewRow_txtharga.Text = "0.00"
                Penerimaan_AddNewRow_txtKurs.Text = "1.00"
                Penerimaan_AddNewRow_txtDiskonPc.Text = "0.00"
                Penerimaan_AddNewRow_txtDiskonRp.Text = "0.00"
                Penerimaan_AddNewRow_txtDiskonPc2.Text = "0.00"
                Penerimaan_AddNewRow_txtDiskonRp2.Text = "0.00"
                Penerimaan_AddNewRow_txtJumlah.Text = "0.00"
                Penerimaan_AddNewRow_chkBonus.Checked = True
                Penerimaan_AddNewRow_txtAcc.Checked = False
                Penerimaan_AddNewRow_txtNoPesan.Text = String.Empty
                Penerimaan_AddNewRow_txtNoBatch.Text = String.Empty
                Exit Sub
            End If

            Dim gd = New BussinessRules.inventoryItem
            With gd
                .KdBarang = Penerimaan_AddNewRow_txtKodeItem.Text
                If .SelectOne(recStatus).Rows.Count > 0 Then
                    ' A non-current status can return a neighbouring item, so the code box is
                    ' overwritten with the code that was actually found.
                    If recStatus <> BussinessRules.DRAVANIXRecStatus.CurrentRecord Then
                        Penerimaan_AddNewRow_txtKodeItem.Text = .KdBarang.Value
                    End If
                    Penerimaan_AddNewRow_lblNamaItem.Text = .Nmdesc1.Value.Trim

                    If Penerimaan_AddNewRow_ddlSatuan.Items.Count > 0 Then Penerimaan_AddNewRow_ddlSatuan.Items.Clear()
                    CommonFunction.SetDropDownLisToSatuan(Penerimaan_AddNewRow_ddlSatuan, Trim(Penerimaan_AddNewRow_txtKodeItem.Text), False)

                    ' The big unit (Satuanbs) is selected first, and _OpenFaktor then reads that
                    ' selection to fill the factor box.
                    CommonFunction.SelectListItem(Penerimaan_AddNewRow_ddlSatuan, Trim(.Satuanbs.Value))

                    _OpenFaktor(BussinessRules.DRAVANIXRecStatus.CurrentRecord, 1)
                    ' The bonus state is read here and left as it is.
                    ' Bonus lines get zero price and zero discount.
                    If Not Penerimaan_AddNewRow_chkBonus.Checked Then
                        ' Chooses the price by unit. The small unit uses Hargadsr, the big unit
                        ' uses Hargadsrb, and any other unit uses Hargadsr times the factor. For
                        ' example, Hargadsr 2,500 with factor 4 gives "10,000.00".
                        Dim szSatuan As String = Penerimaan_AddNewRow_ddlSatuan.SelectedItem.Value.Trim
                        If szSatuan = .Satuankc.Value.Trim Then
                            Penerimaan_AddNewRow_txtharga.Text = Format(.Hargadsr.Value, "#,##0.00")
                        ElseIf szSatuan = .Satuanbs.Value.Trim Then
                            Penerimaan_AddNewRow_txtharga.Text = Format(.Hargadsrb.Value, "#,##0.00")
                        Else
                            ' The factor comes from the text box that _OpenFaktor filled just
                            ' above, so it must already hold a number.
                            Penerimaan_AddNewRow_txtharga.Text = Format(Convert.ToDouble(.Hargadsr.Value) * CType(Penerimaan_AddNewRow_txtFaktor.Text, Double), "#,##0.00")
                        End If
                        Penerimaan_AddNewRow_txtKuantitas.Text = "1"
                        Penerimaan_AddNewRow_txtDiskonPc.Text = Format(.Discount.Value, "#,##0.00")
                        Penerimaan_AddNewRow_txtDiskonRp.Text = "0.00"
                    Else
                        ' Bonus lines get a price of zero, quantity 1 and no discount.
                        Penerimaan_AddNewRow_txtharga.Text = "0.00"
                        Penerimaan_AddNewRow_txtKuantitas.Text = "1"
                        Penerimaan_AddNewRow_txtDiskonPc.Text = "0.00"
                        Penerimaan_AddNewRow_txtDiskonRp.Text = "0.00"
                    End If

                    Penerimaan_AddNewRow_txtAcc.Checked = False
                    Penerimaan_AddNewRow_txtNoPesan.Text = String.Empty
                    Penerimaan_AddNewRow_txtNoBatch.Text = String.Empty
                Else
                    ' Disposes before exiting, because Exit Sub skips the Dispose call after End
                    ' With.
                    If recStatus <> BussinessRules.DRAVANIXRecStatus.CurrentRecord Then gd.Dispose() : Exit Sub
                    Penerimaan_AddNewRow_lblNamaItem.Text = String.Empty
                    Penerimaan_AddNewRow_ddlSatuan.Items.Clear()
                    Penerimaan_AddNewRow_txtKuantitas.Text = "0.00"
                    Penerimaan_AddNewRow_txtharga.Text = "0.00"
                    Penerimaan_AddNewRow_chkBonus.Checked = False
                    Penerimaan_AddNewRow_txtDiskonPc.Text = "0.00"
                    Penerimaan_AddNewRow_txtDiskonRp.Text = "0.00"
                    Penerimaan_AddNewRow_txtDiskonPc2.Text = "0.00"
                    Penerimaan_AddNewRow_txtDiskonRp2.Text = "0.00"
                    Penerimaan_AddNewRow_txtJumlah.Text = "0.00"
                    Penerimaan_AddNewRow_chkBonus.Checked = False
                    Penerimaan_AddNewRow_txtAcc.Checked = False
                    Penerimaan_AddNewRow_txtNoPesan.Text = String.Empty
                    Penerimaan_AddNewRow_txtNoBatch.Text = String.Empty
                End If
            End With
            gd.Dispose()
            gd = Nothing
        End Sub

        ''' <summary>
        ''' Recomputes the price after the unit changes. If there is no order number, the price
        ''' comes from the item master as in _OpenItem. If there is an order number, the order
        ''' line's price is converted to the chosen unit. For bonus lines, only the factor is
        ''' refreshed and the price stays as it is.
        ''' </summary>
        Private Sub _PilihSatuan(ByVal recStatus As BussinessRules.DRAVANIXRecStatus)
            If Len(Penerimaan_AddNewRow_txtNoPesan.Text.Trim) = 0 Then
                If Len(Penerimaan_AddNewRow_txtKodeItem.Text.Trim) = 0 Then Exit Sub
                Dim gd = New BussinessRules.inventoryItem
                With gd
                    .KdBarang = Penerimaan_AddNewRow_txtKodeItem.Text.Trim
                    If .SelectOne(recStatus).Rows.Count > 0 Then
                        If recStatus <> BussinessRules.DRAVANIXRecStatus.CurrentRecord Then
                            Penerimaan_AddNewRow_txtKodeItem.Text = .KdBarang.Value
                        End If
                        'Cek hrga bnya.
                        If Not Penerimaan_AddNewRow_chkBonus.Checked Then
                            ' The factor is refreshed for the newly chosen unit before any branch
                            ' uses the factor box.
                            _OpenFaktor(BussinessRules.DRAVANIXRecStatus.CurrentRecord, 1)
                            Dim opsi As String = Penerimaan_AddNewRow_ddlSatuan.SelectedItem.Value.Trim
                            If opsi = .Satuankc.Value.Trim Then
                                Penerimaan_AddNewRow_txtharga.Text = Format(.Hargadsr.Value, "#,##0.00")
                            ElseIf opsi = .Satuanbs.Value.Trim Then
                                Penerimaan_AddNewRow_txtharga.Text = Format(.Hargadsrb.Value, "#,##0.00")

                            Else
                                Penerimaan_AddNewRow_txtharga.Text = Format(Convert.ToDouble(.Hargadsr.Value) * CType(Penerimaan_AddNewRow_txtFaktor.Text, Double), "#,##0.00")
                            End If
                        Else
                            _OpenFaktor(BussinessRules.DRAVANIXRecStatus.CurrentRecord, 1)
                        End If
                    Else
                        ' On a miss with a non-current status, the method returns without touching
                        ' the form.
                        If recStatus <> BussinessRules.DRAVANIXRecStatus.CurrentRecord Then gd.Dispose() : Exit Sub
                        Penerimaan_AddNewRow_ddlSatuan.Items.Clear()
                        Penerimaan_AddNewRow_txtharga.Text = String.Empty
                    End If
                End With
                gd.Dispose()
                gd = Nothing
            Else
                If Len(Penerimaan_AddNewRow_txtKodeItem.Text.Trim) = 0 Then Exit Sub
                Dim pesID = New BussinessRules.pesananHD
                With pesID
                    ' Looks up the order line through the counter GUID that _OpenCounter stored in
                    ' the hidden counter box.
                    .Counterdt = New SqlTypes.SqlGuid(Trim(Penerimaan_AddNewRow_txtCounter.Text.ToUpper))
                    If .SelectByCounter(recStatus).Rows.Count > 0 Then

                        If recStatus <> BussinessRules.DRAVANIXRecStatus.CurrentRecord Then
                            Penerimaan_AddNewRow_txtKodeItem.Text = .Kdbarangdt.Value
                        End If
                        If Not Penerimaan_AddNewRow_chkBonus.Checked Then
                            _OpenFaktor(BussinessRules.DRAVANIXRecStatus.CurrentRecord, 1)
                            Dim opsi As String = Penerimaan_AddNewRow_ddlSatuan.SelectedItem.Value.Trim
                            If opsi = .satuankc.Value.Trim Then
                                ' If the order was placed in the small unit, its price is used as
                                ' is. Otherwise it is divided by the order factor. For example,
                                ' 120,000 with factor 12 gives 10,000.00.
                                If .Satuandt.Value = .satuankc.Value Then
                                    Penerimaan_AddNewRow_txtharga.Text = Format(.Hargadt.Value, "#,##0.00")
                                Else
                                    Penerimaan_AddNewRow_txtharga.Text = Format(.Hargadt.Value / .Faktordt.Value, "#,##0.00")
                                End If

                            ElseIf opsi = .satuanbs.Value.Trim Then
                                ' If the order was placed in the big unit, its price is kept.
                                ' Otherwise it is multiplied by the order factor. For example,
                                ' 10,000 × 12 gives 120,000.00.
                                If .Satuandt.Value = .satuanbs.Value Then
                                    Penerimaan_AddNewRow_txtharga.Text = Format(.Hargadt.Value, "#,##0.00")
                                Else
                                    Penerimaan_AddNewRow_txtharga.Text = Format(.Hargadt.Value * .Faktordt.Value, "#,##0.00")
                                End If
                            Else
                                ' For any other unit, the order price is divided by the order
                                ' factor and multiplied by the chosen unit's factor. For example,
                                ' 120,000 / 12 × 6 gives 60,000.00.
                                Penerimaan_AddNewRow_txtharga.Text = Format(.Hargadt.Value / .Faktordt.Value * CType(Penerimaan_AddNewRow_txtFaktor.Text, Double), "#,##0.00")
                            End If
                        Else
                            _OpenFaktor(BussinessRules.DRAVANIXRecStatus.CurrentRecord, 1)
                        End If
                    Else
                        If recStatus <> BussinessRules.DRAVANIXRecStatus.CurrentRecord Then pesID.Dispose() : Exit Sub
                        Penerimaan_AddNewRow_ddlSatuan.Items.Clear()
                        Penerimaan_AddNewRow_txtharga.Text = String.Empty
                    End If
                End With
                pesID.Dispose()
                pesID = Nothing
            End If

        End Sub

        ''' <summary>
        ''' Fills the factor box from the factor table for the item and the selected unit. If no
        ''' item code or no selected unit exists, the method returns and the box keeps its old
        ''' value. A found factor is formatted as "#,##0.00". A miss writes opfaktor as a plain
        ''' number, so the default shows "1" rather than "1.00".
        ''' </summary>
        Private Sub _OpenFaktor(ByVal recStatus As BussinessRules.DRAVANIXRecStatus, Optional ByVal opfaktor As Double = 1)
            If Len(Penerimaan_AddNewRow_txtKodeItem.Text.Trim()) = 0 Then Exit Sub
            If IsNothing(Penerimaan_AddNewRow_ddlSatuan.SelectedItem) Then Exit Sub
            Dim fk = New BussinessRules.faktor
            With fk
                .KdBarang = Penerimaan_AddNewRow_txtKodeItem.Text.Trim
                .Satuanalt = Penerimaan_AddNewRow_ddlSatuan.SelectedItem.Value.Trim
                If .SelectOne(recStatus).Rows.Count > 0 Then
                    Penerimaan_AddNewRow_txtFaktor.Text = Format(.Faktor.Value, "#,##0.00")
                Else
                    Penerimaan_AddNewRow_txtFaktor.Text = opfaktor
                End If
            End With
            fk.Dispose()
            fk = Nothing
        End Sub

        ''' <summary>
        ''' Stops a second bonus line, or a third line, for the same item on a saved receipt. It is
        ''' skipped when there is no receipt number. No existing rows passes. One existing row
        ''' throws only when both the new row and the existing row are bonus. Two or more existing
        ''' rows always throw.
        ''' </summary>
        Private Sub _CekPerItem()
            If Len(Trim(txtNoPenerimaan.Text)) = 0 Then Exit Sub

            Dim ds As DataTable
            Dim dr As DataRow()
            Dim i As Integer
            Dim obj As New BussinessRules.penerimaanDT
            With obj
                .Noterima = Trim(txtNoPenerimaan.Text)
                .Kdbarang = Trim(Penerimaan_AddNewRow_txtKodeItem.Text)
                ' The object is disposed right after the query; only the returned DataTable is
                ' used below.
                ds = .SelectForValidationBonus
            End With
            obj.Dispose()
            obj = Nothing

            ' Select() with no filter returns every row of the table as an array.
            dr = ds.Select
            If dr.Length > 0 Then
                If dr.Length < 2 Then
                    ' This branch is reached only with exactly one row, so the loop body runs
                    ' once, for index 0.
                    For i = 1 To dr.Length
                        If Penerimaan_AddNewRow_chkBonus.Checked Then
                            If CType(dr(i - 1)("bonus"), Boolean) Then
                                Throw New Exception("Anda telah memasukkan Item bonus untuk Kode Item ini!")
                            End If
                        End If
                    Next i
                Else
                    ' Any count of two or more throws, whether the new row is bonus or not. The
                    ' message says a purchase line and a bonus line already exist for this item.
                    Throw New Exception("Anda telah memasukkan Item beli dan Item bonus untuk Kode Item ini!")
                End If
            End If
        End Sub

    End Class
End Namespace
