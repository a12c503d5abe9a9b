' Handles the grid commands and control events for the detail-row entry panel of the resepBebas
' page, as one part of the partial class. A grid command does one of three things: it opens
' PanelROPAddNewRow empty for a new row, deletes a row, or copies a row's labels into the panel's
' AddNewRow fields for editing. btnAddNewRow then recomputes packaging, results and totals, checks
' authorization and stock, and hands the panel to AddNewResep. The add, delete and edit branches
' each first test IsPosting; when it is true they show a message and reload the current record
' through _Open instead. The other handlers keep panel visibility, read-only states and price
' fields in step as checkboxes and dropdowns change, using the page's shared helpers such as
' _OpenItem, hitungTotaldt and hitungTotal.
Imports System
Imports System.Collections.Generic
Imports System.Linq
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Microsoft.VisualBasic
Imports System.Data.SqlTypes
Imports DRAVANIX.BussinessRules
Imports DRAVANIX.BussinessRulesLogic
Imports DRAVANIX.Common
Imports DRAVANIX.Medinfras.Web.Common
Imports DRAVANIX.Medinfras.Web.Common.Data
Imports System.Web.UI.HtmlControls
Imports Microsoft.VisualBasic.CompilerServices

Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.PenjualanObat
    Partial Class resepBebas
        Inherits PageBase

        Private Sub gridResep_ItemCommand(ByVal source As Object, ByVal e As DataGridCommandEventArgs) Handles gridResep.ItemCommand
            ' Debug.WriteLine only produces output in builds where DEBUG is defined, so this trace
            ' has no effect in release builds.
            Debug.WriteLine(e.CommandName)

            Select Case e.CommandName
                Case "_AddNewRow"
                    ' Page validation runs before the posting check, so an invalid page ends the
                    ' command silently without reaching the approval message.
                    Page.Validate()
                    If Not Page.IsValid Then
                        Exit Sub
                    End If

                    If IsPosting() Then
                        CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa ditambah lagi.")
                        ' On an approved transaction the record is reopened with _Open, which
                        ' redisplays the stored state instead of opening the entry panel.
                        _Open(DRAVANIXRecStatus.CurrentRecord, String.Empty, False)
                        Return
                    End If

                    CommonFunction.ShowPanel(PanelROPAddNewRow, True)
                    clearAddNewRow()

                    ' The sales type is locked once rows are being added; btnAddNewRow, btnDone
                    ' and the delete and edit branches lock it too.
                    ddlJenisPenjualan.Enabled = False
                Case "__delete"
                    If IsPosting() Then
                        CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa dihapus.")
                        _Open(DRAVANIXRecStatus.CurrentRecord, String.Empty, False)
                        Return
                    End If

                    'hapus item dari list resep
                    Dim lblLabel As Label = CType(e.Item.FindControl("_lblKodeItem"), Label)
                    ' txtCounter receives the row's Guid data key before the deletion runs, while
                    ' _deleteResep itself is passed only the item code from _lblKodeItem.
                    txtCounter.Text = CType(gridResep.DataKeys(e.Item.ItemIndex), Guid).ToString
                    ' If the row template has no _lblKodeItem label, nothing is deleted, but the
                    ' key is still written to txtCounter and the dropdowns are still locked.
                    If Not lblLabel Is Nothing Then
                        _deleteResep(lblLabel.Text)
                    End If
                    ddlJenisPenjualan.Enabled = False
                    ' Deleting a row also locks the patient type and discount type, along with the
                    ' sales type.
                    ddlJenisPasien.Enabled = False
                    ddlJenisDiskon.Enabled = False
                Case "Edit"
                    If IsPosting() Then
                        CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa diubah.")
                        _Open(DRAVANIXRecStatus.CurrentRecord, String.Empty, False)
                        Return
                    End If

                    ' The panel is cleared before it is shown, so any field the row does not
                    ' supply keeps the value clearAddNewRow gives it.
                    clearAddNewRow()

                    CommonFunction.ShowPanel(PanelROPAddNewRow, True)

                    ' Every value of the row being edited is read back from the labels and
                    ' checkboxes in its template; the control IDs must match the grid's item
                    ' template exactly.
                    Dim lblCounter As Label = CType(e.Item.FindControl("_lblCounter"), Label)
                    Dim lblLokasi As Label = CType(e.Item.FindControl("_lblLokasi"), Label)
                    Dim chkResep As CheckBox = CType(e.Item.FindControl("_chkResep"), CheckBox)
                    Dim lblTipe As Label = CType(e.Item.FindControl("_lblTipe"), Label)
                    Dim lblKodeItem As Label = CType(e.Item.FindControl("_lblKodeItem"), Label)
                    Dim lblExpired As Label = CType(e.Item.FindControl("_lblExpired"), Label)
                    Dim lblNamaItem As Label = CType(e.Item.FindControl("_lblNamaItem"), Label)
                    Dim lblQtySatuan As Label = CType(e.Item.FindControl("_lblQtySatuan"), Label)
                    Dim lblSatuanObat As Label = CType(e.Item.FindControl("_lblSatuanObat"), Label)
                    Dim lblQtyResep As Label = CType(e.Item.FindControl("_lblQtyResep"), Label)
                    Dim lblHasil As Label = CType(e.Item.FindControl("_lblHasil"), Label)
                    Dim lblDiskon As Label = CType(e.Item.FindControl("_lblDiskon"), Label)
                    Dim lblHarga As Label = CType(e.Item.FindControl("_lblHarga"), Label)
                    Dim lblSelisih As Label = CType(e.Item.FindControl("_lblselisih"), Label)
                    Dim lblSubTotal As Label = CType(e.Item.FindControl("_lblSubTotal"), Label)
                    Dim lblEmbalaceR As Label = CType(e.Item.FindControl("_lblEmbalaceR"), Label)
                    Dim lblKodeKemasanR As Label = CType(e.Item.FindControl("_lblKodeKemasanR"), Label)
                    Dim lblQtyKemasO As Label = CType(e.Item.FindControl("_lblQtyKemasO"), Label)
                    Dim lblEmbalaceO As Label = CType(e.Item.FindControl("_lblEmbalaceO"), Label)
                    Dim lblKodeKemasanO As Label = CType(e.Item.FindControl("_lblKodeKemasanO"), Label)
                    Dim lblAturan As Label = CType(e.Item.FindControl("_lblAturan"), Label)
                    Dim lblQtyDitagih As Label = CType(e.Item.FindControl("_lblQtyDitagih"), Label)
                    Dim lblIkutObat As Label = CType(e.Item.FindControl("_lblIkutObat"), Label)
                    Dim chkJaminItem As CheckBox = CType(e.Item.FindControl("_chkJamin"), CheckBox)
                    Dim lblKdUangR As Label = CType(e.Item.FindControl("_lblKdUangR"), Label)
                    Dim lblHpr As Label = CType(e.Item.FindControl("_lblHpr"), Label)
                    Dim lblHargaDsr As Label = CType(e.Item.FindControl("_lblHargaDsr"), Label)
                    Dim lblMarkUp As Label = CType(e.Item.FindControl("_lblMarkUp"), Label)
                    Dim lblCoverage As Label = CType(e.Item.FindControl("_lblCoverage"), Label)
                    Dim chkCito As CheckBox = CType(e.Item.FindControl("_chkCito"), CheckBox)
                    Dim lblAturanLain As Label = CType(e.Item.FindControl("_lblAturanLain"), Label)
                    Dim chkObatDalamItem As CheckBox = CType(e.Item.FindControl("_chkObatDalam"), CheckBox)

                    'Load data items dari item master
                    Dim myItems As New inventoryItem
                    ' The item master is looked up by the row's item code; when no record is
                    ' found, the label text is set to empty instead.
                    With myItems
                        .KdBarang = Trim(lblKodeItem.Text)
                        If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                            lblLabel.Text = Trim(.Label.Value.Trim)
                        Else
                            lblLabel.Text = String.Empty
                        End If
                    End With
                    ' The data object is disposed and released as soon as its single lookup is
                    ' done.
                    myItems.Dispose()
                    myItems = Nothing

                    'Load data dari grid
                    txtCounter.Text = Trim(lblCounter.Text)
                    CommonFunction.SelectListItem(ddlLokasi, Trim(lblLokasi.Text))
                    chkR.Checked = chkResep.Checked
                    ' A checked chkR row shows the pnlUangR panel and hides the prescription
                    ' picker. It empties ddlR, refills AddNewRow_ddlUangR from the "flduangr"
                    ' setting, selects the row's code and lets the rule text be edited.
                    If chkR.Checked = True Then
                        CommonFunction.ShowPanel(PanelPilihResep, False)
                        CommonFunction.ShowPanel(pnlUangR, True)
                        CommonFunction.ShowPanel(pnlJmlKemasR, True)
                        CommonFunction.ShowPanel(pnlJmlKemasO, True)
                        ddlR.Items.Clear()
                        CommonFunction.SetDropDownLisToStdData(AddNewRow_ddlUangR, Methods.GetSettingParameter("flduangr", HisConfiguration.AppId), False)
                        CommonFunction.SelectListItem(AddNewRow_ddlUangR, Trim(lblKdUangR.Text))
                        AddNewRow_lblUangR.Text = CommonFunction.GetUangRBbs(AddNewRow_ddlUangR)
                        AddNewRow_txtAturanPakai.ReadOnly = False
                    Else
                        CommonFunction.ShowPanel(PanelPilihResep, True)
                        CommonFunction.ShowPanel(pnlUangR, False)
                        CommonFunction.ShowPanel(pnlJmlKemasR, True)
                        CommonFunction.ShowPanel(pnlJmlKemasO, True)
                        AddNewRow_ddlUangR.Items.Clear()
                        CommonFunction.SetDropDownLisToResepBbs(ddlR, Trim(txtNoResep.Text), True)
                        CommonFunction.SelectListItem(ddlR, Trim(lblIkutObat.Text.ToUpper))
                        AddNewRow_txtAturanPakai.ReadOnly = True
                    End If

                    ' Only the values "1" and "2" switch the two radio buttons. Any other type
                    ' value leaves them as clearAddNewRow set them.
                    If lblTipe.Text = "1" Then
                        AddNewRow_rbtnSatuan.Checked = True
                        AddNewRow_rbtnKadar.Checked = False
                    ElseIf lblTipe.Text = "2" Then
                        AddNewRow_rbtnSatuan.Checked = False
                        AddNewRow_rbtnKadar.Checked = True
                    End If

                    ' The location and item code are disabled during an edit, so they cannot be
                    ' changed for the row being edited.
                    ddlLokasi.Enabled = False
                    AddNewRow_txtKodeBarang.Enabled = False
                    AddNewRow_txtKodeBarang.Text = Trim(lblKodeItem.Text)
                    AddNewRow_TglExpired.Text = Trim(lblExpired.Text)
                    AddNewRow_lblNamaBarang.Text = Trim(lblNamaItem.Text)

                    ' _KadarObat is called with the item code right after that code is placed in
                    ' the panel, before the quantity fields are filled.
                    _KadarObat(Trim(AddNewRow_txtKodeBarang.Text))

                    AddNewRow_txtJumlahObat.Text = Trim(lblQtySatuan.Text)
                    AddNewRow_Satuan.Text = Trim(lblSatuanObat.Text)
                    AddNewRow_txtJumlahR.Text = Trim(lblQtyResep.Text)
                    AddNewRow_Hasil.Text = Trim(lblHasil.Text)
                    AddNewRow_txtDiskon.Text = Trim(lblDiskon.Text)
                    AddNewRow_txtHarga.Text = Trim(lblHarga.Text)
                    AddNewRow_txtSelisih.Text = Trim(lblSelisih.Text)
                    AddNewRow_chkCito.Checked = chkCito.Checked
                    AddNewRow_txtTotal.Text = Trim(lblSubTotal.Text)

                    ' Each packaging dropdown is filled before the row's code is selected, so the
                    ' code has an entry to match.
                    CommonFunction.SetDropDownLisToEmbalace(AddNewRow_ddlKodeKemasanR, True)
                    CommonFunction.SelectListItem(AddNewRow_ddlKodeKemasanR, Trim(lblKodeKemasanR.Text))
                    CommonFunction.SetDropDownLisToEmbalace(AddNewRow_ddlKodeKemasanO, True)
                    CommonFunction.SelectListItem(AddNewRow_ddlKodeKemasanO, Trim(lblKodeKemasanO.Text))
                    AddNewRow_txtJumlahO.Text = Trim(lblQtyKemasO.Text)
                    AddNewRow_lblHargaKemasanR.Text = Trim(lblEmbalaceR.Text)
                    AddNewRow_lblHargaKemasanO.Text = Trim(lblEmbalaceO.Text)

                    AddNewRow_txtAturanPakai.Text = Trim(lblAturan.Text)
                    ' Setting Text in code does not raise TextChanged, so the handler is called
                    ' directly to refresh the rule description label.
                    AddNewRow_txtAturanPakai_TextChanged(Nothing, Nothing)

                    AddNewRow_txtQtyDitagih.Text = Trim(lblQtyDitagih.Text)
                    AddNewRow_txtHpr.Text = Trim(lblHpr.Text)
                    AddNewRow_txtHargaDsr.Text = Trim(lblHargaDsr.Text)
                    AddNewRow_txtMarkUp.Text = Trim(lblMarkUp.Text)
                    AddNewRow_txtCoverage.Text = Trim(lblCoverage.Text)
                    ' The chkJamin checkbox can be used only when txtKodeInstansi holds a code. It
                    ' then starts checked only if the row's price is above zero; for example
                    ' 15,000.00 checks it, while 0.00 leaves it unchecked.
                    If txtKodeInstansi.Text.Trim.Length > 0 Then
                        chkJamin.Enabled = True
                        chkJamin.Checked = False
                        If CDec(AddNewRow_txtHarga.Text.Trim) > 0 Then
                            chkJamin.Checked = True
                        End If
                    Else
                        chkJamin.Enabled = False
                        chkJamin.Checked = False
                    End If
                    ddlJenisPenjualan.Enabled = False

                    AddNewRow_txtAturanPakaiLain.Text = Trim(lblAturanLain.Text)
                    ' The row's chkObatDalam state is copied explicitly in both directions, so a
                    ' value left from an earlier edit cannot remain.
                    If chkObatDalamItem.Checked = True Then
                        chkObatDalam.Checked = True
                    Else
                        chkObatDalam.Checked = False
                    End If

                    ' CekSatuan runs last, after every panel field has been filled from the row.
                    CekSatuan()
            End Select
        End Sub

        Private Sub btnAddNewRow_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAddNewRow.Click
            Page.Validate()

            If Not Page.IsValid Then
                Exit Sub
            End If

            ' The user group must be authorized for the warehouse in txtKodeGudang and the
            ' selected location with the "FM_" argument; otherwise the message names both and
            ' nothing is saved.
            If Not Methods.OtorisasiUserGroupGudangLokasi(LoggedOnUserGroupID.Trim, txtKodeGudang.Text.Trim, ddlLokasi.SelectedItem.Value.Trim, "FM_") Then
                CommonFunction.MsgBox(Me, "Anda Tidak Memiliki Otorisasi Untuk Melakukan Transaksi Di Gudang " & lblNamaGudang.Text.Trim & " dan Lokasi " & ddlLokasi.SelectedItem.Text.Trim)
                Exit Sub
            End If

            ' Both packaging handlers are run again so their names and prices are current before
            ' HitungHasil and hitungTotaldt calculate the result and total from them.
            AddNewRow_ddlKodeKemasanR_SelectedIndexChanged(sender, e)
            AddNewRow_ddlKodeKemasanO_SelectedIndexChanged(sender, e)
            HitungHasil()
            hitungTotaldt()
            'insert data ke Grid
            If Not chkNonStock.Checked Then
                '---------------cek stock----------------'
                CommonFunction.cekStock(Trim(AddNewRow_txtKodeBarang.Text), Trim(txtKodeGudang.Text), Trim(ddlLokasi.SelectedItem.Value), CDbl(AddNewRow_Hasil.Text))
                '-------------end cek stock----------------'

                'checking stock ikutan obat jika penjualan adalah non resep'
                If chkR.Checked And txtCounter.Text.Trim.Length > 0 Then
                    Dim cdtr As New resepBebasDt

                    With cdtr
                        .Noresep = Trim(txtNoResep.Text)
                        .IkutObat = New SqlGuid(Trim(txtCounter.Text))
                        ' A prescription quantity that converts to zero is stored as 0; any other
                        ' value is converted from the trimmed text.
                        If CDbl(AddNewRow_txtJumlahR.Text) = 0 Then
                            .Qtyresep = 0
                        Else
                            .Qtyresep = CDbl(Trim(AddNewRow_txtJumlahR.Text))
                        End If

                        Dim dtCekStock As DataTable = .CheckStockForDetailObatR(Trim(txtKodeGudang.Text), Trim(ddlLokasi.SelectedItem.Value))
                        ' Any returned row means a shortage. The first row's name and balance go
                        ' into an exception that ends the handler, after the data object has been
                        ' disposed.
                        If dtCekStock.Rows.Count > 0 Then
                            cdtr.Dispose()
                            Throw New Exception(dtCekStock.Rows(0)("nama").ToString & " pada gudang dan lokasi ini hanya ada " & dtCekStock.Rows(0)("saldo").ToString & ", tidak mencukupi untuk transaksi ini")
                        End If
                    End With
                    cdtr.Dispose()
                    cdtr = Nothing
                End If
                'end checking'

            End If

            ' A row without chkR must have a nonzero prescription quantity; otherwise lblErrorJmlR
            ' shows the message and the row is not added.
            If Not chkR.Checked Then
                If Trim(AddNewRow_txtJumlahR.Text) = 0 Then
                    lblErrorJmlR.Text = "Jumlah Resep harus lebih dari Nol dan sama dengan obat pokoknya !"
                    Exit Sub
                Else
                    lblErrorJmlR.Text = String.Empty
                End If
            End If

            ' AddNewResep receives False and runs only after all the checks above have passed.
            AddNewResep(False)

            ddlJenisPenjualan.Enabled = False
        End Sub

        Private Sub btnDone_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDone.Click
            ' Closing the panel also clears it, so the next add starts empty.
            CommonFunction.ShowPanel(PanelROPAddNewRow, False)
            clearAddNewRow()
            ddlJenisPenjualan.Enabled = False
        End Sub

        Private Sub txtKodeDokter_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtKodeDokter.TextChanged
            _OpenDokter()
        End Sub

        ''' <summary>
        ''' Handles the event without doing anything.
        ''' </summary>
        Private Sub txtNIP_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtNIP.TextChanged
        End Sub

        Private Sub chkR_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkR.CheckedChanged

            ' Switching chkR on restores the R layout: the outer packaging is preset from the
            ' "embalace" setting, the uang R list is refilled, the quantities are reset to 0.00
            ' and 1.00, the packaging controls are enabled, and the rule code is cleared.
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
                AddNewRow_txtAturanPakai.ReadOnly = False
                AddNewRow_ddlKodeKemasanR.Enabled = True
                AddNewRow_txtJumlahO.ReadOnly = False
                AddNewRow_ddlKodeKemasanO.Enabled = True

                AddNewRow_txtAturanPakai.Text = String.Empty
                AddNewRow_txtAturanPakai_TextChanged(Nothing, Nothing)

                ' The detail total is recalculated after the quantities are reset, so it does not
                ' keep the previous row's amounts.
                hitungTotaldt()
            Else
                CommonFunction.ShowPanel(PanelPilihResep, True)
                CommonFunction.ShowPanel(pnlUangR, False)
                CommonFunction.ShowPanel(pnlJmlKemasR, True)
                CommonFunction.ShowPanel(pnlJmlKemasO, True)
                ' Switching chkR off clears the outer packaging selection, locks the packaging
                ' controls and reloads the prescription picker.
                CommonFunction.SelectListItem(AddNewRow_ddlKodeKemasanO, String.Empty)
                AddNewRow_ddlKodeKemasanR.Enabled = False
                AddNewRow_txtJumlahO.ReadOnly = True
                AddNewRow_ddlKodeKemasanO.Enabled = False
                AddNewRow_ddlUangR.Items.Clear()
                loadPilihResep()

                ' When loadPilihResep leaves ddlR with entries, the outer quantity becomes 1.00
                ' and the first entry's quantity and rule are loaded. When ddlR is empty, chkR is
                ' set back to checked.
                If ddlR.Items.Count > 0 Then
                    AddNewRow_txtJumlahO.Text = "1.00"
                    hitungTotaldt()

                    ddlR_SelectedIndexChanged(Nothing, Nothing)
                Else
                    chkR.Checked = True
                End If

                AddNewRow_txtAturanPakai.ReadOnly = True

            End If
        End Sub

        ''' <summary>
        ''' Handles the event without doing anything.
        ''' </summary>
        Private Sub AddNewRow_txtQtyDitagih_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles AddNewRow_txtQtyDitagih.TextChanged
        End Sub

        ''' <summary>
        ''' Handles the event without doing anything.
        ''' </summary>
        Private Sub AddNewRow_txtDiskon_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles AddNewRow_txtDiskon.TextChanged
        End Sub

        Private Sub AddNewRow_txtHarga_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles AddNewRow_txtHarga.TextChanged
            ' A price change updates the detail total straight away.
            hitungTotaldt()
        End Sub

        Private Sub AddNewRow_txtSelisih_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles AddNewRow_txtSelisih.TextChanged
            ' A change to the difference amount updates the detail total straight away.
            hitungTotaldt()
        End Sub

        Private Sub AddNewRow_ddlKodeKemasanR_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles AddNewRow_ddlKodeKemasanR.SelectedIndexChanged
            ' With no selected packaging, the name is cleared and the price shows 0.00 instead of
            ' looking up the packaging.
            If IsNothing(AddNewRow_ddlKodeKemasanR.SelectedItem) = False Then
                _OpenKemasan(AddNewRow_ddlKodeKemasanR, AddNewRow_lblNamaKemasanR)
                _HitungEmbalaceR()
            Else
                AddNewRow_lblNamaKemasanR.Text = String.Empty
                AddNewRow_lblHargaKemasanR.Text = "0.00"
            End If
        End Sub

        Private Sub AddNewRow_ddlKodeKemasanO_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles AddNewRow_ddlKodeKemasanO.SelectedIndexChanged
            ' The outer packaging follows the same rule: with no selection its name is cleared and
            ' its price set to 0.00.
            If IsNothing(AddNewRow_ddlKodeKemasanO.SelectedItem) = False Then
                _OpenKemasan(AddNewRow_ddlKodeKemasanO, AddNewRow_lblNamaKemasanO)
                _HitungEmbalaceO()
            Else
                AddNewRow_lblNamaKemasanO.Text = String.Empty
                AddNewRow_lblHargaKemasanO.Text = "0.00"
            End If
        End Sub

        Private Sub chkPPn_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPPn.CheckedChanged

            ' Changing the PPn checkbox recalculates the header total through hitungTotal.
            hitungTotal()

        End Sub

        Private Sub chkJamin_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkJamin.CheckedChanged
            ' When PanelSubsObat is visible, the substitute item code is used for the lookup
            ' instead of the original item code.
            If Not PanelSubsObat.Visible Then
                _OpenItem(DRAVANIXRecStatus.CurrentRecord, AddNewRow_txtKodeBarang.Text.Trim, ddlJenisPenjualan.SelectedItem.Value, chkJamin.Checked, AddNewRow_chkCito.Checked, False)
            Else
                _OpenItem(DRAVANIXRecStatus.CurrentRecord, AddNewRow_txtSubsBarang.Text.Trim, ddlJenisPenjualan.SelectedItem.Value, chkJamin.Checked, AddNewRow_chkCito.Checked, False)
            End If

            ' After _OpenItem runs with the current checkbox states, the price and difference
            ' boxes are read back and their sum is moved into one of them.
            Dim decHarga, decSelisih As Decimal
            decHarga = CDec(AddNewRow_txtHarga.Text.Trim)
            decSelisih = CDec(AddNewRow_txtSelisih.Text.Trim)
            ' For example, price 10,000 and difference 2,500: when chkJamin is checked and
            ' enabled, the price becomes 12,500.00 and the difference 0.00. Otherwise the price
            ' becomes 0.00 and the difference 12,500.00.
            If chkJamin.Checked = True And chkJamin.Enabled = True Then
                AddNewRow_txtHarga.Text = Format(decHarga + decSelisih, "#,##0.00")
                AddNewRow_txtSelisih.Text = Format(0, "#,##0.00")
            Else
                AddNewRow_txtHarga.Text = Format(0, "#,##0.00")
                AddNewRow_txtSelisih.Text = Format(decHarga + decSelisih, "#,##0.00")
            End If
        End Sub

        Private Sub chkCito_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddNewRow_chkCito.CheckedChanged
            ' The item is reopened with the new chkCito state, using the substitute code when
            ' PanelSubsObat is visible.
            If PanelSubsObat.Visible Then
                _OpenItem(DRAVANIXRecStatus.CurrentRecord, AddNewRow_txtSubsBarang.Text.Trim, ddlJenisPenjualan.SelectedItem.Value, chkJamin.Checked, AddNewRow_chkCito.Checked, False)
            Else
                _OpenItem(DRAVANIXRecStatus.CurrentRecord, AddNewRow_txtKodeBarang.Text.Trim, ddlJenisPenjualan.SelectedItem.Value, chkJamin.Checked, AddNewRow_chkCito.Checked, False)
            End If
        End Sub

        Private Sub chkObatBebas_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkObatBebas.CheckedChanged
            ' A checked chkObatBebas hides pnlResep and detaches the name and birth-date
            ' validators from their text boxes. It also takes the sales type from the "jnjualobb"
            ' setting and clears NIP and medical record number before _OpenPasien.
            If chkObatBebas.Checked Then
                CommonFunction.ShowPanel(pnlResep, False)

                rfvNama.ControlToValidate = ""
                rfvTglLahir.ControlToValidate = ""

                ddlJenisResep_SelectedIndexChanged(Nothing, Nothing)

                CommonFunction.SelectListItem(ddlJenisPenjualan, Methods.GetSettingParameter("jnjualobb", HisConfiguration.AppId))

                txtNIP.Text = ""
                txtNoRM.Text = ""
                _OpenPasien()
            Else
                ' Unchecking chkObatBebas shows pnlResep again, reattaches the validators to
                ' txtNama and txtTglLahir, takes the sales type from "jnjualbbs" and moves focus
                ' to txtNoRM.
                CommonFunction.ShowPanel(pnlResep, True)

                rfvNama.ControlToValidate = "txtNama"
                rfvTglLahir.ControlToValidate = "txtTglLahir"
                ddlJenisResep_SelectedIndexChanged(Nothing, Nothing)

                CommonFunction.SelectListItem(ddlJenisPenjualan, Methods.GetSettingParameter("jnjualbbs", HisConfiguration.AppId))

                CommonFunction.Focus(Me, txtNoRM.ClientID)
            End If

            ' Both branches then reset the patient fields, setting the age parts to "0".
            txtNama.Text = String.Empty
            txtAlamat.Text = String.Empty
            txtTglLahir.Text = String.Empty
            txtUmurTahun.Text = "0"
            txtUmurBulan.Text = "0"
            txtUmurHari.Text = "0"
            ' The payment list is rebuilt with two fixed entries, values "1" and "0", and the
            ' "mskbyrobb" setting chooses which one is selected.
            ddlLokPemb.Items.Clear()

            ddlLokPemb.Items.Add(New ListItem("FARMASI (TUNAI RESEP)", "1"))
            ddlLokPemb.Items.Add(New ListItem("HUTANG", "0"))

            CommonFunction.SelectListItem(ddlLokPemb, Methods.GetSettingParameter("mskbyrobb", HisConfiguration.AppId))

            txtKeterangan.Text = String.Empty
        End Sub

        Private Sub chkDiskon_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDiskon.CheckedChanged

            ' Checking chkDiskon shows the discount type list and resets it to its first entry.
            ' Unchecking it hides the list, sets the discount to 0.00 and makes the discount box
            ' editable.
            If chkDiskon.Checked = True Then
                lblDiskon.Visible = True
                ddlJenisDiskon.Visible = True
                ddlJenisDiskon.SelectedIndex = 0

            Else
                lblDiskon.Visible = False
                ddlJenisDiskon.Visible = False
                AddNewRow_txtDiskon.Text = "0.00"
                AddNewRow_txtDiskon.ReadOnly = False
            End If
        End Sub

        Private Sub ddlR_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlR.SelectedIndexChanged
            ' The selected ddlR entry's Guid value, together with txtNoResep, identifies the
            ' detail row whose quantity and rule are copied into the panel.
            Dim rbb As New resepBebasDt

            With rbb
                .Noresep = txtNoResep.Text.Trim
                .Counter = New SqlGuid(ddlR.SelectedItem.Value)
                .SelectOne(DRAVANIXRecStatus.CurrentRecord)

                AddNewRow_txtJumlahR.Text = Format(.Qtyresep.Value, "#,##0.00")

                AddNewRow_txtAturanPakai.Text = .Aturan.Value.Trim
                ' The rule description is refreshed directly because the rule text was set in
                ' code.
                AddNewRow_txtAturanPakai_TextChanged(Nothing, Nothing)
            End With
            rbb.Dispose()
            rbb = Nothing
        End Sub

        Private Sub AddNewRow_txtAturanPakai_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles AddNewRow_txtAturanPakai.TextChanged
            Dim ap As New aturanpakai
            With ap
                ' The rule code is trimmed and upper-cased before the lookup. A code with no
                ' record shows "***" in place of a description.
                .kdAturan = AddNewRow_txtAturanPakai.Text.Trim.ToUpper
                If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    AddNewRow_lblAturanPakai.Text = .ketAturan.ToString.Trim.ToUpper
                Else
                    AddNewRow_lblAturanPakai.Text = "***"
                End If
            End With
            ap.Dispose()
            ap = Nothing
        End Sub


        Private Sub btnUnposting_Clicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUnposting.Click
            ' Unposting is delegated entirely to _Void.
            _Void()
        End Sub

    End Class
End Namespace
