' Event handlers for a page that edits a header with line rows. Five handlers recompute the final
' total from the line total, a percent or amount discount, an optional tax rate, freight, stamp
' duty and a down payment, using the same formula. The grid's commands open a shared row panel,
' either blank or filled from a row; the panel's Add button validates, checks authorization and
' then saves the row. Other handlers switch between the header and order-copy panels, show the
' selected currency's description on eight labels, and set toolbar buttons from edit and delete
' rights. Every handler reads and writes page controls directly, so the controls are the only
' state the handlers share.
#Region "Custom Namespaces"
Imports System.Data.SqlTypes
Imports DRAVANIX.BussinessRules
Imports DRAVANIX.Concept
Imports DRAVANIX.Common
#End Region

Namespace Web.secure.transaksi.Farmasi.Pembelian.PenerimaanBarang
    Partial Public Class penerimaanBarang
        Inherits PageBase

#Region "Function Hitungan Total Akhir Materai, Diskon dan Ongkos Angkut"
        ''' <summary>
        ''' Every input is parsed again from its control on each change, so nothing is cached
        ''' between postbacks. CType throws InvalidCastException on empty or non-numeric text, so
        ''' each field must hold a number. Example with tax checked: total 1,000,000, discount 10,
        ''' tax 10, freight 50,000, stamp 6,000, down payment 100,000. The discount amount is
        ''' 100,000 and the tax is 10% of 900,000, or 90,000. The final total is 1,000,000 − 100,000
        ''' + 90,000 + 50,000 + 6,000 − 100,000 = 946,000. Unchecked, it is 856,000.
        ''' </summary>
        Private Sub txtMaterai_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaterai.TextChanged
            Dim total As Double = 0
            Dim totalDiskon As Double = 0
            Dim totalakhir As Double = 0
            Dim ongkosangkut As Decimal = 0
            Dim DP As Decimal = 0
            Dim materai As Double = 0
            Dim materaiTxt As Double

            ' The tax rate is read as a percent from a label, not from an editable field, and it
            ' is read even when the tax checkbox is off.
            Dim pajak As Double = CType(lblPPn.Text, Double)

            total = CType(lblTotal.Text, Double)
            totalDiskon = CType(txtHdDiskonPc.Text, Double)
            ongkosangkut = CType(txtOngkos.Text, Decimal)
            DP = CType(txtDP.Text, Decimal)
            materaiTxt = CType(txtMaterai.Text, Double)

            ' The percent field is the source here, and the variable is overwritten with the
            ' amount it yields, e.g. 10 on 1,000,000 gives 100,000.
            totalDiskon = total * totalDiskon / 100
            ' Tax applies only to the discounted total. Freight, stamp duty and the down payment
            ' are added or subtracted after it and are never taxed.
            If chkPPn.Checked = False Then
                totalakhir = total - totalDiskon + ongkosangkut + materaiTxt - DP
                txtPPn.Text = "0.00"
            Else
                totalakhir = total - totalDiskon + ((total - totalDiskon) * pajak / 100) + ongkosangkut + materaiTxt - DP
                ' The tax amount shown is formatted with thousands separators, so later CType
                ' reads of these fields depend on the current culture accepting that format.
                txtPPn.Text = Format(((total - totalDiskon) * pajak / 100), "#,##0.00")
            End If

            ' The amount field is always rewritten from the percent, so after this handler the two
            ' discount fields agree.
            txtHdDiskonRp.Text = Format(totalDiskon, "#,##0.00")
            lblTotalAkhir.Text = Format(totalakhir, "#,##0.00")

        End Sub
        ''' <summary>
        ''' Same calculation as the stamp-duty handler. A change to the formula must be repeated in
        ''' all five total handlers, or the result will depend on which field was edited last.
        ''' </summary>
        Private Sub txtOngkos_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtOngkos.TextChanged
            Dim total As Double = 0
            Dim totalDiskon As Double = 0
            Dim totalakhir As Double = 0
            Dim ongkosangkut As Decimal = 0
            Dim DP As Decimal = 0
            Dim materai As Double = 0


            Dim pajak As Double = CType(lblPPn.Text, Double)

            total = CType(lblTotal.Text, Double)
            totalDiskon = CType(txtHdDiskonPc.Text, Double)
            ongkosangkut = CType(txtOngkos.Text, Decimal)
            DP = CType(txtDP.Text, Decimal)
            materai = CType(txtMaterai.Text, Double)

            totalDiskon = total * totalDiskon / 100
            If chkPPn.Checked = False Then
                totalakhir = total - totalDiskon + ongkosangkut + materai - DP
                txtPPn.Text = "0.00"
            Else
                totalakhir = total - totalDiskon + ((total - totalDiskon) * pajak / 100) + ongkosangkut + materai - DP
                txtPPn.Text = Format(((total - totalDiskon) * pajak / 100), "#,##0.00")
            End If


            txtHdDiskonRp.Text = Format(totalDiskon, "#,##0.00")
            lblTotalAkhir.Text = Format(totalakhir, "#,##0.00")
        End Sub

        ''' <summary>
        ''' Same calculation again, run when the down payment changes. The down payment is
        ''' subtracted last and can push the final total below zero, because nothing here checks the
        ''' sign.
        ''' </summary>
        Private Sub txtDP_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDP.TextChanged
            Dim total As Double = 0
            Dim totalDiskon As Double = 0
            Dim totalakhir As Double = 0
            Dim ongkosangkut As Decimal = 0
            Dim DP As Decimal = 0
            Dim materai As Double = 0

            Dim pajak As Double = CType(lblPPn.Text, Double)

            total = CType(lblTotal.Text, Double)
            totalDiskon = CType(txtHdDiskonPc.Text, Double)
            ongkosangkut = CType(txtOngkos.Text, Decimal)
            DP = CType(txtDP.Text, Decimal)
            materai = CType(txtMaterai.Text, Double)

            totalDiskon = total * totalDiskon / 100
            If chkPPn.Checked = False Then
                totalakhir = total - totalDiskon + ongkosangkut + materai - DP
                txtPPn.Text = "0.00"
            Else
                totalakhir = total - totalDiskon + ((total - totalDiskon) * pajak / 100) + ongkosangkut + materai - DP
                txtPPn.Text = Format(((total - totalDiskon) * pajak / 100), "#,##0.00")
            End If
            txtHdDiskonRp.Text = Format(totalDiskon, "#,##0.00")
            lblTotalAkhir.Text = Format(totalakhir, "#,##0.00")

        End Sub

        ''' <summary>
        ''' This is the percent-driven version of the calculation. The tax checkbox handler calls it
        ''' directly, so toggling tax recomputes from the percent and overwrites any amount typed
        ''' earlier.
        ''' </summary>
        Private Sub txtHdDiskonPc_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHdDiskonPc.TextChanged

            Dim total As Double = 0
            Dim totalDiskon As Double = 0
            Dim totalakhir As Double = 0
            Dim ongkosangkut As Decimal = 0
            Dim DP As Decimal = 0
            Dim materai As Double = 0


            Dim pajak As Double = CType(lblPPn.Text, Double)

            total = CType(lblTotal.Text, Double)
            totalDiskon = CType(txtHdDiskonPc.Text, Double)
            materai = CType(txtMaterai.Text, Double)
            ongkosangkut = CType(txtOngkos.Text, Decimal)
            DP = CType(txtDP.Text, Decimal)

            totalDiskon = total * totalDiskon / 100
            If chkPPn.Checked = False Then
                totalakhir = total - totalDiskon + ongkosangkut + materai - DP
                txtPPn.Text = "0.00"
            Else
                totalakhir = total - totalDiskon + ((total - totalDiskon) * pajak / 100) + ongkosangkut + materai - DP
                txtPPn.Text = Format(((total - totalDiskon) * pajak / 100), "#,##0.00")
            End If

            txtHdDiskonRp.Text = Format(totalDiskon, "#,##0.00")
            lblTotalAkhir.Text = Format(totalakhir, "#,##0.00")
        End Sub

        ''' <summary>
        ''' This handler runs the reverse direction: the typed amount is the source and the percent
        ''' is derived from it. Setting Text in code does not raise TextChanged in the same request,
        ''' so writing the percent field here does not start the percent handler.
        ''' </summary>
        Private Sub txtHdDiskonRp_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHdDiskonRp.TextChanged

            Dim total As Double = 0
            Dim totalDiskonPc As Double = 0
            Dim totalakhir As Double = 0
            Dim ongkosangkut As Decimal = 0
            Dim DP As Decimal = 0
            Dim materai As Double = 0

            Dim pajak As Double = CType(lblPPn.Text, Double)

            total = CType(lblTotal.Text, Double)
            ' Despite its name, this variable holds the discount amount read from the amount
            ' field, not a percent.
            totalDiskonPc = CType(txtHdDiskonRp.Text, Double)
            ongkosangkut = CType(txtOngkos.Text, Decimal)
            DP = CType(txtDP.Text, Decimal)

            ' A discount larger than the receipt total shows a message box and puts back the
            ' amount of the current percent; no other field is updated.
            If total < totalDiskonPc Then
                CommonFunction.MsgBox(Me, "Diskon tidak boleh melebihi jumlah penerimaan !")
                ' The reverted amount comes from whatever the percent field holds, so it restores
                ' the last accepted discount.
                txtHdDiskonRp.Text = Format(total * CType(txtHdDiskonPc.Text, Double) / 100, "#,##0.00")
                Exit Sub
            Else
                ' The typed amount is turned into a percent rounded to two decimals; the amount
                ' itself is kept as typed. For example, a total of 1,000,000 with 3,333 typed gives
                ' 0.33 percent, and the amount stays 3,333.
                txtHdDiskonPc.Text = Format(If(total = 0, 0, totalDiskonPc / total * 100), "#,##0.00")
            End If
            ' Stamp duty is parsed only after the discount check passes, so a rejected amount
            ' never requires this field to be numeric.
            materai = CType(txtMaterai.Text, Double)

            ' Here the typed amount is subtracted directly, without the rounded percent, so the
            ' totals match the amount exactly. For example, 3,333 off 1,000,000 leaves 996,667 and
            ' not 996,700.
            If chkPPn.Checked = False Then
                totalakhir = total - totalDiskonPc + ongkosangkut + materai - DP
                txtPPn.Text = "0.00"
            Else
                totalakhir = total - totalDiskonPc + ((total - totalDiskonPc) * pajak / 100) + ongkosangkut + materai - DP
                txtPPn.Text = Format(((total - totalDiskonPc) * pajak / 100), "#,##0.00")
            End If

            txtHdDiskonRp.Text = Format(totalDiskonPc, "#,##0.00")
            lblTotalAkhir.Text = Format(totalakhir, "#,##0.00")
        End Sub

#End Region

#Region "Akses Item"
        ''' <summary>
        ''' A non-empty item code loads the item and then its unit factor, in that order. An empty
        ''' code resets the row to neutral defaults: factor 1, quantity 0, price 0, rate 1,
        ''' discounts 0, bonus and acceptance unchecked, and order and batch numbers blank.
        ''' </summary>
        Private Sub Penerimaan_AddNewRow_txtKodeItem_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Penerimaan_AddNewRow_txtKodeItem.TextChanged
            If Len(Penerimaan_AddNewRow_txtKodeItem.Text) > 0 Then
                _OpenItem(DRAVANIXRecStatus.CurrentRecord)
                ' The trailing 1 passed to _OpenFaktor is the same value used when the unit
                ' changes.
                _OpenFaktor(DRAVANIXRecStatus.CurrentRecord, 1)
            Else
                Penerimaan_AddNewRow_lblNamaItem.Text = String.Empty
                ' Clearing the unit list makes sure no unit from the previous item stays
                ' selectable for a blank code.
                Penerimaan_AddNewRow_ddlSatuan.Items.Clear()
                Penerimaan_AddNewRow_txtFaktor.Text = "1.00"
                Penerimaan_AddNewRow_txtKuantitas.Text = "0.00"
                Penerimaan_AddNewRow_txtharga.Text = "0.00"
                Penerimaan_AddNewRow_txtKurs.Text = "1.00"
                Penerimaan_AddNewRow_chkBonus.Checked = False
                Penerimaan_AddNewRow_txtDiskonPc.Text = "0.00"
                Penerimaan_AddNewRow_txtDiskonRp.Text = "0.00"
                Penerimaan_AddNewRow_chkBonus.Checked = False
                Penerimaan_AddNewRow_txtAcc.Checked = False
                Penerimaan_AddNewRow_txtNoPesan.Text = String.Empty
                Penerimaan_AddNewRow_txtNoBatch.Text = String.Empty
            End If
        End Sub
        ''' <summary>
        ''' Changing the unit re-runs _PilihSatuan and then reloads the factor, so the factor always
        ''' follows the unit that is now selected.
        ''' </summary>
        Private Sub Penerimaan_AddNewRow_ddlSatuan_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Penerimaan_AddNewRow_ddlSatuan.SelectedIndexChanged
            _PilihSatuan(DRAVANIXRecStatus.CurrentRecord)
            _OpenFaktor(DRAVANIXRecStatus.CurrentRecord, 1)
        End Sub
        ''' <summary>
        ''' Done discards the panel's contents without saving. Clearing happens before hiding, so
        ''' the next open starts from blank fields.
        ''' </summary>
        Private Sub Penerimaan_btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Penerimaan_btnDone.Click
            clearAddNewRow()
            CommonFunction.ShowPanel(panelPenerimaanAddNewRow, False)
        End Sub
        ''' <summary>
        ''' A row is saved only after page validation passes and the user group is authorized for
        ''' the chosen warehouse and location under the "FM_" prefix. The location dropdown must
        ''' have a selected item, or reading its value throws.
        ''' </summary>
        Private Sub Penerimaan_btnAddNewRow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Penerimaan_btnAddNewRow.Click
            Page.Validate()
            If Not Page.IsValid Then Exit Sub
            If Not DRAVANIX.Common.Methods.OtorisasiUserGroupGudangLokasi(LoggedOnUserGroupID.Trim, txtGudang.Text.Trim, ddlLokasi.SelectedItem.Value.Trim, "FM_") Then
                ' The refusal message names the warehouse label and the location text, and the row
                ' panel stays open so the user can change the selection.
                CommonFunction.MsgBox(Me, "Anda Tidak Memiliki Otorisasi Untuk Melakukan Transaksi Di Gudang " + lblNamaGudang.Text.Trim + " dan Lokasi " + ddlLokasi.SelectedItem.Text.Trim)
                Exit Sub
            End If

            ' The item code and expiry text are trimmed before they are passed on, so padded input
            ' is checked in the same form it is saved.
            CommonFunction.cekExpired(Trim(Penerimaan_AddNewRow_txtKodeItem.Text), Trim(Penerimaan_AddNewRow_txtExpired.Text))

            ' hitungDiskon runs before AddNewPenerimaan, so whatever it computes is in place when
            ' the row is added.
            hitungDiskon()

            ' After the row is added the panel is cleared and hidden, the same as the Done button,
            ' so the next row starts empty.
            AddNewPenerimaan(False, "", 1)
            clearAddNewRow()
            CommonFunction.ShowPanel(panelPenerimaanAddNewRow, False)
        End Sub
#End Region

#Region "Grid Penerimaan"
        ''' <summary>
        ''' The add, delete and edit commands each start with the same posting check. When the
        ''' record is posted, each one shows a message, reloads the record through _Open and stops
        ''' without changing anything.
        ''' </summary>
        Private Sub gridPenerimaan_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles gridPenerimaan.ItemCommand
            Debug.WriteLine(e.CommandName)
            Select Case e.CommandName
                ' A row added from the grid's own add command is forced to be a bonus row. The
                ' checkbox is locked on, price and rate are fixed at 0 and 1, both discount pairs
                ' are zeroed and disabled, the non-bonus panel is hidden and the batch number
                ' stays editable.
                Case ("_AddNewRow")
                    If IsPosting() Then
                        CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa ditambah lagi.")
                        _Open(DRAVANIXRecStatus.CurrentRecord, "")
                        Exit Sub
                    End If
                    CommonFunction.ShowPanel(panelPenerimaanAddNewRow, True)
                    ' The panel is cleared before these fields are set, so the bonus defaults are
                    ' not wiped by the clearing.
                    clearAddNewRow()
                    Penerimaan_AddNewRow_txtharga.Enabled = False
                    Penerimaan_AddNewRow_txtharga.Text = "0.00"
                    Penerimaan_AddNewRow_txtKurs.Enabled = False
                    Penerimaan_AddNewRow_txtKurs.Text = "1.00"
                    Penerimaan_AddNewRow_txtDiskonPc.Enabled = False
                    Penerimaan_AddNewRow_txtDiskonPc.Text = "0.00"
                    Penerimaan_AddNewRow_txtDiskonRp.Enabled = False
                    Penerimaan_AddNewRow_txtDiskonRp.Text = "0.00"
                    Penerimaan_AddNewRow_txtDiskonPc2.Enabled = False
                    Penerimaan_AddNewRow_txtDiskonPc2.Text = "0.00"
                    Penerimaan_AddNewRow_txtDiskonRp2.Enabled = False
                    Penerimaan_AddNewRow_txtDiskonRp2.Text = "0.00"
                    Penerimaan_AddNewRow_chkBonus.Enabled = False
                    Penerimaan_AddNewRow_chkBonus.Checked = True
                    CommonFunction.ShowPanel(pnlNotBonus, False)
                    Penerimaan_AddNewRow_txtNoBatch.ReadOnly = False
                ' Delete stores the row's data key in the hidden counter field before calling
                ' _deletePenerimaan with the item code. The key must be a Guid, or the cast
                ' throws. If the item code label is missing, nothing is deleted, but the counter
                ' field has still been overwritten.
                Case ("__delete")
                    If IsPosting() Then
                        CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa dihapus.")
                        _Open(DRAVANIXRecStatus.CurrentRecord, "")
                        Exit Sub
                    End If
                    Dim _lblKodeItem As Label = e.Item.FindControl("_lblKodeItem")
                    Penerimaan_AddNewRow_txtCounterTerima.Text = CType(gridPenerimaan.DataKeys.Item(e.Item.ItemIndex), Guid).ToString
                    If Not _lblKodeItem Is Nothing Then _deletePenerimaan(_lblKodeItem.Text)
                ' Edit copies the clicked row's labels into the shared row panel, and the panel's
                ' Add button saves it. The template must contain every control looked up below,
                ' because a missing one makes the Trim or Checked access throw
                ' NullReferenceException.
                Case ("Edit")
                    If IsPosting() Then
                        CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa diubah.")
                        _Open(DRAVANIXRecStatus.CurrentRecord, "")
                        Exit Sub
                    End If
                    'messagebox add edit telah memilih status bonus
                    fBonus = False
                    CommonFunction.ShowPanel(panelPenerimaanAddNewRow, True)
                    Dim _chkAcc As CheckBox
                    Dim _lblCounter As Label
                    Dim _lblKurs As Label
                    Dim _lblCatatan As Label
                    Dim _lblFaktor As Label
                    Dim _chkBonus As CheckBox
                    Dim _lblDiskonPc As Label
                    Dim _lblDiskonRp As Label
                    Dim _lblDiskonPc2 As Label
                    Dim _lblDiskonRp2 As Label
                    Dim _lblHarga As Label
                    Dim _lblNoBatch As Label
                    Dim _lblExpired As Label
                    Dim _lblSubTotal As Label
                    Dim _lblKodeItem As Label
                    Dim _lblNamaItem As Label
                    Dim _lblSatuan As Label
                    Dim _lblKuantitas As Label
                    Dim _lblNoPesan As Label
                    _lblCounter = e.Item.FindControl("_lblCounter")
                    _lblKodeItem = e.Item.FindControl("_lblKodeItem")
                    _lblNamaItem = e.Item.FindControl("_lblNamaItem")
                    _lblKuantitas = e.Item.FindControl("_lblKuantitas")
                    _lblSatuan = e.Item.FindControl("_lblSatuan")
                    _lblFaktor = e.Item.FindControl("_lblFaktor")
                    _lblHarga = e.Item.FindControl("_lblHarga")
                    _lblDiskonPc = e.Item.FindControl("_lblDiskonPc")
                    _lblDiskonRp = e.Item.FindControl("_lblDiskonRp")
                    _lblDiskonPc2 = e.Item.FindControl("_lblDiskonPc2")
                    _lblDiskonRp2 = e.Item.FindControl("_lblDiskonRp2")
                    _lblSubTotal = e.Item.FindControl("_lblSubTotal")
                    _lblExpired = e.Item.FindControl("_lblExpired")
                    _lblKurs = e.Item.FindControl("_lblKurs")
                    _chkAcc = e.Item.FindControl("_chkAcc")
                    _lblNoPesan = e.Item.FindControl("_lblNoPesan")
                    _chkBonus = e.Item.FindControl("_chkBonus")
                    _lblNoBatch = e.Item.FindControl("_lblNoBatch")
                    _lblCatatan = e.Item.FindControl("_lblCatatan")
                    ' The row key and counter are placed in hidden fields first, so the save path
                    ' can tell an edit apart from a new row.
                    Penerimaan_AddNewRow_txtCounterTerima.Text = CType(gridPenerimaan.DataKeys.Item(e.Item.ItemIndex), Guid).ToString
                    Penerimaan_AddNewRow_txtCounter.Text = Trim(_lblCounter.Text)
                    Penerimaan_AddNewRow_txtKodeItem.Text = Trim(_lblKodeItem.Text)
                    ' The non-bonus panel is shown only for non-bonus rows. It is set before the
                    ' unit list is loaded and the fields are filled.
                    If _chkBonus.Checked Then
                        CommonFunction.ShowPanel(pnlNotBonus, False)
                    Else
                        CommonFunction.ShowPanel(pnlNotBonus, True)
                    End If
                    ' The unit list is loaded after the item code field is set, and the row's unit
                    ' is selected from it only at the end of this branch.
                    loadSatuanItem(DRAVANIXRecStatus.CurrentRecord)
                    ' Both branches zero the price, rate and discounts, but the row's own values
                    ' overwrite them further down. In effect the branches decide which fields are
                    ' enabled. When editing, the batch number is read-only in both branches.
                    If _chkBonus.Checked Then
                        Penerimaan_AddNewRow_txtharga.Enabled = False
                        Penerimaan_AddNewRow_txtharga.Text = "0.00"
                        Penerimaan_AddNewRow_txtKurs.Enabled = False
                        Penerimaan_AddNewRow_txtKurs.Text = "1.00"
                        Penerimaan_AddNewRow_txtDiskonPc.Enabled = False
                        Penerimaan_AddNewRow_txtDiskonPc.Text = "0.00"
                        Penerimaan_AddNewRow_txtDiskonRp.Enabled = False
                        Penerimaan_AddNewRow_txtDiskonRp.Text = "0.00"
                        Penerimaan_AddNewRow_txtDiskonPc2.Enabled = False
                        Penerimaan_AddNewRow_txtDiskonPc2.Text = "0.00"
                        Penerimaan_AddNewRow_txtDiskonRp2.Enabled = False
                        Penerimaan_AddNewRow_txtDiskonRp2.Text = "0.00"
                        Penerimaan_AddNewRow_chkBonus.Enabled = False
                        Penerimaan_AddNewRow_chkBonus.Checked = True
                        Penerimaan_AddNewRow_txtNoBatch.ReadOnly = True
                    Else
                        Penerimaan_AddNewRow_txtharga.Enabled = True
                        Penerimaan_AddNewRow_txtharga.Text = "0.00"
                        Penerimaan_AddNewRow_txtKurs.Enabled = True
                        Penerimaan_AddNewRow_txtKurs.Text = "1.00"
                        Penerimaan_AddNewRow_txtDiskonPc.Enabled = True
                        Penerimaan_AddNewRow_txtDiskonPc.Text = "0.00"
                        Penerimaan_AddNewRow_txtDiskonRp.Enabled = True
                        Penerimaan_AddNewRow_txtDiskonRp.Text = "0.00"
                        Penerimaan_AddNewRow_txtDiskonPc2.Enabled = True
                        Penerimaan_AddNewRow_txtDiskonPc2.Text = "0.00"
                        Penerimaan_AddNewRow_txtDiskonRp2.Enabled = True
                        Penerimaan_AddNewRow_txtDiskonRp2.Text = "0.00"
                        Penerimaan_AddNewRow_chkBonus.Enabled = False
                        Penerimaan_AddNewRow_chkBonus.Checked = False
                        Penerimaan_AddNewRow_txtNoBatch.ReadOnly = True
                    End If
                    ' The item code and the bonus checkbox are locked when editing, so an edited
                    ' row keeps its item and its bonus status.
                    Penerimaan_AddNewRow_chkBonus.Enabled = False
                    Penerimaan_AddNewRow_txtKodeItem.Enabled = False
                    Penerimaan_AddNewRow_lblNamaItem.Text = Trim(_lblNamaItem.Text)
                    Penerimaan_AddNewRow_txtKuantitas.Text = Trim(_lblKuantitas.Text)
                    Penerimaan_AddNewRow_txtFaktor.Text = Trim(_lblFaktor.Text)
                    'Simpan nilai faktor original satuan pembeliaan
                    Penerimaan_AddNewRow_txtFaktorPsn.Text = Trim(_lblFaktor.Text)
                    Penerimaan_AddNewRow_txtharga.Text = Trim(_lblHarga.Text)
                    Penerimaan_AddNewRow_txtDiskonPc.Text = Trim(_lblDiskonPc.Text)
                    Penerimaan_AddNewRow_txtDiskonRp.Text = Trim(_lblDiskonRp.Text)
                    Penerimaan_AddNewRow_txtDiskonPc2.Text = Trim(_lblDiskonPc2.Text)
                    Penerimaan_AddNewRow_txtDiskonRp2.Text = Trim(_lblDiskonRp2.Text)
                    Penerimaan_AddNewRow_txtJumlah.Text = Trim(_lblSubTotal.Text)
                    ' Restoring the checkbox in code does not raise its CheckedChanged handler, so
                    ' the enabled state set above is kept.
                    Penerimaan_AddNewRow_chkBonus.Checked = _chkBonus.Checked
                    Penerimaan_AddNewRow_txtExpired.Text = Trim(_lblExpired.Text)
                    Penerimaan_AddNewRow_txtKurs.Text = Trim(_lblKurs.Text)
                    Penerimaan_AddNewRow_txtAcc.Checked = _chkAcc.Checked
                    Penerimaan_AddNewRow_txtNoPesan.Text = Trim(_lblNoPesan.Text)
                    Penerimaan_AddNewRow_txtNoBatch.Text = Trim(_lblNoBatch.Text)
                    ' The unit is matched against the loaded list by the row's displayed unit
                    ' text.
                    CommonFunction.SelectListItem(Penerimaan_AddNewRow_ddlSatuan, Trim(_lblSatuan.Text))
            End Select
        End Sub
        ''' <summary>
        ''' Delete buttons in data rows get a client-side confirmation. If the script returns false,
        ''' the click does not post back, so the delete command never reaches ItemCommand.
        ''' </summary>
        Private Sub gridPenerimaan_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridPenerimaan.ItemCreated
            Select Case e.Item.ItemType
                Case ListItemType.Item, ListItemType.AlternatingItem
                    Dim _ibtnDelete As ImageButton = e.Item.FindControl("__ibtnDelete")
                    If Not _ibtnDelete Is Nothing Then
                        _ibtnDelete.Attributes.Add("OnClick", "javascript:return dlgDeleteRecordInGrid();")
                    End If
            End Select
        End Sub
#End Region

#Region "Check Box Bonus"
        ''' <summary>
        ''' Checking bonus forces the price to 0 and the rate to 1 and locks both. Unchecking
        ''' re-enables them and calls _PilihSatuan, instead of restoring the price typed earlier.
        ''' </summary>
        Private Sub Penerimaan_AddNewRow_chkBonus_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Penerimaan_AddNewRow_chkBonus.CheckedChanged
            If Penerimaan_AddNewRow_chkBonus.Checked Then
                Penerimaan_AddNewRow_txtharga.Text = "0.00"
                Penerimaan_AddNewRow_txtharga.Enabled = False
                Penerimaan_AddNewRow_txtKurs.Text = "1.00"
                Penerimaan_AddNewRow_txtKurs.Enabled = False
            Else
                _PilihSatuan(DRAVANIXRecStatus.CurrentRecord)
                Penerimaan_AddNewRow_txtharga.Enabled = True
                Penerimaan_AddNewRow_txtKurs.Enabled = True
            End If
        End Sub
#End Region

#Region "Function Salin Pesanan"
        ''' <summary>
        ''' Copying from orders is refused once the record is posted. Otherwise the header and row
        ''' panels are hidden, the copy panel is shown and its grid is refreshed before the user
        ''' sees it.
        ''' </summary>
        Private Sub btnSalinPesanan_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSalinPesanan.Click
            Page.Validate()
            If Not Page.IsValid Then Exit Sub
            If IsPosting() Then
                CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa ditambah.")
                _Open(DRAVANIXRecStatus.CurrentRecord, "")
                Exit Sub
            End If
            CommonFunction.ShowPanel(panelHeader, False)
            CommonFunction.ShowPanel(panelPenerimaanAddNewRow, False)
            CommonFunction.ShowPanel(PanelSalinPesanan, True)
            UpdateViewGridSalinPesanan()
        End Sub

        ''' <summary>
        ''' After the copy, the currency dropdown is disabled, so the currency stays fixed once
        ''' order lines have been brought in.
        ''' </summary>
        Private Sub btnSavePesanan_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSavePesanan.Click
            Page.Validate()
            If Not Page.IsValid Then Exit Sub
            SalinPesanan()
            ddlMataUang.Enabled = False
        End Sub

        ''' <summary>
        ''' Cancel only switches panels back. It leaves the copy grid and the row fields as they
        ''' are.
        ''' </summary>
        Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
            CommonFunction.ShowPanel(panelHeader, True)
            CommonFunction.ShowPanel(panelPenerimaanAddNewRow, False)
            CommonFunction.ShowPanel(PanelSalinPesanan, False)
        End Sub
#End Region

#Region "ChkPPn"
        ''' <summary>
        ''' The tax toggle reuses the percent-driven handler, passing on its own sender and
        ''' arguments.
        ''' </summary>
        Private Sub chkPPn_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPPn.CheckedChanged
            txtHdDiskonPc_TextChanged(sender, e)
        End Sub
#End Region

#Region "Pilih Pembayaran"
        Private Sub ddlJenisPembayaran_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlJenisPembayaran.SelectedIndexChanged
            PilihPembayaran()
        End Sub
#End Region

#Region "Update keterangan"
        Private Sub btnUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
            _UpdateKeterangan()
        End Sub
#End Region

#Region "Handle Select Mata Uang"
        ''' <summary>
        ''' The currency's description is looked up under field code "MATAUANG" with the selected
        ''' value as the key. When a row is found, all eight currency labels show its trimmed
        ''' description; when none is found, they are blanked so no stale currency stays on screen.
        ''' </summary>
        Private Sub ddlMataUang_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlMataUang.SelectedIndexChanged
            Dim myItemDT As New StdfieldDT
            With myItemDT
                .KdField = New SqlString("MATAUANG")
                .KdUser = New SqlString(Me.ddlMataUang.SelectedItem.Value.Trim)
                If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    lblCur1.Text = .Keterangan.Value.Trim
                    lblCur2.Text = .Keterangan.Value.Trim
                    lblCur3.Text = .Keterangan.Value.Trim
                    lblCur4.Text = .Keterangan.Value.Trim

                    lblCur5.Text = .Keterangan.Value.Trim
                    lblCur6.Text = .Keterangan.Value.Trim
                    lblCur7.Text = .Keterangan.Value.Trim
                    lblCur8.Text = .Keterangan.Value.Trim
                Else
                    lblCur1.Text = String.Empty
                    lblCur2.Text = String.Empty
                    lblCur3.Text = String.Empty
                    lblCur4.Text = String.Empty

                    lblCur5.Text = String.Empty
                    lblCur6.Text = String.Empty
                    lblCur7.Text = String.Empty
                    lblCur8.Text = String.Empty
                End If
            End With
            ' The lookup object is disposed on both paths, because the If has no early exit.
            myItemDT.Dispose()
            myItemDT = Nothing
        End Sub
#End Region

        ''' <summary>
        ''' Void and print are always hidden. Save and approve both follow the edit right, and
        ''' delete follows the delete right, all checked for the trimmed module id.
        ''' </summary>
        Private Sub setToolbarVisibleButton()
            With Me.CSSToolbar
                .VisibleButton(CSSToolbarItem.tidVoid) = False
                .VisibleButton(CSSToolbarItem.tidPrint) = False
                .VisibleButton(CSSToolbarItem.tidSave) = AllowEdit(MODULE_ID.Trim)
                .VisibleButton(CSSToolbarItem.tidApprove) = AllowEdit(MODULE_ID.Trim)
                .VisibleButton(CSSToolbarItem.tidDelete) = _
                    AllowDelete(MODULE_ID.Trim)
            End With
        End Sub
    End Class
End Namespace
