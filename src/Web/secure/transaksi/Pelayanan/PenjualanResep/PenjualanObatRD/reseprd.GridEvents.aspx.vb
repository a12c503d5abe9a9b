' Handles the postback events of a prescription-sale page: commands on the detail grid, the
' add-row panel, checkbox and dropdown changes, and price recalculation. The grid's add, delete
' and edit commands each stop when IsPosting returns true, show a message and reload the current
' record through _Open. Edit reuses the add-row panel: it clears it, then copies every label of
' the clicked grid row into the panel's controls. Save (btnAddNewRow) refreshes packaging and
' totals, runs stock checks unless chkNonStock is ticked, and only then calls AddNewResep. State
' passes between handlers through page controls: txtCounter holds the key of the line being edited
' or deleted, and chkR decides which panels show and which checks apply.
#Region "Imports"

Imports System.Data.SqlClient
Imports System.Data
Imports System.Web.UI.WebControls
Imports DRAVANIX.BussinessRules.RawatDarurat
Imports DRAVANIX.RDLC.Framework
Imports DRAVANIX.Common
Imports DRAVANIX.Web.PageBase
Imports DRAVANIX.DataService
#End Region

Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.PenjualanObatRD

    Partial Class reseprd
        Inherits PageBase

#Region "DatagridEvent"
        ''' <summary>
        ''' Dispatches on the exact CommandName strings set in the grid markup. A command name not
        ''' listed here does nothing.
        ''' </summary>
        Private Sub gridResep_ItemCommand(ByVal source As Object, ByVal e As DataGridCommandEventArgs) Handles gridResep.ItemCommand
            Debug.WriteLine(e.CommandName)
            Select Case e.CommandName
                Case "_AddNewRow"
                    ' Validation runs before the posting check, so an invalid page leaves without
                    ' any message.
                    Page.Validate()
                    If Not Page.IsValid Then
                        Exit Sub
                    End If
                    ' Once the transaction counts as posted, _Open reloads the stored record so
                    ' the grid shows what is saved, and the command is dropped.
                    If IsPosting() Then
                        CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa ditambah lagi.")
                        _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord, "", False)
                        Exit Sub
                    End If

                    ' The panel is shown and then reset with clearAddNewRow, so each new line
                    ' starts from fresh inputs.
                    CommonFunction.ShowPanel(PanelROPAddNewRow, True)
                    clearAddNewRow()
                Case "__delete"
                    If IsPosting() Then
                        CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa dihapus.")
                        _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord, "", False)
                        Exit Sub
                    End If
                    Dim lblKodeItem As Label = CType(e.Item.FindControl("_lblKodeItem"), Label)

                    ' The row's DataKeys entry is cast to Guid, so the grid's key field must hold
                    ' Guid values. The key is stored in txtCounter before _deleteResep is called.
                    txtCounter.Text = CType(gridResep.DataKeys(e.Item.ItemIndex), Guid).ToString
                    ' If the row template has no _lblKodeItem label, nothing is deleted, but
                    ' txtCounter still holds the row key.
                    If Not lblKodeItem Is Nothing Then
                        _deleteResep(lblKodeItem.Text)
                    End If
                Case "Edit"
                    If IsPosting() Then
                        CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa diubah.")
                        _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord, "", False)
                        Exit Sub
                    End If

                    ' The panel is cleared before it is refilled from the row, so no value from an
                    ' earlier edit is left behind.
                    clearAddNewRow()
                    CommonFunction.ShowPanel(PanelROPAddNewRow, True)
                    ' Each cast assumes the template contains the named control. A missing one
                    ' gives Nothing, and the later .Text read throws. Some locals differ from
                    ' their control IDs, e.g. _lblKodeItem is read into _lblKodeBarang and
                    ' _lblQtyKemasO into _lblJumlahO.
                    Dim lblCounter As Label = CType(e.Item.FindControl("_lblCounter"), Label)
                    Dim _lblLokasi As Label = CType(e.Item.FindControl("_lblLokasi"), Label)
                    Dim _chkResep As CheckBox = CType(e.Item.FindControl("_chkResep"), CheckBox)
                    Dim _lblTipe As Label = CType(e.Item.FindControl("_lblTipe"), Label)
                    Dim _lblKodeBarang As Label = CType(e.Item.FindControl("_lblKodeItem"), Label)
                    Dim _lblExpired As Label = CType(e.Item.FindControl("_lblExpired"), Label)
                    Dim _lblNamaBarang As Label = CType(e.Item.FindControl("_lblNamaItem"), Label)
                    Dim _lblQtySatuan As Label = CType(e.Item.FindControl("_lblQtySatuan"), Label)
                    Dim _lblSatuanObat As Label = CType(e.Item.FindControl("_lblSatuanObat"), Label)
                    Dim _lblQtyResep As Label = CType(e.Item.FindControl("_lblQtyResep"), Label)
                    Dim _lblHasil As Label = CType(e.Item.FindControl("_lblHasil"), Label)
                    Dim _lblDiskon As Label = CType(e.Item.FindControl("_lblDiskon"), Label)
                    Dim _lblHarga As Label = CType(e.Item.FindControl("_lblHarga"), Label)
                    Dim _lblSelisih As Label = CType(e.Item.FindControl("_lblSelisih"), Label)
                    Dim _lblSubTotal As Label = CType(e.Item.FindControl("_lblSubTotal"), Label)
                    Dim _lblEmbalaceR As Label = CType(e.Item.FindControl("_lblEmbalaceR"), Label)
                    Dim _lblKodeKemasanR As Label = CType(e.Item.FindControl("_lblKodeKemasanR"), Label)
                    Dim _lblJumlahO As Label = CType(e.Item.FindControl("_lblQtyKemasO"), Label)
                    Dim _lblEmbalaceO As Label = CType(e.Item.FindControl("_lblEmbalaceO"), Label)
                    Dim _lblKodeKemasanO As Label = CType(e.Item.FindControl("_lblKodeKemasanO"), Label)
                    Dim _lblAturan As Label = CType(e.Item.FindControl("_lblAturan"), Label)
                    Dim _lblQtyDitagih As Label = CType(e.Item.FindControl("_lblQtyDitagih"), Label)
                    Dim _lblIkutObat As Label = CType(e.Item.FindControl("_lblIkutObat"), Label)
                    Dim _chkJamin As CheckBox = CType(e.Item.FindControl("_chkJamin"), CheckBox)
                    Dim _lblKdUangR As Label = CType(e.Item.FindControl("_lblKdUangR"), Label)
                    Dim _lblHpr As Label = CType(e.Item.FindControl("_lblHpr"), Label)
                    Dim _lblHargaDsr As Label = CType(e.Item.FindControl("_lblHargaDsr"), Label)
                    Dim _lblMarkUp As Label = CType(e.Item.FindControl("_lblMarkUp"), Label)
                    Dim _lblCoverage As Label = CType(e.Item.FindControl("_lblCoverage"), Label)
                    Dim _lblAturanLain As Label = CType(e.Item.FindControl("_lblAturanLain"), Label)
                    Dim _chkObatDalam As CheckBox = CType(e.Item.FindControl("_chkObatDalam"), CheckBox)

                    ' Edit takes the key from the row's _lblCounter label, while delete takes it
                    ' from DataKeys.
                    txtCounter.Text = Trim(lblCounter.Text)

                    CommonFunction.SelectListItem(ddlLokasi, Trim(_lblLokasi.Text))

                    ' The panels are laid out here the same way chkR_CheckedChanged lays them out,
                    ' because setting Checked in code does not raise CheckedChanged.
                    chkR.Checked = _chkResep.Checked
                    If chkR.Checked = True Then
                        CommonFunction.ShowPanel(PanelPilihResep, False)
                        CommonFunction.ShowPanel(PanelSubsObat, False)
                        CommonFunction.ShowPanel(pnlUangR, True)
                        CommonFunction.ShowPanel(pnlJmlKemasR, True)
                        CommonFunction.ShowPanel(pnlJmlKemasO, True)
                        ' In the checked branch, ddlR is emptied and the uang R list is filled
                        ' from the "flduangr" setting. The row's code is then selected, and
                        ' GetUangR uses that selection and the company code to fill the label.
                        ddlR.Items.Clear()
                        CommonFunction.SetDropDownLisToStdData(AddNewRow_ddlUangR, Methods.GetSettingParameter("flduangr", HisConfiguration.AppId), False)
                        CommonFunction.SelectListItem(AddNewRow_ddlUangR, Trim(_lblKdUangR.Text))
                        AddNewRow_lblUangR.Text = CommonFunction.GetUangR(AddNewRow_ddlUangR, lblKodePerusahaan.Text)
                    Else
                        ' In the unchecked branch, ddlR is filled with the lines of the current
                        ' prescription number, and the row's _lblIkutObat value is selected in
                        ' uppercase, so list values must match in that case.
                        CommonFunction.ShowPanel(PanelPilihResep, True)
                        CommonFunction.ShowPanel(PanelSubsObat, False)
                        CommonFunction.ShowPanel(pnlUangR, False)
                        CommonFunction.ShowPanel(pnlJmlKemasR, True)
                        CommonFunction.ShowPanel(pnlJmlKemasO, True)
                        AddNewRow_ddlUangR.Items.Clear()
                        CommonFunction.SetDropDownLisToResepRd(ddlR, Trim(txtNoResep.Text), False)
                        CommonFunction.SelectListItem(ddlR, Trim(_lblIkutObat.Text.ToUpper))
                    End If

                    ' "1" selects the satuan radio and "2" the kadar radio. Any other value leaves
                    ' both radios as clearAddNewRow left them.
                    If _lblTipe.Text = "1" Then
                        AddNewRow_rbtnSatuan.Checked = True
                        AddNewRow_rbtnKadar.Checked = False
                    ElseIf _lblTipe.Text = "2" Then
                        AddNewRow_rbtnSatuan.Checked = False
                        AddNewRow_rbtnKadar.Checked = True
                    End If

                    ' Location and item code are locked during an edit, so the edited line keeps
                    ' its item and location.
                    ddlLokasi.Enabled = False
                    AddNewRow_txtKodeBarang.Enabled = False
                    AddNewRow_txtKodeBarang.Text = Trim(_lblKodeBarang.Text)

                    ' The inventory record decides discount editing. If fdiskontrans is true, the
                    ' discount field is editable and shows the row's value. If it is false, or the
                    ' item is not found, the field becomes read-only at 0.00, and a missing item
                    ' also blanks lblLabel.
                    Dim myobInventoryItem As New DRAVANIX.BussinessRules.inventoryItem() With {.KdBarang = Trim(_lblKodeBarang.Text)}
                    If myobInventoryItem.SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                        lblLabel.Text = Trim(myobInventoryItem.Label.Value.Trim)
                        If myobInventoryItem.fdiskontrans.Value = True Then
                            chkDiskon.Checked = True
                            AddNewRow_txtDiskon.Text = _lblDiskon.Text
                            AddNewRow_txtDiskon.ReadOnly = False
                        Else
                            chkDiskon.Checked = False
                            AddNewRow_txtDiskon.Text = "0.00"
                            AddNewRow_txtDiskon.ReadOnly = True
                        End If
                    Else
                        AddNewRow_txtDiskon.Text = "0.00"
                        chkDiskon.Checked = False
                        AddNewRow_txtDiskon.ReadOnly = True
                        lblLabel.Text = String.Empty
                    End If
                    myobInventoryItem.Dispose()
                    myobInventoryItem = Nothing

                    AddNewRow_TglExpired.Text = Trim(_lblExpired.Text)
                    AddNewRow_lblNamaBarang.Text = Trim(_lblNamaBarang.Text)

                    ' _KadarObat runs with the item code before the row's quantities are copied
                    ' in.
                    _KadarObat(Trim(AddNewRow_txtKodeBarang.Text))
                    AddNewRow_txtJumlahObat.Text = Trim(_lblQtySatuan.Text)
                    AddNewRow_Satuan.Text = Trim(_lblSatuanObat.Text)
                    AddNewRow_txtJumlahR.Text = Trim(_lblQtyResep.Text)
                    AddNewRow_Hasil.Text = Trim(_lblHasil.Text)
                    ' The discount text is set again from the row here, so the stored value is
                    ' shown even where it was set to 0.00 above. The ReadOnly state chosen above
                    ' still applies.
                    AddNewRow_txtDiskon.Text = Trim(_lblDiskon.Text)
                    AddNewRow_txtHarga.Text = Trim(_lblHarga.Text)
                    AddNewRow_txtSelisih.Text = Trim(_lblSelisih.Text)
                    AddNewRow_txtTotal.Text = Trim(_lblSubTotal.Text)
                    ' Each packaging list is filled first, so the row's code is among its items
                    ' when SelectListItem runs.
                    CommonFunction.SetDropDownLisToEmbalace(AddNewRow_ddlKodeKemasanR, True)
                    CommonFunction.SelectListItem(AddNewRow_ddlKodeKemasanR, Trim(_lblKodeKemasanR.Text))
                    CommonFunction.SetDropDownLisToEmbalace(AddNewRow_ddlKodeKemasanO, True)
                    CommonFunction.SelectListItem(AddNewRow_ddlKodeKemasanO, Trim(_lblKodeKemasanO.Text))
                    AddNewRow_txtJumlahO.Text = Trim(_lblJumlahO.Text)
                    AddNewRow_lblHargaKemasanR.Text = Trim(_lblEmbalaceR.Text)
                    AddNewRow_lblHargaKemasanO.Text = Trim(_lblEmbalaceO.Text)
                    AddNewRow_txtAturanPakai.Text = Trim(_lblAturan.Text)
                    ' Calling the handler directly refreshes the rule description label, because
                    ' assigning Text in code does not raise TextChanged.
                    AddNewRow_txtAturanPakai_TextChanged(Nothing, Nothing)
                    AddNewRow_txtQtyDitagih.Text = Trim(_lblQtyDitagih.Text)
                    AddNewRow_txtHpr.Text = Trim(_lblHpr.Text)
                    AddNewRow_txtHargaDsr.Text = Trim(_lblHargaDsr.Text)
                    AddNewRow_txtMarkUp.Text = Trim(_lblMarkUp.Text)
                    AddNewRow_txtCoverage.Text = Trim(_lblCoverage.Text)

                    ' chkJamin is enabled only when a company code is present, and it starts
                    ' checked only when the price is positive. For example, a price of "12,500.00"
                    ' checks it and "0.00" leaves it unchecked. A blank price makes CDec throw.
                    If lblKodePerusahaan.Text.Trim.Length > 0 Then
                        chkJamin.Enabled = True
                        chkJamin.Checked = False
                        If CDec(AddNewRow_txtHarga.Text.Trim) > 0 Then
                            chkJamin.Checked = True
                        End If
                    Else
                        chkJamin.Enabled = False
                        chkJamin.Checked = False
                    End If

                    AddNewRow_txtAturanPakaiLain.Text = Trim(_lblAturanLain.Text)
                    If _chkObatDalam.Checked = True Then
                        chkObatDalam.Checked = True
                    Else
                        chkObatDalam.Checked = False
                    End If
                    ' CekSatuan runs last, after every panel field has been filled.
                    CekSatuan()
            End Select
        End Sub
#End Region

#Region "Buttons"

        ''' <summary>
        ''' Saves the line in the add-row panel. It recomputes first, checks stock next, and calls
        ''' AddNewResep last.
        ''' </summary>
        Private Sub btnAddNewRow_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAddNewRow.Click
            Page.Validate()

            If Not Page.IsValid Then
                Exit Sub
            End If

            ' Both packaging handlers are called directly to refresh packaging names and prices.
            ' HitungHasil and hitungTotaldt then work from those values, so the saved totals match
            ' the current packaging.
            AddNewRow_ddlKodeKemasanR_SelectedIndexChanged(sender, e)
            AddNewRow_ddlKodeKemasanO_SelectedIndexChanged(sender, e)
            HitungHasil()
            hitungTotaldt()
            ' All stock checks are skipped for non-stock items. When PanelSubsObat is visible, the
            ' substitute item code is checked instead of the original.
            If Not chkNonStock.Checked Then
                If PanelSubsObat.Visible Then
                    CommonFunction.cekStock(Trim(AddNewRow_txtSubsBarang.Text), Trim(txtKodeGudang.Text), Trim(ddlLokasi.SelectedItem.Value), AddNewRow_Hasil.Text)
                Else
                    CommonFunction.cekStock(Trim(AddNewRow_txtKodeBarang.Text), Trim(txtKodeGudang.Text), Trim(ddlLokasi.SelectedItem.Value), AddNewRow_Hasil.Text)
                End If

                ' For a chkR line that already has a key in txtCounter, a resepDt is built from
                ' the prescription number, the key as IkutObat and the quantity, and then checked
                ' against warehouse and location. txtCounter must hold a Guid string, or the
                ' SqlGuid constructor throws.
                If chkR.Checked And txtCounter.Text.Trim.Length > 0 Then
                    Dim myresepDt As New resepDt
                    Dim myresepDTEntity As resepDt
                    myresepDTEntity = myresepDt
                    myresepDTEntity.Noresep = Trim(txtNoResep.Text)
                    myresepDTEntity.IkutObat = New SqlTypes.SqlGuid(Trim(txtCounter.Text))

                    ' A text equal to zero, e.g. "0.00", stores 0. Otherwise the trimmed text goes
                    ' through CDbl, e.g. "2.50" gives 2.5.
                    If AddNewRow_txtJumlahR.Text = 0 Then
                        myresepDTEntity.Qtyresep = 0
                    Else
                        myresepDTEntity.Qtyresep = CDbl(Trim(AddNewRow_txtJumlahR.Text))
                    End If
                    Dim _dataTable As DataTable = myresepDt.CheckStockForDetailObatR(Trim(txtKodeGudang.Text), Trim(ddlLokasi.SelectedItem.Value))
                    ' Any returned row means stock is short. The exception carries that row's name
                    ' and saldo and ends the save before AddNewResep.
                    If _dataTable.Rows.Count > 0 Then
                        ' The object is disposed before the throw, because the throw skips the
                        ' Dispose further down.
                        myresepDt.Dispose()
                        Throw New Exception(_dataTable.Rows(0).Item("nama").ToString & " pada gudang dan lokasi ini hanya ada " & _dataTable.Rows(0).Item("saldo").ToString & ", tidak mencukupi untuk transaksi ini")
                    End If
                    myresepDTEntity = Nothing

                    myresepDt.Dispose()
                    myresepDt = Nothing

                End If
            End If
            ' A line without chkR needs a nonzero quantity R. A zero shows the message in
            ' lblErrorJmlR and stops, and a nonzero value clears any earlier message.
            If Not chkR.Checked Then
                If Trim(AddNewRow_txtJumlahR.Text) = 0 Then
                    lblErrorJmlR.Text = "Jumlah Resep harus lebih dari Nol dan sama dengan obat pokoknya !"
                    Exit Sub
                Else
                    lblErrorJmlR.Text = String.Empty
                End If
            End If

            ' Reached only if no exception was thrown and the zero-quantity check passed.
            AddNewResep(False)

        End Sub

        ''' <summary>
        ''' Hides the add-row panel and resets its fields without saving anything.
        ''' </summary>
        Private Sub btnDone_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDone.Click
            CommonFunction.ShowPanel(PanelROPAddNewRow, False)
            clearAddNewRow()
        End Sub

#End Region

#Region "TextChanged"

        ''' <summary>
        ''' A changed registration number reloads the registration data through _OpenRegistrasi.
        ''' </summary>
        Private Sub txtNoReg_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtNoReg.TextChanged
            _OpenRegistrasi()
        End Sub

        ''' <summary>
        ''' A changed doctor code reloads the doctor data through _OpenDokter.
        ''' </summary>
        Private Sub txtKodeDokter_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtKodeDokter.TextChanged
            _OpenDokter()
        End Sub

        ''' <summary>
        ''' Switches the add-row panel between its two modes. Checked shows the uang R panel, picks
        ''' the "embalace" default packaging, sets quantity R to 0.00 and O to 1.00, and makes the
        ''' rule editable. Unchecked loads the selectable lines into ddlR and takes quantity and
        ''' rule from the selected line.
        ''' </summary>
        Private Sub chkR_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkR.CheckedChanged
            If chkR.Checked Then
                CommonFunction.ShowPanel(PanelPilihResep, False)
                CommonFunction.ShowPanel(PanelSubsObat, False)
                CommonFunction.ShowPanel(pnlUangR, True)
                CommonFunction.ShowPanel(pnlJmlKemasR, True)
                CommonFunction.ShowPanel(pnlJmlKemasO, True)
                CommonFunction.SelectListItem(AddNewRow_ddlKodeKemasanO, Methods.GetSettingParameter("embalace", HisConfiguration.AppId))
                ddlR.Items.Clear()
                CommonFunction.SetDropDownLisToStdData(AddNewRow_ddlUangR, Methods.GetSettingParameter("flduangr", HisConfiguration.AppId), False)

                AddNewRow_txtJumlahR.Text = "0.00"
                AddNewRow_txtJumlahO.Text = "1.00"
                hitungTotaldt()

                AddNewRow_txtAturanPakai.ReadOnly = False
                AddNewRow_txtAturanPakai.Text = String.Empty
                ' The rule was just blanked, so the handler is called to refresh its description
                ' label.
                AddNewRow_txtAturanPakai_TextChanged(Nothing, Nothing)
                AddNewRow_ddlKodeKemasanR.Enabled = True
                AddNewRow_txtJumlahO.ReadOnly = False
                AddNewRow_ddlKodeKemasanO.Enabled = True

            Else
                CommonFunction.ShowPanel(PanelPilihResep, True)
                CommonFunction.ShowPanel(PanelSubsObat, False)
                CommonFunction.ShowPanel(pnlUangR, False)
                CommonFunction.ShowPanel(pnlJmlKemasR, True)
                CommonFunction.ShowPanel(pnlJmlKemasO, True)
                CommonFunction.SelectListItem(AddNewRow_ddlKodeKemasanO, String.Empty)
                AddNewRow_ddlKodeKemasanR.Enabled = False
                AddNewRow_txtJumlahO.ReadOnly = True
                AddNewRow_ddlKodeKemasanO.Enabled = False
                AddNewRow_ddlUangR.Items.Clear()
                ' The unchecked mode needs at least one line in ddlR to choose from.
                loadPilihResep()
                If ddlR.Items.Count > 0 Then
                    AddNewRow_txtJumlahO.Text = "1.00"
                    hitungTotaldt()
                    ' The ddlR handler is called directly to copy the quantity and rule of the
                    ' first selected line.
                    ddlR_SelectedIndexChanged(Nothing, Nothing)
                Else
                    ' With nothing to choose, the box is checked again and the checked layout is
                    ' restored before leaving. The rule field's read-only setting below is then
                    ' skipped.
                    chkR.Checked = True
                    CommonFunction.ShowPanel(PanelPilihResep, False)
                    CommonFunction.ShowPanel(pnlUangR, True)
                    CommonFunction.SelectListItem(AddNewRow_ddlKodeKemasanO, Methods.GetSettingParameter("embalace", HisConfiguration.AppId))
                    CommonFunction.SetDropDownLisToStdData(AddNewRow_ddlUangR, Methods.GetSettingParameter("flduangr", HisConfiguration.AppId), False)
                    AddNewRow_ddlKodeKemasanR.Enabled = True
                    AddNewRow_txtJumlahO.ReadOnly = False
                    AddNewRow_ddlKodeKemasanO.Enabled = True
                    Exit Sub
                End If
                ' The rule came from the chosen line, so it is locked in this mode.
                AddNewRow_txtAturanPakai.ReadOnly = True
            End If

        End Sub

        ''' <summary>
        ''' This handler is empty, as is the discount one, so editing these fields triggers no
        ''' recalculation.
        ''' </summary>
        Private Sub AddNewRow_txtQtyDitagih_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles AddNewRow_txtQtyDitagih.TextChanged
        End Sub

        Private Sub AddNewRow_txtDiskon_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles AddNewRow_txtDiskon.TextChanged
        End Sub

        ''' <summary>
        ''' A change to the price recomputes the line total, and the selisih handler below does the
        ''' same.
        ''' </summary>
        Private Sub AddNewRow_txtHarga_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles AddNewRow_txtHarga.TextChanged
            hitungTotaldt()
        End Sub

        Private Sub AddNewRow_txtSelisih_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles AddNewRow_txtSelisih.TextChanged
            hitungTotaldt()
        End Sub

#End Region

#Region "SelectedIndexChanged"

        ''' <summary>
        ''' Refreshes the packaging name through _OpenKemasan and recomputes the packaging cost.
        ''' With no selection, the name is blanked and the cost set to 0.00. btnAddNewRow_Click also
        ''' calls this directly before saving.
        ''' </summary>
        Private Sub AddNewRow_ddlKodeKemasanR_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles AddNewRow_ddlKodeKemasanR.SelectedIndexChanged
            If Not IsNothing(AddNewRow_ddlKodeKemasanR.SelectedItem) Then
                _OpenKemasan(AddNewRow_ddlKodeKemasanR, AddNewRow_lblNamaKemasanR)
                _HitungEmbalaceR()
            Else
                AddNewRow_lblNamaKemasanR.Text = String.Empty
                AddNewRow_lblHargaKemasanR.Text = "0.00"
            End If
        End Sub

        Private Sub AddNewRow_ddlKodeKemasanO_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles AddNewRow_ddlKodeKemasanO.SelectedIndexChanged
            If Not IsNothing(AddNewRow_ddlKodeKemasanO.SelectedItem) Then
                _OpenKemasan(AddNewRow_ddlKodeKemasanO, AddNewRow_lblNamaKemasanO)
                _HitungEmbalaceO()
            Else
                AddNewRow_lblNamaKemasanO.Text = String.Empty
                AddNewRow_lblHargaKemasanO.Text = "0.00"
            End If
        End Sub

#End Region

#Region "Checkboxes"

        ''' <summary>
        ''' Toggling PPn recalculates the overall total with hitungTotal, not the line total.
        ''' </summary>
        Private Sub chkPPn_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkPPn.CheckedChanged
            hitungTotal()
        End Sub

        ''' <summary>
        ''' Reopens the item with the current guarantee and cito flags, using the substitute code
        ''' when PanelSubsObat is visible. It then moves the whole amount between Harga and Selisih,
        ''' so their sum stays the same.
        ''' </summary>
        Private Sub chkJamin_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkJamin.CheckedChanged
            If Not PanelSubsObat.Visible Then
                _OpenItem(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord, AddNewRow_txtKodeBarang.Text.Trim, chkJamin.Checked, AddNewRow_chkCito.Checked, False)
            Else
                _OpenItem(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord, AddNewRow_txtSubsBarang.Text.Trim, chkJamin.Checked, AddNewRow_chkCito.Checked, False)
            End If
            ' These values are read after _OpenItem, so they reflect whatever that call placed in
            ' the fields.
            Dim _tmpHarga As Decimal = CType(AddNewRow_txtHarga.Text.Trim, Decimal)
            Dim _tmpSelisih As Decimal = CType(AddNewRow_txtSelisih.Text.Trim, Decimal)
            ' For example, Harga 10,000 and Selisih 2,500 become Harga 12,500.00 and Selisih 0.00
            ' when the box is checked and enabled. In any other case they become Harga 0.00 and
            ' Selisih 12,500.00.
            If chkJamin.Checked And chkJamin.Enabled Then
                AddNewRow_txtHarga.Text = Format(_tmpHarga + _tmpSelisih, "#,##0.00")
                AddNewRow_txtSelisih.Text = Format(0, "#,##0.00")
            Else
                AddNewRow_txtHarga.Text = Format(0, "#,##0.00")
                AddNewRow_txtSelisih.Text = Format(_tmpHarga + _tmpSelisih, "#,##0.00")
            End If
        End Sub

        ''' <summary>
        ''' Reopens the item with the new cito flag, picking the code the same way as chkJamin but
        ''' without moving any amounts.
        ''' </summary>
        Private Sub chkCito_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles AddNewRow_chkCito.CheckedChanged
            If Not PanelSubsObat.Visible Then
                _OpenItem(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord, AddNewRow_txtKodeBarang.Text.Trim, chkJamin.Checked, AddNewRow_chkCito.Checked, False)
            Else
                _OpenItem(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord, AddNewRow_txtSubsBarang.Text.Trim, chkJamin.Checked, AddNewRow_chkCito.Checked, False)
            End If
        End Sub

#End Region

#Region "Unposting"

        ''' <summary>
        ''' Unposting is handed entirely to _Void.
        ''' </summary>
        Private Sub btnUnposting_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnUnposting.Click
            _Void()
        End Sub

#End Region

#Region "Resep"
        ''' <summary>
        ''' Loads the ddlR line found by prescription number and selected key, then copies its
        ''' quantity, formatted as "#,##0.00", and its rule. A selected item must exist, or reading
        ''' its Value throws.
        ''' </summary>
        Private Sub ddlR_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ddlR.SelectedIndexChanged
            Dim myRDt As New resepDt
            Dim myRDtEntity As resepDt
            myRDtEntity = myRDt
            myRDtEntity.Noresep = txtNoResep.Text.Trim
            myRDtEntity.Counter = New SqlTypes.SqlGuid(ddlR.SelectedItem.Value)
            myRDt.SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord)
            AddNewRow_txtJumlahR.Text = Format(myRDt.Qtyresep.Value, "#,##0.00")
            AddNewRow_txtAturanPakai.Text = myRDt.Aturan.Value.Trim
            ' The rule description label is refreshed by calling the handler directly.
            AddNewRow_txtAturanPakai_TextChanged(Nothing, Nothing)

            myRDtEntity = Nothing

            myRDt.Dispose()
            myRDt = Nothing
        End Sub

        ''' <summary>
        ''' Looks up the rule code, trimmed and uppercased. A match shows its description in
        ''' uppercase, and no match shows "***".
        ''' </summary>
        Private Sub AddNewRow_txtAturanPakai_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles AddNewRow_txtAturanPakai.TextChanged
            Dim myAturanPakai As New DRAVANIX.BussinessRules.aturanpakai
            Dim myAturanPakaiEntity As DRAVANIX.BussinessRules.aturanpakai
            myAturanPakaiEntity = myAturanPakai
            myAturanPakaiEntity.kdAturan = AddNewRow_txtAturanPakai.Text.Trim.ToUpper
            If myAturanPakai.SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                AddNewRow_lblAturanPakai.Text = myAturanPakai.ketAturan.ToString.Trim.ToUpper
            Else
                AddNewRow_lblAturanPakai.Text = "***"
            End If
            myAturanPakaiEntity = Nothing

            myAturanPakai.Dispose()
            myAturanPakai = Nothing
        End Sub

#End Region

#Region "Hitung"

        ''' <summary>
        ''' Recalculates prices for the whole prescription, stamping the current time and the
        ''' uppercased user ID. The page reloads only when ReCalculatePriceRJ returns true.
        ''' </summary>
        Private Sub btnReCalculate_Clicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReCalculate.Click
            Dim myHitung As New DRAVANIX.BussinessRules.HitungHargaResep
            Dim myHitungEntity As DRAVANIX.BussinessRules.HitungHargaResep
            myHitungEntity = myHitung
            myHitungEntity.NoResep = Trim(txtNoResep.Text)
            myHitungEntity.Lupdate1 = Date.Now
            myHitungEntity.Updater = UCase(Trim(LoggedOnUserID))
            If myHitung.ReCalculatePriceRJ Then
                _Open(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord, "", False)
            End If

            myHitungEntity = Nothing

            myHitung.Dispose()
            myHitung = Nothing
        End Sub

#End Region

#Region " DropDown Changed "
        Private Sub ddlJenisPasien_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlJenisPasien.SelectedIndexChanged
            ' For the company payer type, the company panel is shown and the validator points at
            ' lblKodePerusahaan. Any other type hides the panel and clears the validator target.
            If ddlJenisPasien.SelectedItem.Value = Trim(HisConfiguration.SetVar_KdJmBayarPerusahaan) Then
                CommonFunction.ShowPanel(pnlInstansi, True)
                rfvInstansi.ControlToValidate = "lblKodePerusahaan"
            Else
                CommonFunction.ShowPanel(pnlInstansi, False)
                rfvInstansi.ControlToValidate = ""
            End If
            ' The company code and name are cleared in both cases, so switching payer type always
            ' requires choosing the company again.
            lblKodePerusahaan.Text = String.Empty
            lblPerusahaan.Text = String.Empty
        End Sub
#End Region

    End Class
End Namespace
