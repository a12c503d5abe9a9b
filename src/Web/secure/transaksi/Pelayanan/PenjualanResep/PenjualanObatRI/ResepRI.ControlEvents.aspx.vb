' Code-behind events for a prescription-entry page: a grid of detail rows, an add/edit panel for
' one row, and header lookups. Grid commands fill the panel from a clicked row. The save button
' recomputes packaging and totals, checks stock, then calls AddNewResep. The chkR checkbox
' switches the panel between a standalone "R" row and a row that follows an existing one chosen in
' ddlR. Shared state lives in page controls: txtCounter holds the edited row's key, PanelSubsObat
' visibility picks the main or substitute item code, and IsPosting() blocks every change to an
' approved transaction.
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.Common
Imports DRAVANIX.BussinessRules

Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.PenjualanObatRI

    Partial Class resepri
        Inherits PageBase

#Region " gridResep "

        ''' <summary>
        ''' Dispatches on CommandName, and names other than the three handled here do nothing. Add,
        ''' delete and edit each check IsPosting() first; when it is true they show a message,
        ''' reload the current record through _Open and stop.
        ''' </summary>
        Private Sub gridResep_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles gridResep.ItemCommand
            Debug.WriteLine(e.CommandName)
            Dim cmdArg As String = e.CommandName
            Select Case cmdArg
                Case "_AddNewRow"
                    ' Adding validates the page before the panel opens, so an invalid header never
                    ' reaches row entry.
                    Me.Page.Validate()
                    If Not Me.Page.IsValid Then Exit Sub

                    If IsPosting() Then
                        CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa ditambah lagi.")
                        _Open(DRAVANIXRecStatus.CurrentRecord, "", False)
                        Exit Sub
                    End If
                    ' For a new row the panel is shown and then cleared; the edit branch clears
                    ' first and then overwrites the cleared fields with the row's values.
                    CommonFunction.ShowPanel(PanelROPAddNewRow, True)
                    clearAddNewRow()
                Case "__delete"
                    If IsPosting() Then
                        CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa dihapus.")
                        _Open(DRAVANIXRecStatus.CurrentRecord, "", False)
                        Exit Sub
                    End If
                    ' The row's Guid key from DataKeys goes into txtCounter before _deleteResep
                    ' gets the item code, so both values are set when it runs. When _lblKodeItem
                    ' is missing, nothing is deleted, but txtCounter has still changed.
                    Dim _lblKodeBarang As Label = e.Item.FindControl("_lblKodeItem")
                    txtCounter.Text = CType(gridResep.DataKeys(e.Item.ItemIndex), Guid).ToString
                    If Not _lblKodeBarang Is Nothing Then _deleteResep(_lblKodeBarang.Text)
                Case "Edit"
                    If IsPosting() Then
                        CommonFunction.MsgBox(Me, "Maaf, Transaksi ini sudah Approved, Data tidak bisa diubah.")
                        _Open(DRAVANIXRecStatus.CurrentRecord, "", False)
                        Exit Sub
                    End If
                    clearAddNewRow()
                    CommonFunction.ShowPanel(PanelROPAddNewRow, True)

                    ' The edit path reads every template control of the clicked row and copies its
                    ' value into the matching AddNewRow_ field below.
                    Dim _lblCounter As Label = e.Item.FindControl("_lblCounter")
                    Dim _lblLokasi As Label = e.Item.FindControl("_lblLokasi")
                    Dim _chkResep As CheckBox = e.Item.FindControl("_chkResep")
                    Dim _lblTipe As Label = e.Item.FindControl("_lblTipe")
                    Dim _lblKodeItem As Label = e.Item.FindControl("_lblKodeItem")
                    Dim _lblExpired As Label = e.Item.FindControl("_lblExpired")
                    Dim _lblNamaItem As Label = e.Item.FindControl("_lblNamaItem")
                    Dim _lblQtySatuan As Label = e.Item.FindControl("_lblQtySatuan")
                    Dim _lblSatuanObat As Label = e.Item.FindControl("_lblSatuanObat")
                    Dim _lblQtyResep As Label = e.Item.FindControl("_lblQtyResep")
                    Dim _lblHasil As Label = e.Item.FindControl("_lblHasil")
                    Dim _lblDiskon As Label = e.Item.FindControl("_lblDiskon")
                    Dim _lblHarga As Label = e.Item.FindControl("_lblHarga")
                    Dim _lblSelisih As Label = e.Item.FindControl("_lblSelisih")
                    Dim _lblSubTotal As Label = e.Item.FindControl("_lblSubTotal")

                    Dim _lblEmbalaceR As Label = e.Item.FindControl("_lblEmbalaceR")
                    Dim _lblKodeKemasanR As Label = e.Item.FindControl("_lblKodeKemasanR")
                    Dim _lblQtyKemasO As Label = e.Item.FindControl("_lblQtyKemasO")
                    Dim _lblEmbalaceO As Label = e.Item.FindControl("_lblEmbalaceO")
                    Dim _lblKodeKemasanO As Label = e.Item.FindControl("_lblKodeKemasanO")

                    Dim _lblAturan As Label = e.Item.FindControl("_lblAturan")
                    Dim _lblQtyDitagih As Label = e.Item.FindControl("_lblQtyDitagih")
                    Dim _lblIkutObat As Label = e.Item.FindControl("_lblIkutObat")
                    Dim _chkJamin As CheckBox = e.Item.FindControl("_chkJamin")
                    Dim _chkKurang As CheckBox = e.Item.FindControl("_chkKurang")

                    Dim _lblKdUangR As Label = e.Item.FindControl("_lblKdUangR")
                    Dim _lblHpr As Label = e.Item.FindControl("_lblHpr")
                    Dim _lblHargaDsr As Label = e.Item.FindControl("_lblHargaDsr")
                    Dim _lblMarkUp As Label = e.Item.FindControl("_lblMarkUp")
                    Dim _lblCoverage As Label = e.Item.FindControl("_lblCoverage")
                    Dim _lblAturanLain As Label = e.Item.FindControl("_lblAturanLain")

                    Dim _chkObatDalam As CheckBox = e.Item.FindControl("_chkObatDalam")

                    ' txtCounter keeps the edited row's key; btnAddNewRow_Click later uses it as
                    ' IkutObat for the overstock check.
                    txtCounter.Text = Trim(_lblCounter.Text)
                    CommonFunction.SelectListItem(ddlLokasi, Trim(_lblLokasi.Text))
                    chkR.Checked = _chkResep.Checked
                    ' These two branches set the same panels as chkR_CheckedChanged. Unlike that
                    ' handler, they do not reset quantities, Aturan or enabled states, so the
                    ' row's stored values survive. In R mode the R-fee list is loaded from the
                    ' "flduangr" setting and the row's code is selected. Otherwise ddlR is filled
                    ' for txtNoResep and the followed row is selected by the upper-cased
                    ' _lblIkutObat.
                    If chkR.Checked Then

                        CommonFunction.ShowPanel(PanelPilihResep, False)
                        CommonFunction.ShowPanel(pnlUangR, True)
                        CommonFunction.ShowPanel(pnlJmlKemasR, True)
                        CommonFunction.ShowPanel(pnlJmlKemasO, True)

                        ddlR.Items.Clear()
                        CommonFunction.SetDropDownLisToStdData(AddNewRow_ddlUangR, DRAVANIX.Common.Methods.GetSettingParameter("flduangr", DRAVANIX.Common.HisConfiguration.AppId), False)
                        CommonFunction.SelectListItem(AddNewRow_ddlUangR, Trim(_lblKdUangR.Text))
                        AddNewRow_lblUangR.Text = CommonFunction.GetUangRBbs(AddNewRow_ddlUangR)
                    Else
                        CommonFunction.ShowPanel(PanelPilihResep, True)
                        CommonFunction.ShowPanel(pnlUangR, False)
                        CommonFunction.ShowPanel(pnlJmlKemasR, True)
                        CommonFunction.ShowPanel(pnlJmlKemasO, True)

                        AddNewRow_ddlUangR.Items.Clear()
                        CommonFunction.SetDropDownLisToResepRI(ddlR, Trim(txtNoResep.Text), False)
                        CommonFunction.SelectListItem(ddlR, Trim(_lblIkutObat.Text.ToUpper))

                    End If
                    ' A type of "1" selects the unit radio and "2" selects the strength radio; any
                    ' other value leaves both as clearAddNewRow set them.
                    If _lblTipe.Text = "1" Then
                        AddNewRow_rbtnSatuan.Checked = True
                        AddNewRow_rbtnKadar.Checked = False
                    ElseIf _lblTipe.Text = "2" Then
                        AddNewRow_rbtnSatuan.Checked = False
                        AddNewRow_rbtnKadar.Checked = True
                    End If
                    ' Location and item code are locked during an edit, so a saved edit keeps the
                    ' row's original item and location.
                    ddlLokasi.Enabled = False
                    AddNewRow_txtKodeBarang.Enabled = False
                    AddNewRow_txtKodeBarang.Text = Trim(_lblKodeItem.Text)
                    ' The item master decides only chkdiskon and whether the discount box is
                    ' editable: it is editable when fdiskontrans is true. The discount text set in
                    ' either branch is overwritten a few lines below with the row's own discount.
                    ' When the item is not found, the label is emptied and the discount stays
                    ' read-only.
                    Dim itemR As New inventoryItem
                    With itemR
                        .KdBarang = Trim(_lblKodeItem.Text)
                        If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                            lblLabel.Text = Trim(.Label.Value.Trim) 'Sesuai Nama Generik (JIKA ADA)
                            If .fdiskontrans.Value = True Then
                                chkdiskon.Checked = True
                                AddNewRow_txtDiskon.ReadOnly = False
                            Else
                                chkdiskon.Checked = False
                                AddNewRow_txtDiskon.ReadOnly = True
                            End If
                            AddNewRow_txtDiskon.Text = _lblDiskon.Text
                        Else
                            lblLabel.Text = String.Empty
                            chkdiskon.Checked = False
                            AddNewRow_txtDiskon.Text = "0.00"
                            AddNewRow_txtDiskon.ReadOnly = True
                        End If
                    End With
                    ' The business object is disposed and released as soon as its fields have been
                    ' read.
                    itemR.Dispose()
                    itemR = Nothing

                    AddNewRow_TglExpired.Text = Trim(_lblExpired.Text)

                    AddNewRow_lblNamaBarang.Text = Trim(_lblNamaItem.Text)
                    ' _KadarObat runs after the item code is set and before the quantity fields
                    ' are filled from the row.
                    _KadarObat(Trim(AddNewRow_txtKodeBarang.Text))
                    AddNewRow_txtJumlahObat.Text = Trim(_lblQtySatuan.Text)
                    AddNewRow_Satuan.Text = Trim(_lblSatuanObat.Text)
                    AddNewRow_txtJumlahR.Text = Trim(_lblQtyResep.Text)
                    AddNewRow_Hasil.Text = Trim(_lblHasil.Text)
                    AddNewRow_txtDiskon.Text = Trim(_lblDiskon.Text)
                    AddNewRow_txtHarga.Text = Trim(_lblHarga.Text)
                    AddNewRow_txtSelisih.Text = Trim(_lblSelisih.Text)
                    AddNewRow_txtTotal.Text = Trim(_lblSubTotal.Text)

                    '------------------------ R -------------------------
                    CommonFunction.SetDropDownLisToEmbalace(AddNewRow_ddlKodeKemasanR, True)
                    CommonFunction.SelectListItem(AddNewRow_ddlKodeKemasanR, Trim(_lblKodeKemasanR.Text))
                    '------------------------- O --------------------------
                    CommonFunction.SetDropDownLisToEmbalace(AddNewRow_ddlKodeKemasanO, True)
                    CommonFunction.SelectListItem(AddNewRow_ddlKodeKemasanO, Trim(_lblKodeKemasanO.Text))
                    AddNewRow_txtJumlahO.Text = Trim(_lblQtyKemasO.Text)
                    '------------------------------------------------------
                    AddNewRow_lblHargaKemasanR.Text = Trim(_lblEmbalaceR.Text)
                    AddNewRow_lblHargaKemasanO.Text = Trim(_lblEmbalaceO.Text)
                    '------------------------------------------------------
                    AddNewRow_txtAturanPakai.Text = Trim(_lblAturan.Text)
                    ' The TextChanged handler is called directly with Nothing so the description
                    ' label matches the restored Aturan code.
                    AddNewRow_txtAturanPakai_TextChanged(Nothing, Nothing)
                    AddNewRow_txtQtyDitagih.Text = Trim(_lblQtyDitagih.Text)
                    AddNewRow_txtHpr.Text = Trim(_lblHpr.Text)
                    AddNewRow_txtHargaDsr.Text = Trim(_lblHargaDsr.Text)
                    AddNewRow_txtMarkUp.Text = Trim(_lblMarkUp.Text)
                    AddNewRow_txtCoverage.Text = Trim(_lblCoverage.Text)
                    ' With a company code present, the guarantee box is enabled and ticked only
                    ' when the price is above zero. For example, "12,500.00" ticks it and "0.00"
                    ' leaves it clear. Without a company code it is disabled and unticked.
                    If lblKodePerusahaan.Text.Trim.Length > 0 Then
                        chkJamin.Enabled = True
                        chkJamin.Checked = False
                        If CDec(AddNewRow_txtHarga.Text.Trim) > 0 Then chkJamin.Checked = True
                    Else
                        chkJamin.Enabled = False
                        chkJamin.Checked = False
                    End If
                    AddNewRow_txtAturanPakaiLain.Text = Trim(_lblAturanLain.Text)
                    If _chkObatDalam.Checked Then
                        chkObatDalam.Checked = True
                    Else
                        chkObatDalam.Checked = False
                    End If

                    ' CekSatuan runs last, after every field has its row value.
                    CekSatuan()
            End Select
        End Sub

#End Region

#Region " btnRegistrasi: Click, Load "

        ''' <summary>
        ''' Order matters here: both packaging amounts, then HitungHasil, then hitungTotaldt are
        ''' recomputed before the stock check. This way AddNewRow_Hasil holds the current quantity
        ''' when it is passed to cekStock.
        ''' </summary>
        Private Sub btnAddNewRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddNewRow.Click
            Me.Page.Validate()
            If Not Me.Page.IsValid Then Exit Sub


            AddNewRow_ddlKodeKemasanR_SelectedIndexChanged(sender, e)
            AddNewRow_ddlKodeKemasanO_SelectedIndexChanged(sender, e)
            HitungHasil()
            hitungTotaldt()

            ' Non-stock items skip all stock checks. When the substitute panel is visible, the
            ' substitute code is checked instead of the main code.
            If chkNonStock.Checked = False Then
                'cek 
                If PanelSubsObat.Visible = True Then
                    CommonFunction.cekStock(Trim(AddNewRow_txtSubsBarang.Text), Trim(txtKodeGudang.Text), Trim(ddlLokasi.SelectedItem.Value), AddNewRow_Hasil.Text)
                Else
                    CommonFunction.cekStock(Trim(AddNewRow_txtKodeBarang.Text), Trim(txtKodeGudang.Text), Trim(ddlLokasi.SelectedItem.Value), AddNewRow_Hasil.Text)
                End If

                ' An R-mode row with a row key in txtCounter gets a second, detail-level check.
                ' CheckStockForDetailObatR returns one row per shortfall. The first row's nama and
                ' saldo build the exception message, and the object is disposed before the throw.
                If chkR.Checked And txtCounter.Text.Trim.Length > 0 Then
                    Dim resepRIDt As New ResepRiDt
                    With resepRIDt
                        .Noresep = Trim(txtNoResep.Text)
                        .Nomorfm = Trim(txtNoBuktiResep.Text)
                        .IkutObat = New SqlGuid(Trim(txtCounter.Text))
                        ' The text is compared with 0 through VB numeric conversion, so "0.00"
                        ' counts as zero and Qtyresep becomes 0.
                        If AddNewRow_txtJumlahR.Text = 0 Then
                            .Qtyresep = 0
                        Else
                            .Qtyresep = Trim(AddNewRow_txtJumlahR.Text)
                        End If

                        Dim _dsCek As DataTable
                        _dsCek = resepRIDt.CheckStockForDetailObatR(Trim(txtKodeGudang.Text), Trim(ddlLokasi.SelectedItem.Value))
                        'Cek overstock
                        If _dsCek.Rows.Count > 0 Then
                            resepRIDt.Dispose()
                            Throw New Exception(_dsCek.Rows(0).Item("nama").ToString & " pada gudang dan lokasi ini hanya ada " & _dsCek.Rows(0).Item("saldo").ToString & ", tidak mencukupi untuk transaksi ini")
                        End If

                    End With
                    resepRIDt.Dispose()
                    resepRIDt = Nothing
                End If

            End If

            ' A row that follows another must have a nonzero R quantity. The message goes to
            ' lblErrorJmlR and nothing is saved. This check runs after the stock checks, so a
            ' shortfall exception is raised first.
            If chkR.Checked = False Then
                If Trim(AddNewRow_txtJumlahR.Text) = 0 Then
                    lblErrorJmlR.Text = "Jumlah Resep harus lebih dari Nol dan sama dengan obat pokoknya !"
                    Exit Sub
                Else
                    lblErrorJmlR.Text = String.Empty
                End If
            End If

            AddNewResep(False)

        End Sub

        ''' <summary>
        ''' Closing hides the panel and clears it, so the next add or edit starts empty.
        ''' </summary>
        Private Sub btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDone.Click
            CommonFunction.ShowPanel(PanelROPAddNewRow, False)
            clearAddNewRow()
        End Sub

        ''' <summary>
        ''' Changing the registration number reloads the registration data through
        ''' _OpenRegistrasiRI.
        ''' </summary>
        Private Sub txtNoReg_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNoReg.TextChanged
            _OpenRegistrasiRI()
        End Sub

        ''' <summary>
        ''' Changing the doctor code reloads the doctor through _OpenDokter.
        ''' </summary>
        Private Sub txtKodeDokter_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKodeDokter.TextChanged
            _OpenDokter()
        End Sub

        ''' <summary>
        ''' Checking the box gives a standalone R row. The O packaging defaults to the "embalace"
        ''' setting, R quantity is set to 0.00 and O quantity to 1.00, Aturan is cleared and made
        ''' editable, and both packaging inputs are enabled. Unchecking makes the row follow an
        ''' existing one: the packaging inputs are locked, ddlR is loaded, and the chosen row's
        ''' quantity and Aturan are copied in.
        ''' </summary>
        Private Sub chkR_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkR.CheckedChanged
            If chkR.Checked Then

                CommonFunction.ShowPanel(PanelPilihResep, False)
                CommonFunction.ShowPanel(pnlUangR, True)
                CommonFunction.ShowPanel(pnlJmlKemasR, True)
                CommonFunction.ShowPanel(pnlJmlKemasO, True)

                CommonFunction.SelectListItem(AddNewRow_ddlKodeKemasanO, DRAVANIX.Common.Methods.GetSettingParameter("embalace", DRAVANIX.Common.HisConfiguration.AppId))

                ddlR.Items.Clear()
                CommonFunction.SetDropDownLisToStdData(AddNewRow_ddlUangR, DRAVANIX.Common.Methods.GetSettingParameter("flduangr", DRAVANIX.Common.HisConfiguration.AppId), False)

                AddNewRow_txtJumlahR.Text = "0.00"
                AddNewRow_txtJumlahO.Text = "1.00"

                ' Totals are recomputed right after the quantities reset, so the panel shows
                ' values for 0 R and 1 O.
                hitungTotaldt()

                AddNewRow_txtAturanPakai.ReadOnly = False
                AddNewRow_txtAturanPakai.Text = String.Empty
                AddNewRow_txtAturanPakai_TextChanged(Nothing, Nothing)


                AddNewRow_ddlKodeKemasanR.Enabled = True
                AddNewRow_txtJumlahO.ReadOnly = False
                AddNewRow_ddlKodeKemasanO.Enabled = True

            Else

                CommonFunction.ShowPanel(PanelPilihResep, True)
                CommonFunction.ShowPanel(pnlUangR, False)
                CommonFunction.ShowPanel(pnlJmlKemasR, True)
                CommonFunction.ShowPanel(pnlJmlKemasO, True)

                ' An empty selection clears the O packaging, because a following row takes no
                ' packaging of its own.
                CommonFunction.SelectListItem(AddNewRow_ddlKodeKemasanO, String.Empty)

                AddNewRow_ddlKodeKemasanR.Enabled = False
                AddNewRow_txtJumlahO.ReadOnly = True
                AddNewRow_ddlKodeKemasanO.Enabled = False

                AddNewRow_ddlUangR.Items.Clear()

                loadPilihResep()
                ' With no row to follow, the box is forced back to checked and the handler reruns
                ' once. The checked branch does not recurse, so this ends. Exit Sub keeps Aturan
                ' editable.
                If ddlR.Items.Count > 0 Then
                    AddNewRow_txtJumlahO.Text = "1.00"
                    hitungTotaldt()
                    ddlR_SelectedIndexChanged(Nothing, Nothing)
                Else
                    chkR.Checked = True
                    chkR_CheckedChanged(sender, e)
                    Exit Sub
                End If

                AddNewRow_txtAturanPakai.ReadOnly = True
            End If

        End Sub

#End Region

        Private Sub AddNewRow_txtQtyDitagih_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNewRow_txtQtyDitagih.TextChanged

        End Sub

        Private Sub AddNewRow_txtDiskon_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNewRow_txtDiskon.TextChanged

        End Sub

        ''' <summary>
        ''' Editing the price refreshes the row total.
        ''' </summary>
        Private Sub AddNewRow_txtHarga_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNewRow_txtHarga.TextChanged
            hitungTotaldt()
        End Sub

        ''' <summary>
        ''' Editing the difference refreshes the row total as well.
        ''' </summary>
        Private Sub AddNewRow_txtSelisih_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNewRow_txtSelisih.TextChanged
            hitungTotaldt()
        End Sub

        ''' <summary>
        ''' With a company code, SetVar.GetValue(company, "FM_") is read after the call. A value of
        ''' "1" selects _HitungEmbalaceRAsKes; a null or any other value, or no company, uses
        ''' _HitungEmbalaceR. With no selection, the name is cleared and the price is set to 0.00.
        ''' </summary>
        Private Sub AddNewRow_ddlKodeKemasanR_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNewRow_ddlKodeKemasanR.SelectedIndexChanged
            If Not IsNothing(AddNewRow_ddlKodeKemasanR.SelectedItem) Then
                _OpenKemasan(AddNewRow_ddlKodeKemasanR, AddNewRow_lblNamaKemasanR)
                Dim NamaPerusahaan As String = lblKodePerusahaan.Text.Trim()
                If Not NamaPerusahaan.Trim = String.Empty Then
                    Dim objSetVar As New SetVar
                    objSetVar.GetValue(NamaPerusahaan, "FM_")
                    If SetVar.nilai.IsNull Then
                        _HitungEmbalaceR()
                    Else
                        If SetVar.nilai.Value.Trim = "1" Then
                            _HitungEmbalaceRAsKes()
                        Else
                            _HitungEmbalaceR()
                        End If
                    End If
                Else
                    _HitungEmbalaceR()
                End If
            Else
                AddNewRow_lblNamaKemasanR.Text = String.Empty
                AddNewRow_lblHargaKemasanR.Text = "0.00"
            End If

        End Sub

        ''' <summary>
        ''' The O packaging has no company rule: a selection always uses _HitungEmbalaceO, and no
        ''' selection resets the name and price.
        ''' </summary>
        Private Sub AddNewRow_ddlKodeKemasanO_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNewRow_ddlKodeKemasanO.SelectedIndexChanged
            If Not IsNothing(AddNewRow_ddlKodeKemasanO.SelectedItem) Then
                _OpenKemasan(AddNewRow_ddlKodeKemasanO, AddNewRow_lblNamaKemasanO)

                _HitungEmbalaceO()
            Else
                AddNewRow_lblNamaKemasanO.Text = String.Empty
                AddNewRow_lblHargaKemasanO.Text = "0.00"
            End If
        End Sub

        Private Sub chkPPn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPPn.CheckedChanged

        End Sub

        ''' <summary>
        ''' The item is reopened with the current guarantee and urgent flags, using the substitute
        ''' code when that panel is visible. The price and difference are then moved between each
        ''' other, keeping their sum. For example, price 10,000 and difference 2,500 become
        ''' 12,500.00 and 0.00 when the box is ticked and enabled, and 0.00 and 12,500.00 otherwise.
        ''' </summary>
        Private Sub chkJamin_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkJamin.CheckedChanged
            If PanelSubsObat.Visible = False Then
                _OpenItem(DRAVANIXRecStatus.CurrentRecord, AddNewRow_txtKodeBarang.Text.Trim, chkJamin.Checked, AddNewRow_chkCito.Checked, False)
            Else
                _OpenItem(DRAVANIXRecStatus.CurrentRecord, AddNewRow_txtSubsBarang.Text.Trim, chkJamin.Checked, AddNewRow_chkCito.Checked, False)
            End If

            Dim _harga As Decimal = CDec(AddNewRow_txtHarga.Text.Trim)
            Dim _selsihHarga As Decimal = CDec(AddNewRow_txtSelisih.Text.Trim)
            If chkJamin.Checked And chkJamin.Enabled Then
                AddNewRow_txtHarga.Text = Format((_harga + _selsihHarga), "#,##0.00")
                AddNewRow_txtSelisih.Text = Format(0, "#,##0.00")
            Else
                AddNewRow_txtHarga.Text = Format(0, "#,##0.00")
                AddNewRow_txtSelisih.Text = Format((_harga + _selsihHarga), "#,##0.00")
            End If

        End Sub

        ''' <summary>
        ''' Toggling urgent only reopens the item with the new flag; the price and difference are
        ''' not redistributed here.
        ''' </summary>
        Private Sub chkCito_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddNewRow_chkCito.CheckedChanged

            If PanelSubsObat.Visible = False Then
                _OpenItem(DRAVANIXRecStatus.CurrentRecord, AddNewRow_txtKodeBarang.Text.Trim, chkJamin.Checked, AddNewRow_chkCito.Checked, False)
            Else
                _OpenItem(DRAVANIXRecStatus.CurrentRecord, AddNewRow_txtSubsBarang.Text.Trim, chkJamin.Checked, AddNewRow_chkCito.Checked, False)
            End If

        End Sub

        ''' <summary>
        ''' Unposting delegates entirely to _Void.
        ''' </summary>
        Private Sub btnUnposting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnposting.Click
            _Void()
        End Sub

        ''' <summary>
        ''' The followed row is loaded by txtNoResep, the Guid value of the selected ddlR item and
        ''' txtNoBuktiResep. Its quantity is formatted to two decimals and its Aturan is copied.
        ''' chkR_CheckedChanged also calls this with Nothing arguments.
        ''' </summary>
        Private Sub ddlR_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlR.SelectedIndexChanged
            Dim resepRIDt As New ResepRiDt
            With resepRIDt
                .Noresep = txtNoResep.Text.Trim
                .Counter = New SqlGuid(ddlR.SelectedItem.Value)
                .Nomorfm = txtNoBuktiResep.Text.Trim
                .SelectOne(DRAVANIXRecStatus.CurrentRecord)
                AddNewRow_txtJumlahR.Text = Format(.Qtyresep.Value, "#,##0.00")
                AddNewRow_txtAturanPakai.Text = .Aturan.Value.Trim
                AddNewRow_txtAturanPakai_TextChanged(Nothing, Nothing)
            End With
            resepRIDt.Dispose()
            resepRIDt = Nothing
        End Sub

        ''' <summary>
        ''' The code is upper-cased before lookup, so case does not matter. An unknown or empty code
        ''' shows "***" instead of a description.
        ''' </summary>
        Private Sub AddNewRow_txtAturanPakai_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNewRow_txtAturanPakai.TextChanged

            Dim aturanpakai As New aturanpakai
            With aturanpakai
                .kdAturan = AddNewRow_txtAturanPakai.Text.Trim.ToUpper
                If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
                    AddNewRow_lblAturanPakai.Text = .ketAturan.ToString.Trim.ToUpper
                Else
                    AddNewRow_lblAturanPakai.Text = "***"
                End If
            End With
            aturanpakai.Dispose()
            aturanpakai = Nothing
        End Sub

        ''' <summary>
        ''' Prices are recalculated for the whole prescription, stamped with the current time and
        ''' the upper-cased user. Only when ReCalculatePriceRI returns true are the record, main
        ''' document number, toolbar and grid refreshed; on false the page keeps its old values.
        ''' </summary>
        Private Sub btnReCalculate_Clicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReCalculate.Click
            Dim _object As New HitungHargaResep
            With _object
                .NoResep = Trim(txtNoResep.Text)
                .Lupdate1 = DateTime.Now
                .Updater = UCase(Trim(LoggedOnUserID))
                If .ReCalculatePriceRI() Then
                    _Open(DRAVANIXRecStatus.CurrentRecord, "", False)
                    txtNoBuktiResep.Text = _OpenNomorfmUtama()
                    _initToolbarAfterOpen()
                    UpdateViewGridResep()
                End If
            End With
            _object.Dispose()
            _object = Nothing
        End Sub

    End Class
End Namespace
