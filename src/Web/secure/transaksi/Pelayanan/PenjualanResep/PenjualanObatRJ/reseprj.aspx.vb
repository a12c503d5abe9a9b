' Drives the panel for adding, editing and deleting detail lines of a resep, and the unposting of
' a whole resep. Grid commands fill the AddNewRow_ controls from the template labels of the chosen
' row. btnAddNewRow_Click then recomputes packaging charges and totals, checks stock and hands the
' line to AddNewResep. State is shared through page controls: txtCounter holds the selected line's
' Guid key, txtNoResep the resep number, and chkR switches between two entry modes with different
' panels and lists. Unposting needs a resep that is posted and unpaid, calls DoUnposting, and may
' reset the linked work-list entry.
Imports DRAVANIX.BussinessRules
Imports System.Data.SqlTypes
Imports DRAVANIX.Common
Imports Telerik.Web.UI
Imports System.Web.UI.WebControls

Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.PenjualanObatRJ
    Partial Public Class reseprj
        Inherits PageBase

        ''' <summary>
        ''' Dispatches grid commands by CommandName; a name not listed below falls through and does
        ''' nothing. Each of the three commands first checks IsPosting() and, for an approved
        ''' transaction, shows a message and reopens the current record instead of changing data.
        ''' </summary>
        Private Sub gridResep_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles gridResep.ItemCommand
            System.Diagnostics.Debug.WriteLine(e.CommandName)

            Dim lblKodeItem, lblAturanGrid, lblHasilGrid, lblHargaGrid, lblCoverage, _
            lblDiskonGrid, lblTotalGrid, lblHytHarga, lblHargaDsr, lblNamaItem, _
            lblQtyDitagih, lblExpired, lblIkutObat, lblCounter, lblMarkup, _
            lblKodeKemasanR, lblKodeKemasanO, lblQtyResep, lblEmbalaceR, _
            lblAturanLain, _
            lblEmbalaceO, lblKdUangR, lblSelisih, lblQtySatuan, _
            lblQtyKemasO, lblSatuanObat, lblLokasi, lblTipeR As Label
            Dim chkJaminGrid, chkObatDalamGrid, chkResep As CheckBox
            Dim objitemHd As BussinessRules.inventoryItem
            Select Case e.CommandName
                Case "_AddNewRow"
                    ' Validation runs before the posting check, so an invalid page exits without
                    ' any approval message.
                    Page.Validate()
                    If Page.IsValid = False Then Exit Sub

                    If IsPosting() = True Then
                        CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa ditambah lagi.")
                        _Open(BussinessRules.DRAVANIXRecStatus.CurrentRecord, "", False)
                        Exit Sub
                    End If
                    ' The panel is shown and then cleared, so a new line always starts from an
                    ' empty form.
                    CommonFunction.ShowPanel(PanelROPAddNewRow, True)
                    clearAddNewRow()

                Case "__delete"
                    If IsPosting() = True Then
                        CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa dihapus.")
                        _Open(BussinessRules.DRAVANIXRecStatus.CurrentRecord, "", False)
                        Exit Sub
                    End If
                    lblKodeItem = CType(e.Item.FindControl("_lblKodeItem"), Label)
                    ' The grid's data key must be a Guid or this cast throws; the key is stored in
                    ' txtCounter even when _lblKodeItem is missing, in which case _deleteResep is
                    ' not called.
                    txtCounter.Text = CType(gridResep.DataKeys(e.Item.ItemIndex), Guid).ToString()
                    If Not (lblKodeItem Is Nothing) Then
                        _deleteResep(lblKodeItem.Text)
                    End If

                Case "Edit"
                    If IsPosting() = True Then
                        CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa diubah.")
                        _Open(BussinessRules.DRAVANIXRecStatus.CurrentRecord, "", False)
                        Exit Sub
                    End If

                    ' Edit copies the row's template labels into the entry form; every FindControl
                    ' below is later read without a null check, so each named control must exist
                    ' in the row template.
                    clearAddNewRow()
                    CommonFunction.ShowPanel(PanelROPAddNewRow, True)
                    lblCounter = CType(e.Item.FindControl("_lblCounter"), Label)
                    lblLokasi = CType(e.Item.FindControl("_lblLokasi"), Label)
                    chkResep = CType(e.Item.FindControl("_chkResep"), CheckBox)
                    lblTipeR = CType(e.Item.FindControl("_lblTipe"), Label)
                    lblKodeItem = CType(e.Item.FindControl("_lblKodeItem"), Label)
                    lblExpired = CType(e.Item.FindControl("_lblExpired"), Label)
                    lblNamaItem = CType(e.Item.FindControl("_lblNamaItem"), Label)
                    lblQtySatuan = CType(e.Item.FindControl("_lblQtySatuan"), Label)
                    lblSatuanObat = CType(e.Item.FindControl("_lblSatuanObat"), Label)
                    lblQtyResep = CType(e.Item.FindControl("_lblQtyResep"), Label)
                    lblHasilGrid = CType(e.Item.FindControl("_lblHasil"), Label)

                    lblDiskonGrid = CType(e.Item.FindControl("_lblDiskon"), Label)
                    lblHargaGrid = CType(e.Item.FindControl("_lblHarga"), Label)
                    lblSelisih = CType(e.Item.FindControl("_lblSelisih"), Label)
                    lblTotalGrid = CType(e.Item.FindControl("_lblSubTotal"), Label)
                    lblEmbalaceR = CType(e.Item.FindControl("_lblEmbalaceR"), Label)
                    lblKodeKemasanR = CType(e.Item.FindControl("_lblKodeKemasanR"), Label)
                    lblQtyKemasO = CType(e.Item.FindControl("_lblQtyKemasO"), Label)
                    lblEmbalaceO = CType(e.Item.FindControl("_lblEmbalaceO"), Label)
                    lblKodeKemasanO = CType(e.Item.FindControl("_lblKodeKemasanO"), Label)
                    lblAturanGrid = CType(e.Item.FindControl("_lblAturan"), Label)
                    lblQtyDitagih = CType(e.Item.FindControl("_lblQtyDitagih"), Label)
                    lblIkutObat = CType(e.Item.FindControl("_lblIkutObat"), Label)
                    chkJaminGrid = CType(e.Item.FindControl("_chkJamin"), CheckBox)
                    lblKdUangR = CType(e.Item.FindControl("_lblKdUangR"), Label)
                    lblHytHarga = CType(e.Item.FindControl("_lblHpr"), Label)
                    lblHargaDsr = CType(e.Item.FindControl("_lblHargaDsr"), Label)
                    lblMarkup = CType(e.Item.FindControl("_lblMarkUp"), Label)
                    lblCoverage = CType(e.Item.FindControl("_lblCoverage"), Label)
                    lblAturanLain = CType(e.Item.FindControl("_lblAturanLain"), Label)
                    chkObatDalamGrid = CType(e.Item.FindControl("_chkObatDalam"), CheckBox)

                    ' The line key comes from the _lblCounter label here, while the delete path
                    ' reads it from gridResep.DataKeys.
                    txtCounter.Text = Trim(lblCounter.Text)

                    CommonFunction.SelectListItem(ddlLokasi, Trim(lblLokasi.Text))
                    chkR.Checked = chkResep.Checked
                    ' With chkR checked, the AddNewRow_ddlUangR list is built from the "flduangr"
                    ' setting, the row's code is selected, and its amount comes from GetUangR with
                    ' the company code. Unchecked, ddlR is filled from the current resep number
                    ' and the row's IkutObat value is selected in upper case.
                    If chkR.Checked = True Then
                        CommonFunction.ShowPanel(PanelPilihResep, False)

                        CommonFunction.ShowPanel(pnlUangR, True)
                        CommonFunction.ShowPanel(pnlJmlKemasR, True)
                        CommonFunction.ShowPanel(pnlJmlKemasO, True)
                        ddlR.Items.Clear()
                        CommonFunction.SetDropDownLisToStdData(AddNewRow_ddlUangR, Methods.GetSettingParameter("flduangr", HisConfiguration.AppId), False)
                        CommonFunction.SelectListItem(AddNewRow_ddlUangR, Trim(lblKdUangR.Text))
                        AddNewRow_lblUangR.Text = CommonFunction.GetUangR(AddNewRow_ddlUangR, lblKodePerusahaan.Text)
                    Else
                        CommonFunction.ShowPanel(PanelPilihResep, True)

                        CommonFunction.ShowPanel(pnlUangR, False)
                        CommonFunction.ShowPanel(pnlJmlKemasR, True)
                        CommonFunction.ShowPanel(pnlJmlKemasO, True)
                        AddNewRow_ddlUangR.Items.Clear()
                        Call CommonFunction.SetDropDownLisToResep(ddlR, Trim(txtNoResep.Text), False)
                        CommonFunction.SelectListItem(ddlR, Trim(lblIkutObat.Text.ToUpper))
                    End If
                    ' "1" checks the Satuan radio and "2" the Kadar radio; any other value leaves
                    ' both as clearAddNewRow set them.
                    If lblTipeR.Text = "1" Then 'Satuan
                        AddNewRow_rbtnSatuan.Checked = True
                        AddNewRow_rbtnKadar.Checked = False
                    ElseIf lblTipeR.Text = "2" Then 'Kadar
                        AddNewRow_rbtnSatuan.Checked = False
                        AddNewRow_rbtnKadar.Checked = True
                    End If
                    ' Item code and location are locked while editing, so the edited line keeps
                    ' the item and location it was saved with.
                    ddlLokasi.Enabled = False
                    AddNewRow_txtKodeBarang.Enabled = False
                    AddNewRow_txtKodeBarang.Text = Trim(lblKodeItem.Text)

                    ' The item master sets chkdiskon from fdiskontrans and the label text; the
                    ' discount box stays editable in both branches. AddNewRow_txtDiskon is written
                    ' again from the grid further down, so the row's saved discount is what
                    ' finally shows.
                    objitemHd = New BussinessRules.inventoryItem
                    With objitemHd
                        .KdBarang = Trim(lblKodeItem.Text)
                        If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                            lblLabel.Text = Trim(.Label.Value.Trim)
                            If (.fdiskontrans.Value = True) Then
                                chkdiskon.Checked = True
                                AddNewRow_txtDiskon.ReadOnly = False
                            Else
                                chkdiskon.Checked = False
                                AddNewRow_txtDiskon.ReadOnly = False
                            End If
                            AddNewRow_txtDiskon.Text = lblDiskonGrid.Text
                        Else
                            AddNewRow_txtDiskon.Text = "0.00"
                            chkdiskon.Checked = False
                            AddNewRow_txtDiskon.ReadOnly = False
                            lblLabel.Text = String.Empty
                        End If
                    End With
                    ' The business object is disposed as soon as its values are copied out.
                    objitemHd.Dispose()
                    objitemHd = Nothing

                    AddNewRow_TglExpired.Text = Trim(lblExpired.Text)
                    AddNewRow_lblNamaBarang.Text = Trim(lblNamaItem.Text)
                    Call _KadarObat(Trim(AddNewRow_txtKodeBarang.Text))
                    AddNewRow_txtJumlahObat.Text = Trim(lblQtySatuan.Text)
                    AddNewRow_Satuan.Text = Trim(lblSatuanObat.Text)

                    ' Quantities, price, difference and total are taken as saved in the row rather
                    ' than recalculated.
                    AddNewRow_txtJumlahR.Text = Trim(lblQtyResep.Text)
                    AddNewRow_Hasil.Text = Trim(lblHasilGrid.Text)
                    AddNewRow_txtDiskon.Text = Trim(lblDiskonGrid.Text)
                    AddNewRow_txtHarga.Text = Trim(lblHargaGrid.Text)
                    AddNewRow_txtSelisih.Text = Trim(lblSelisih.Text)

                    AddNewRow_txtTotal.Text = Trim(lblTotalGrid.Text)

                    ' Each packaging list is rebuilt before the row's code is selected; the charge
                    ' labels are copied from the grid, not recomputed through _HitungEmbalaceR or
                    ' _HitungEmbalaceO.
                    CommonFunction.SetDropDownLisToEmbalace(AddNewRow_ddlKodeKemasanR, True)
                    CommonFunction.SelectListItem(AddNewRow_ddlKodeKemasanR, Trim(lblKodeKemasanR.Text))

                    CommonFunction.SetDropDownLisToEmbalace(AddNewRow_ddlKodeKemasanO, True)
                    CommonFunction.SelectListItem(AddNewRow_ddlKodeKemasanO, Trim(lblKodeKemasanO.Text))
                    AddNewRow_txtJumlahO.Text = Trim(lblQtyKemasO.Text)
                    AddNewRow_lblHargaKemasanR.Text = Trim(lblEmbalaceR.Text)
                    AddNewRow_lblHargaKemasanO.Text = Trim(lblEmbalaceO.Text)

                    AddNewRow_txtAturanPakai.Text = Trim(lblAturanGrid.Text)
                    ' The handler is called directly so the usage description label matches the
                    ' code just loaded.
                    AddNewRow_txtAturanPakai_TextChanged(Nothing, Nothing)

                    AddNewRow_txtQtyDitagih.Text = Trim(lblQtyDitagih.Text)

                    AddNewRow_txtHpr.Text = Trim(lblHytHarga.Text)
                    AddNewRow_txtHargaDsr.Text = Trim(lblHargaDsr.Text)
                    AddNewRow_txtMarkUp.Text = Trim(lblMarkup.Text)
                    AddNewRow_txtCoverage.Text = Trim(lblCoverage.Text)

                    ' A company code enables chkJamin, which is then checked only for a positive
                    ' price: "12,500.00" checks it, "0.00" leaves it unchecked. CDec throws if the
                    ' price text is not numeric. Without a company code the box is disabled and
                    ' unchecked.
                    If (lblKodePerusahaan.Text.Trim.Length > 0) Then
                        chkJamin.Enabled = True
                        chkJamin.Checked = False

                        If CDec(AddNewRow_txtHarga.Text.Trim) > 0 Then
                            chkJamin.Checked = True
                        End If
                    Else
                        chkJamin.Enabled = False
                        chkJamin.Checked = False
                    End If

                    AddNewRow_txtAturanPakaiLain.Text = Trim(lblAturanLain.Text)
                    If chkObatDalamGrid.Checked = True Then
                        chkObatDalam.Checked = True
                    Else

                        chkObatDalam.Checked = False
                    End If
                    ' CekSatuan runs last so it sees every field filled above.
                    CekSatuan()
            End Select
        End Sub

        ''' <summary>
        ''' Packaging charges are recomputed by calling both dropdown handlers, then HitungHasil and
        ''' hitungTotaldt run, so the stock check below uses an up-to-date AddNewRow_Hasil.
        ''' </summary>
        Private Sub btnAddNewRow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddNewRow.Click
            Page.Validate()
            If Not Page.IsValid Then Exit Sub

            AddNewRow_ddlKodeKemasanR_SelectedIndexChanged(sender, e)
            AddNewRow_ddlKodeKemasanO_SelectedIndexChanged(sender, e)
            Call HitungHasil()
            Call hitungTotaldt()


            ' Non-stock items skip all stock checks; when PanelSubsObat is visible, the substitute
            ' item's code is checked instead of the original item's.
            If chkNonStock.Checked = False Then
                If PanelSubsObat.Visible = True Then
                    CommonFunction.cekStock(Trim(AddNewRow_txtSubsBarang.Text), Trim(txtKodeGudang.Text), Trim(ddlLokasi.SelectedItem.Value), AddNewRow_Hasil.Text)
                Else
                    CommonFunction.cekStock(Trim(AddNewRow_txtKodeBarang.Text), Trim(txtKodeGudang.Text), Trim(ddlLokasi.SelectedItem.Value), AddNewRow_Hasil.Text)
                End If

                ' This extra check runs only in chkR mode when an existing line is selected, with
                ' txtCounter as IkutObat. Any row returned by CheckStockForDetailObatR means a
                ' shortage, and the exception carries that item's name and balance out of the
                ' handler, so the line is not saved.
                If chkR.Checked = True And txtCounter.Text.Trim.Length > 0 Then
                    Dim dtHR As DataTable

                    Dim ObjResepDt As New BussinessRules.resepDt
                    With ObjResepDt
                        .Noresep = Trim(txtNoResep.Text)
                        .IkutObat = New SqlGuid(Trim(txtCounter.Text))
                        ' The text is compared numerically with 0, so "0.00" counts as zero; text
                        ' that is not numeric raises a conversion error.
                        If AddNewRow_txtJumlahR.Text = 0 Then
                            .Qtyresep = 0
                        Else
                            .Qtyresep = CDbl(Trim(AddNewRow_txtJumlahR.Text))
                        End If

                        dtHR = .CheckStockForDetailObatR(Trim(txtKodeGudang.Text), Trim(ddlLokasi.SelectedItem.Value))
                        If dtHR.Rows.Count > 0 Then
                            ObjResepDt.Dispose()
                            Throw New Exception(dtHR.Rows(0)("nama").ToString + " pada gudang dan lokasi ini hanya ada " + dtHR.Rows(0)("saldo").ToString + ", tidak mencukupi untuk transaksi ini")
                        End If
                    End With
                    ObjResepDt.Dispose()
                    ObjResepDt = Nothing

                End If
            End If

            ' Outside chkR mode a zero JumlahR stops the save with lblErrorJmlR set; a nonzero
            ' value clears the message. This check runs after the stock checks.
            If chkR.Checked = False Then
                If Trim(AddNewRow_txtJumlahR.Text) = 0 Then
                    lblErrorJmlR.Text = "Jumlah Resep harus lebih dari Nol dan sama dengan obat pokoknya !"
                    Exit Sub
                Else
                    lblErrorJmlR.Text = String.Empty
                End If
            End If
            ' Reached only when every check above passed without exiting or throwing.
            Call AddNewResep(False)
        End Sub

        Private Sub btnDone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDone.Click
            ' Closing the panel also clears it, so a later Edit or _AddNewRow never sees leftover
            ' values.
            CommonFunction.ShowPanel(PanelROPAddNewRow, False)
            clearAddNewRow()
        End Sub

        Private Sub txtNoReg_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNoReg.TextChanged
            ' Reloads registration data on each postback where txtNoReg changed.
            _OpenRegistrasi()
        End Sub

        Private Sub txtKodeDokter_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKodeDokter.TextChanged
            ' Reloads doctor data on each postback where txtKodeDokter changed.
            _OpenDokter()
        End Sub

        ''' <summary>
        ''' Checked mode shows pnlUangR, selects the default packaging from the "embalace" setting,
        ''' and resets the quantities to JumlahR "0.00" and JumlahO "1.00" with a fresh total. It
        ''' also leaves the usage code empty and editable and enables the packaging controls.
        ''' </summary>
        Private Sub chkR_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkR.CheckedChanged
            If chkR.Checked = True Then
                CommonFunction.ShowPanel(PanelPilihResep, False)
                CommonFunction.ShowPanel(pnlUangR, True)
                CommonFunction.ShowPanel(pnlJmlKemasR, True)
                CommonFunction.ShowPanel(pnlJmlKemasO, True)
                CommonFunction.SelectListItem(AddNewRow_ddlKodeKemasanO, Methods.GetSettingParameter("embalace", HisConfiguration.AppId))
                ddlR.Items.Clear()
                CommonFunction.SetDropDownLisToStdData(AddNewRow_ddlUangR, Methods.GetSettingParameter("flduangr", HisConfiguration.AppId), False)
                AddNewRow_txtJumlahR.Text = "0.00"
                AddNewRow_txtJumlahO.Text = "1.00"
                Call hitungTotaldt()
                AddNewRow_txtAturanPakai.ReadOnly = False
                AddNewRow_txtAturanPakai.Text = String.Empty
                AddNewRow_txtAturanPakai_TextChanged(Nothing, Nothing)

                AddNewRow_ddlKodeKemasanR.Enabled = True
                AddNewRow_txtJumlahO.ReadOnly = False
                AddNewRow_ddlKodeKemasanO.Enabled = True
            Else
                ' Unchecked mode locks the packaging controls, clears the AddNewRow_ddlUangR list
                ' and offers existing lines through ddlR.
                CommonFunction.ShowPanel(PanelPilihResep, True)
                CommonFunction.ShowPanel(pnlUangR, False)
                CommonFunction.ShowPanel(pnlJmlKemasR, True)
                CommonFunction.ShowPanel(pnlJmlKemasO, True)
                CommonFunction.SelectListItem(AddNewRow_ddlKodeKemasanO, String.Empty)

                AddNewRow_ddlKodeKemasanR.Enabled = False
                AddNewRow_txtJumlahO.ReadOnly = True
                AddNewRow_ddlKodeKemasanO.Enabled = False
                AddNewRow_ddlUangR.Items.Clear()
                Call loadPilihResep()
                ' When loadPilihResep yields no lines, chkR is set back to checked.
                If (ddlR.Items.Count > 0) Then
                    AddNewRow_txtJumlahO.Text = "1.00"
                    Call hitungTotaldt()

                    ' Calling the handler directly loads quantity and usage for whichever ddlR
                    ' item is selected after loading.
                    Call ddlR_SelectedIndexChanged(Nothing, Nothing)
                Else
                    chkR.Checked = True
                End If
                ' In this mode the usage code comes from the chosen line, not from typing.
                AddNewRow_txtAturanPakai.ReadOnly = True
            End If
        End Sub

        Private Sub AddNewRow_txtQtyDitagih_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNewRow_txtQtyDitagih.TextChanged

        End Sub

        Private Sub AddNewRow_txtDiskon_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNewRow_txtDiskon.TextChanged

        End Sub

        Private Sub AddNewRow_txtHarga_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNewRow_txtHarga.TextChanged
            ' A change to the price recomputes the line total.
            hitungTotaldt()
        End Sub

        Private Sub AddNewRow_txtSelisih_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNewRow_txtSelisih.TextChanged
            ' A change to the difference recomputes the line total.
            hitungTotaldt()
        End Sub

        Private Sub AddNewRow_ddlKodeKemasanR_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNewRow_ddlKodeKemasanR.SelectedIndexChanged
            ' With no selected item, the name is blanked and the charge set to "0.00" instead of
            ' being looked up.
            If Not IsNothing(AddNewRow_ddlKodeKemasanR.SelectedItem) Then
                _OpenKemasan(AddNewRow_ddlKodeKemasanR, AddNewRow_lblNamaKemasanR)
                Call _HitungEmbalaceR()
            Else
                AddNewRow_lblNamaKemasanR.Text = String.Empty
                AddNewRow_lblHargaKemasanR.Text = "0.00"
            End If

        End Sub

        Private Sub AddNewRow_ddlKodeKemasanO_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNewRow_ddlKodeKemasanO.SelectedIndexChanged
            ' Same rule as for the R packaging list, applied to the O list and its labels.
            If Not IsNothing(AddNewRow_ddlKodeKemasanO.SelectedItem) Then
                _OpenKemasan(AddNewRow_ddlKodeKemasanO, AddNewRow_lblNamaKemasanO)
                Call _HitungEmbalaceO()
            Else
                AddNewRow_lblNamaKemasanO.Text = String.Empty
                AddNewRow_lblHargaKemasanO.Text = "0.00"
            End If
        End Sub

        Private Sub chkPPn_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPPn.CheckedChanged
            ' Uses hitungTotal, not the line-level hitungTotaldt.
            hitungTotal()
        End Sub

        Private Sub chkJamin_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkJamin.CheckedChanged
            ' The item's price is reloaded through _OpenItem with the new flag values, using the
            ' substitute code when PanelSubsObat is visible.
            If PanelSubsObat.Visible = False Then
                _OpenItem(BussinessRules.DRAVANIXRecStatus.CurrentRecord, AddNewRow_txtKodeBarang.Text.Trim, chkJamin.Checked, AddNewRow_chkCito.Checked, False)
            Else
                _OpenItem(BussinessRules.DRAVANIXRecStatus.CurrentRecord, AddNewRow_txtSubsBarang.Text.Trim, chkJamin.Checked, AddNewRow_chkCito.Checked, False)
            End If

            ' Both values are read after _OpenItem has run. The sum of price and difference is
            ' kept and shifted between the two boxes: price 10,000 and difference 2,000 become
            ' 12,000 and 0 when chkJamin is checked and enabled, and 0 and 12,000 otherwise.
            Dim _hargaJual As Decimal = CDec(AddNewRow_txtHarga.Text.Trim)
            Dim _selisih As Decimal = CDec(AddNewRow_txtSelisih.Text.Trim)
            If chkJamin.Checked = True And chkJamin.Enabled = True Then
                AddNewRow_txtHarga.Text = Format(_hargaJual + _selisih, "#,##0.00")
                AddNewRow_txtSelisih.Text = Format(0, "#,##0.00")
            Else
                AddNewRow_txtHarga.Text = Format(0, "#,##0.00")
                AddNewRow_txtSelisih.Text = Format(_hargaJual + _selisih, "#,##0.00")
            End If
        End Sub

        Private Sub chkCito_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNewRow_chkCito.CheckedChanged
            ' Reloads the item with the current chkJamin and Cito flags; unlike chkJamin, no
            ' amount is moved between price and difference afterwards.
            If PanelSubsObat.Visible = False Then
                _OpenItem(BussinessRules.DRAVANIXRecStatus.CurrentRecord, AddNewRow_txtKodeBarang.Text.Trim, chkJamin.Checked, AddNewRow_chkCito.Checked, False)
            Else
                _OpenItem(BussinessRules.DRAVANIXRecStatus.CurrentRecord, AddNewRow_txtSubsBarang.Text.Trim, chkJamin.Checked, AddNewRow_chkCito.Checked, False)
            End If
        End Sub

        ''' <summary>
        ''' Unposting runs only after page validation, the posting and payment checks on resepHd,
        ''' and CheckPaymentResepExist.
        ''' </summary>
        Private Sub btnUnposting_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUnposting.Click
            Page.Validate()
            If Not Page.IsValid Then Exit Sub

            ' Jika status posting = 0 tidak bisa di posting
            Dim IsPosting As Boolean
            Dim _resepHd As BussinessRules.resepHd
            _resepHd = New BussinessRules.resepHd
            With _resepHd
                ' getIsNotPosted returning True means the resep is not yet posted, which blocks
                ' unposting.
                IsPosting = .getIsNotPosted(txtNoResep.Text.Trim)
                ' Unposting goes on only when getIsNotPosted returns False and IsBayar reports no
                ' payment. Either result stops the handler with a message.
                If IsPosting Then
                    CommonFunction.MsgBox(Me, "Anda belum melakukan posting")
                    _resepHd.Dispose()
                    Exit Sub
                Else
                    'cek di pembayaran
                    IsPosting = _resepHd.IsBayar(txtNoResep.Text.Trim)
                    If IsPosting Then
                        CommonFunction.MsgBox(Me, "Anda sudah melakukan pembayaran tidak bisa UnPosting")
                        _resepHd.Dispose()
                        Exit Sub
                    End If
                End If
            End With
            _resepHd.Dispose()


            'Cek Jika Lunas Tidak Boleh di Unposting
            CommonFunction.CheckPaymentResepExist(Trim(ddlJenisPenjualan.SelectedItem.Value), Trim(txtNoResep.Text))
            ' DoUnposting is given doctor, sale type and NobuktiRj. When it returns False, nothing
            ' further happens and the page is not reopened.
            Dim _objH As BussinessRules.History = New BussinessRules.History()
            _objH.KdDokter = Trim(txtKodeDokter.Text)
            _objH.KdPenjualan = Trim(ddlJenisPenjualan.SelectedItem.Value)
            _objH.NobuktiRj = txtNoBuktiRj.Text.Trim
            If _objH.DoUnposting(BussinessRules.transType.unpostingResep, Trim(txtNoResep.Text)) Then

                Dim setvarUniq As New DRAVANIX.Common.SetVar()
                ' The work-list step depends on the "IsOrderBecomeWorkList" value read with the
                ' "RS_" prefix; CType throws if that value cannot convert to Boolean.
                Dim IsOrderBecomeWorkList As Boolean = CType(setvarUniq.GetValue("IsOrderBecomeWorkList", "RS_"), Boolean)
                If IsOrderBecomeWorkList Then
                    ' The work-list entry is returned to status "01" with Tutup False.
                    ' _updateValidasiWorkList(False) runs only when UpdateDTStatusTglRealisasi
                    ' succeeds.
                    Dim objHd As New BussinessRules.WorkList()
                    With objHd
                        .NoJO = txtNoJO.Text.Trim()
                        .KdLayan = txtKdLayan.Text.Trim()
                        .NoTransaksi = txtNoResep.Text.Trim()
                        .KdStatus = "01" 'order
                        .Tutup = False
                        .UsrUpdate = LoggedOnUserID.Trim()
                        If .UpdateDTStatusTglRealisasi(True) Then
                            Call _updateValidasiWorkList(False)
                        End If
                    End With
                    objHd.Dispose()
                    objHd = Nothing
                End If

                ' Reopening shows the resep in its unposted state.
                _Open(BussinessRules.DRAVANIXRecStatus.CurrentRecord, String.Empty, False)
            End If
        End Sub

        ''' <summary>
        ''' Loads quantity and usage code of the selected existing line. The item value must parse
        ''' as a Guid or the SqlGuid constructor throws.
        ''' </summary>
        Private Sub ddlR_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlR.SelectedIndexChanged
            Dim objResepDt As New BussinessRules.resepDt
            With objResepDt
                .Noresep = txtNoResep.Text.Trim
                .Counter = New SqlGuid(ddlR.SelectedItem.Value)
                .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord)
                ' Formatted with thousands separators and two decimals, so 3 shows as "3.00" and
                ' 1500 as "1,500.00".
                AddNewRow_txtJumlahR.Text = Format(.Qtyresep.Value, "#,##0.00")
                AddNewRow_txtAturanPakai.Text = .Aturan.Value.Trim
                ' Refreshes the usage description to match the code just loaded.
                Call AddNewRow_txtAturanPakai_TextChanged(Nothing, Nothing)

            End With
            objResepDt.Dispose()
            objResepDt = Nothing


        End Sub

        ''' <summary>
        ''' Looks up the trimmed, upper-cased usage code. A matching record shows its description in
        ''' upper case; an unknown code shows "***". Edit, chkR_CheckedChanged and
        ''' ddlR_SelectedIndexChanged also call this handler directly.
        ''' </summary>
        Private Sub AddNewRow_txtAturanPakai_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNewRow_txtAturanPakai.TextChanged
            Dim objAtp As New BussinessRules.aturanpakai
            With objAtp
                .kdAturan = AddNewRow_txtAturanPakai.Text.Trim.ToUpper
                If .SelectOne(BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    AddNewRow_lblAturanPakai.Text = .ketAturan.ToString.Trim.ToUpper
                Else
                    AddNewRow_lblAturanPakai.Text = "***"

                End If
            End With
            objAtp.Dispose()
            objAtp = Nothing

        End Sub

    End Class
End Namespace
