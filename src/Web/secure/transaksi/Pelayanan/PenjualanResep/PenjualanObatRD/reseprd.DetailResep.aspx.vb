Imports System.Data.SqlClient
Imports System.Data
Imports DRAVANIX.Medinfras.Web.Common
Imports DRAVANIX.Medinfras.Web.Common.Data
Imports DRAVANIX.Medinfras.Web.CommonLibs
Imports DRAVANIX.Medinfras.Web.Common.Module
Imports DRAVANIX.Medinfras.Web.CrystalReportLibs
Imports DRAVANIX.SKDPOnline.Data

Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.PenjualanObatRD
Partial Class reseprd
    Inherits PageBase

#Region "add new resep"
    Private Sub AddNewResep(Optional ByVal bposting As Boolean = False)
        Me.Page.Validate()
        If Me.Page.IsValid = False Then
            Exit Sub
        End If

        ' An R line (chkR ticked) with a non-zero prescription quantity and the blank packaging
        ' item " " is rejected, but only when the "embalaceracikan" setting is true. Comparing
        ' Text with 0 relies on late binding, which converts the text to a number, so "0.00"
        ' counts as zero.
        If (AddNewRow_txtJumlahR.Text <> 0 And AddNewRow_ddlKodeKemasanR.SelectedItem.Value = " " And chkR.Checked = True) Then
            If CBool(DRAVANIX.Common.Methods.GetSettingParameter("embalaceracikan", "FM_")) = True Then
                CommonFunction.MsgBox(Me, "Embalace Racikan harus dipilih.")
                Exit Sub
            End If
        End If
        ' _save runs with these flags before the authorization check and before any detail row is
        ' written.
        _save(False, False, True, False)
        ' When the user's group is not authorized for this warehouse and location, the method
        ' stops here without saving the line. Any message comes from inside that call.
        If Not DRAVANIX.Common.Methods.OtorisasiUserGroupGudangLokasi(LoggedOnUserGroupID.Trim, txtKodeGudang.Text.Trim, ddlLokasi.SelectedItem.Value.Trim, "FM_") Then
            Exit Sub
        End If
        Dim resepDTDAL As New DRAVANIX.BussinessRules.RawatDarurat.resepDt
        Dim i_RowsAffected As Boolean = False
        Dim is_update As Boolean = False
        With resepDTDAL
            .Noresep = Trim(txtNoResep.Text)
            If Len(Trim(txtCounter.Text)) = 0 Then
                is_update = False
            Else
                .Noresep = Trim(txtNoResep.Text)
                .Counter = New SqlTypes.SqlGuid(Trim(txtCounter.Text))
                is_update = (.SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0)
            End If
            .Noresep = Trim(txtNoResep.Text)
            If Len(txtCounter.Text.ToString.Trim) > 0 Then
                .Counter = New SqlTypes.SqlGuid(Trim(txtCounter.Text))
            End If
            .Kdlokasi = ddlLokasi.SelectedItem.Value
            .Jenis = chkR.Checked
            ' IkutObat links a line to the R line it follows. A following line takes the counter
            ' chosen in ddlR. An R line being updated points to itself. A new R line leaves
            ' IkutObat unset here.
            If chkR.Checked = False Then
                .IkutObat = New SqlTypes.SqlGuid(ddlR.SelectedItem.Value)
            Else
                If is_update Then
                    .IkutObat = New SqlTypes.SqlGuid(Trim(txtCounter.Text))
                End If
            End If
            ' Tipe 1 is satuan and 2 is kadar. This matches how the grid's Edit command sets the
            ' radio buttons back from the stored row.
            .Tipe = New SqlTypes.SqlDouble(IIf(AddNewRow_rbtnSatuan.Checked = True, 1, 2))
            ' While the substitute panel is shown, the substitute code is stored as the line's
            ' item. The same choice is made again for UangR below.
            If PanelSubsObat.Visible Then
                .Kdbarang = Trim(AddNewRow_txtSubsBarang.Text)
            Else
                .Kdbarang = Trim(AddNewRow_txtKodeBarang.Text)
            End If
            .Qtysatuan = Trim(AddNewRow_txtJumlahObat.Text)
            .Satobat = Trim(AddNewRow_Satuan_code.Text)

            If AddNewRow_txtJumlahR.Text = 0 Then
                .Qtyresep = 0
            Else
                .Qtyresep = Trim(AddNewRow_txtJumlahR.Text)
            End If

            .Hasil = Trim(AddNewRow_Hasil.Text)
            .DiskonPc = Trim(AddNewRow_txtDiskon.Text)
            .Expired = CommonFunction.CDate(AddNewRow_TglExpired.Text, "dd-MM-yyyy")
            .Hargajual = Trim(AddNewRow_txtHarga.Text)
            .Selisih = Trim(AddNewRow_txtSelisih.Text)
            .Embalace = AddNewRow_lblHargaKemasanR.Text
            ' When the packaging list has no selection, SelectedItem is Nothing and reading Value
            ' throws. The catch turns that into a message, and nothing is saved.
            Try
                .Kemas = Trim(AddNewRow_ddlKodeKemasanR.SelectedItem.Value)
            Catch ex As Exception
                CommonFunction.MsgBox(Me, "Embalace racikan belum dipilih.")
                Exit Sub
            End Try

            .EmbalaceO = AddNewRow_lblHargaKemasanO.Text
            .QtyKemasO = Trim(AddNewRow_txtJumlahO.Text)
            .KemasO = Trim(AddNewRow_ddlKodeKemasanO.SelectedItem.Value)
            .Aturan = Trim(AddNewRow_txtAturanPakai.Text)

            If AddNewRow_txtJumlahR.Text = 0 Then
                .Racikan = False
            Else
                .Racikan = True
            End If
            .Jamin = chkJamin.Checked
            .QtyDitagih = Trim(AddNewRow_txtQtyDitagih.Text)
            .Posting = bposting
            ' KdUangR stays empty when no fee is selected, and also when the company code equals
            ' the "instkry" setting.
            If IsNothing(AddNewRow_ddlUangR.SelectedItem) Then
                .KdUangR = String.Empty
            Else
                If Trim(lblKodePerusahaan.Text) = DRAVANIX.Common.Methods.GetSettingParameter("instkry", DRAVANIX.Common.HisConfiguration.AppId) Then
                    .KdUangR = String.Empty
                Else
                    .KdUangR = Trim(AddNewRow_ddlUangR.SelectedItem.Value)
                End If
            End If
            ' UangR is derived from the fee list, the code of the item actually sold and the
            ' result quantity.
            .UangR = CommonFunction.GetUangRWithVarX(AddNewRow_ddlUangR, CStr(IIf(PanelSubsObat.Visible, Trim(AddNewRow_txtSubsBarang.Text), Trim(AddNewRow_txtKodeBarang.Text))), Trim(AddNewRow_Hasil.Text))
            .Updater = LoggedOnUserID
            .Lupdate = Date.Now
            .Hpr = Trim(AddNewRow_txtHpr.Text)
            .HargaDsr = Trim(AddNewRow_txtHargaDsr.Text)
            .MarkUp = AddNewRow_txtMarkUp.Text
            .Coverage = Trim(AddNewRow_txtCoverage.Text)
            .Jumlah = Trim(AddNewRow_txtTotal.Text)
            .Cito = AddNewRow_chkCito.Checked
            ' The discount amount is recomputed from the values just assigned: hasil × (hargajual
            ' + selisih) × diskonpc / 100. Example: hasil 10, hargajual 800, selisih 200 and 5%
            ' give 10 × 1,000 × 5 / 100 = 500.
            .Diskon = .Hasil.Value * (.Hargajual.Value + .Selisih.Value) * .DiskonPc.Value / 100
            .AturanPakaiLain = AddNewRow_txtAturanPakaiLain.Text.Trim
            .ObatDalam = chkObatDalam.Checked
            ' After an update the editor panel is hidden. After an insert it stays open for the
            ' next line.
            If is_update Then
                .Counter = New SqlTypes.SqlGuid(txtCounter.Text)
                i_RowsAffected = .Update()
                CommonFunction.ShowPanel(PanelROPAddNewRow, False)
            Else
                i_RowsAffected = .Insert()
            End If
            ' For a following line, UpdateIkutObat is called after the save with Counter switched
            ' to the R line chosen in ddlR. This happens whether or not the insert or update
            ' succeeded.
            If chkR.Checked = False Then
                .Noresep = Trim(txtNoResep.Text)
                .Counter = New SqlTypes.SqlGuid(Trim(ddlR.SelectedItem.Value))
                .IkutObat = New SqlTypes.SqlGuid(ddlR.SelectedItem.Value)
                .UpdateIkutObat()
            End If

            ' The grid and the editor are refreshed only when the save reports success.
            If i_RowsAffected = True Then
                UpdateViewGridResep()
                clearAddNewRow()
            End If
        End With
        resepDTDAL.Dispose()
        resepDTDAL = Nothing

    End Sub
#End Region

#Region "delete resep"
    ''' <summary>
    ''' The line is found by the prescription number and the counter in txtCounter. The grid's
    ''' delete command fills txtCounter just before this call.
    ''' </summary>
    Private Sub _deleteResep(ByVal ItemID As String)
        ' Without a prescription number nothing is deleted and the grid is not refreshed.
        If Len(Trim(txtNoResep.Text)) = 0 Then
            Exit Sub
        End If

        Dim resepDTDAL As New DRAVANIX.BussinessRules.RawatDarurat.resepDt
        With resepDTDAL
            .Noresep = Trim(txtNoResep.Text)
            .Counter = New SqlTypes.SqlGuid(Trim(txtCounter.Text))
            .Delete()
        End With
        resepDTDAL.Dispose()
        resepDTDAL = Nothing

        clearAddNewRow()
        UpdateViewGridResep()
    End Sub

    ''' <summary>
    ''' Deletes every detail line of the prescription. It neither refreshes the grid nor clears the
    ''' editor, so the caller must do that.
    ''' </summary>
    Private Sub _deleteAllResep()
        If Len(Trim(txtNoResep.Text)) = 0 Then
            Exit Sub
        End If

        Dim resepDTDAL As New DRAVANIX.BussinessRules.RawatDarurat.resepDt
        With resepDTDAL
            .Noresep = Trim(txtNoResep.Text)
            .DeleteByNoResep()
        End With
        resepDTDAL.Dispose()
        resepDTDAL = Nothing

    End Sub

#End Region

#Region "update view Resep"
    ''' <summary>
    ''' Reloads all lines of the prescription and adds a computed subtotal to each. It sums insured
    ''' and patient totals into the two labels, binds the grid and keeps the same view in the
    ''' session.
    ''' </summary>
    Private Sub UpdateViewGridResep()
        Dim resepDTDAL As New DRAVANIX.BussinessRules.RawatDarurat.resepDt
        Dim DTblgridResep As DataTable

        Dim lStSub As Double = 0
        Dim lStSubO As Double = 0
        Dim GrandTotal As Double = 0
        Dim GrandTotalSelisih As Double = 0

        Dim hasil As Double = 0
        Dim totalselisih As Decimal
        Dim hargajual As Decimal

        Dim diskon As Double
        Dim emb As Double = 0
        Dim embO As Double = 0
        Dim uangr As Double = 0


        With resepDTDAL
            .Noresep = Trim(txtNoResep.Text)
            DTblgridResep = .SelectByNoResep()
        End With
        resepDTDAL.Dispose()
        resepDTDAL = Nothing

        ' The subtotal column exists only in this in-memory table and is filled by the loop below.
        DTblgridResep.Columns.Add("subtotal", System.Type.GetType("System.Decimal"))

        Dim dr() As DataRow = DTblgridResep.Select()

        ' The labels are reset first, so a prescription with no lines shows 0.00 for both totals.
        lblTotal.Text = "0.00"
        lblTotalSelisih.Text = "0.00"

        If dr.Length > 0 Then
            Dim index As Integer

            For index = 1 To dr.Length
                hasil = dr(index - 1)("hasil")
                ' Here totalselisih holds the hargajual column and hargajual holds the selisih
                ' column. So lStSub is the insured part and lStSubO the patient part.
                totalselisih = dr(index - 1)("hargajual")
                hargajual = dr(index - 1)("selisih")
                diskon = dr(index - 1)("diskonpc")
                emb = dr(index - 1)("embalace")
                embO = dr(index - 1)("embalaceO")
                uangr = dr(index - 1)("uangr")
                ' Each part is discounted, then passed through pbulat with 50. The packaging fees
                ' and uang R are added to the insured part only. Example: hasil 3, price 1,000 and
                ' discount 10% give 3 × 1,000 × 0.9 = 2,700 before pbulat.
                lStSub = CommonFunction.pbulat((hasil * totalselisih * (1 - diskon / 100)), 50) + emb + embO + uangr
                lStSubO = CommonFunction.pbulat((hasil * hargajual * (1 - diskon / 100)), 50)
                GrandTotal = GrandTotal + lStSub
                GrandTotalSelisih = GrandTotalSelisih + lStSubO
                ' A row's subtotal is the sum of both parts, while lblTotal and lblTotalSelisih
                ' keep the two parts apart.
                dr(index - 1)("subtotal") = lStSub + lStSubO
            Next
        End If
        lblTotal.Text = Format(GrandTotal, "#,##0.00")
        lblTotalSelisih.Text = Format(GrandTotalSelisih, "#,##0.00")

        gridResep.DataSource = DTblgridResep.DefaultView
        gridResep.DataBind()

        ' The session holds the same view that is bound to the grid, including the computed
        ' subtotals.
        Session("DictatedDV") = DTblgridResep.DefaultView

        txtRecCount.Text = "Jumlah Item : " & DTblgridResep.Rows.Count
    End Sub
#End Region

#Region "Load Resep DropDownList"
    Private Sub loadPilihResep()
        ' Fills ddlR with the R lines of the current prescription. Each value is a line counter
        ' that a following line can point to.
        CommonFunction.SetDropDownLisToResepRd(ddlR, Trim(txtNoResep.Text), False)
    End Sub
#End Region

#Region "_OpenItem"
    ''' <summary>
    ''' Loads an item by code and record status into the editor and prices it through
    ''' Price.GetItemPrice. LoadSemua also resets the unit choice and unit text, so the coverage and
    ''' cito handlers pass False to keep what the user set.
    ''' </summary>
    Private Sub _OpenItem(ByVal recStatus As DRAVANIX.BussinessRules.DRAVANIXRecStatus, _
                          ByVal KodeBarang As String, _
                          Optional ByVal cekJamin As Boolean = True, _
                          Optional ByVal Cito As Boolean = False, _
                          Optional ByVal LoadSemua As Boolean = True)
        ' An empty code changes nothing on the form.
        If Len(KodeBarang.Trim) = 0 Then
            Exit Sub
        End If

        Dim oSetvar As New DRAVANIX.Common.SetVar

        Dim kddepartemen As String = String.Empty
        ' The department and class codes come from the "kdpnjfarmasi" and "kdkelasrd" settings and
        ' are passed to GetItemPrice.
        kddepartemen = oSetvar.GetValue("kdpnjfarmasi", "RS_")

        Dim kdklsrd As String = String.Empty
        kdklsrd = oSetvar.GetValue("kdkelasrd", "RS_")

        Dim inventoryItemDAL As New DRAVANIX.BussinessRules.inventoryItem
        With inventoryItemDAL
            .KdBarang = Trim(KodeBarang)
            If .SelectOne(recStatus).Rows.Count > 0 Then

                ' When the lookup uses a record status other than CurrentRecord, the code of the
                ' record found replaces KodeBarang, so pricing uses that item.
                If recStatus <> DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord Then
                    KodeBarang = .KdBarang.Value
                End If

                AddNewRow_lblNamaBarang.Text = .Nmdesc1.Value.Trim
                ' Coverage can only be ticked when a payer company name is shown. Its ticked state
                ' comes from cekJamin.
                chkJamin.Enabled = (Len(lblPerusahaan.Text.Trim) > 0)
                chkJamin.Checked = cekJamin
                chkNonStock.Checked = .NonStock.Value
                lblKadar.Text = .Kadar.Value.ToString
                lblKdSatuan.Text = .Kdsatuan.Value.ToString
                lblSatuanKc.Text = .Satuankc.Value.ToString
                lblPotong.Text = .Potong.Value.ToString
                lblLabel.Text = Trim(.Label.Value.ToString)
                AddNewRow_txtHpr.text = .Hargastock.Value
                AddNewRow_txtHargaDsr.text = .Hargadsr.Value
                ' The kadar option is disabled when the item has zero kadar or no unit code.
                If .Kadar.Value = 0 Or .Kdsatuan.Value.Trim = "" Then
                    AddNewRow_rbtnKadar.Enabled = False
                Else
                    AddNewRow_rbtnKadar.Enabled = True
                End If
                If LoadSemua Then
                    AddNewRow_rbtnSatuan.Checked = True
                    AddNewRow_rbtnKadar.Checked = False
                    AddNewRow_Satuan.Text = GetSatuanFromSTDFIELDDT(.Satuankc)
                End If

                Dim hargaJualObat As Double = 0
                Dim hargabeliobat As Double = 0
                Dim hargabeliobatppn As Double = 0
                Dim Hrgjual As Double = 0
                Dim hargadsr As Double = 0
                Dim hargadsrppn As Double = 0
                Dim Kdmarkup As String = String.Empty
                Dim Markup As Double = 0
                Dim TarifEmbalace As Double = 0
                Dim Ppn As Double

                Dim uangR As Double = 0

                Hrgjual = .Hrgjual.Value
                hargadsr = .Hargadsr.Value
                hargabeliobat = .Hargastock.Value
                Ppn = DRAVANIX.Common.Methods.GetSettingParameter("ppnjual", DRAVANIX.Common.HisConfiguration.AppId)
                hargabeliobatppn = hargabeliobat * (1 + (Ppn / 100))
                hargadsrppn = hargadsr * (1 + (Ppn / 100))
                Markup = .Markup.Value
                Kdmarkup = .Kdmarkup.Value

                Dim res As DRAVANIX.BussinessRules.Price
                ' The displayed harga and selisih come from this call, using the registration, the
                ' company and the current time. Markup and coverage are reset to 0.00.
                res = DRAVANIX.BussinessRules.Price.GetItemPrice(txtNoReg.Text.Trim, "FM_", KodeBarang.Trim, "FMRD_", kddepartemen, kdklsrd, lblKodePerusahaan.Text.Trim, Date.Now, String.Empty, String.Empty, String.Empty)

                AddNewRow_txtMarkUp.Text = Format(0D, "#,##0.00")
                AddNewRow_txtHarga.Text = Format(res.komptr1, "#,##0.00")
                AddNewRow_txtSelisih.Text = Format(res.komptr1sl, "#,##0.00")
                AddNewRow_txtHargaDsr.Text = Format(hargadsr, "#,##0.00")
                AddNewRow_txtCoverage.Text = Format(0D, "#,##0.00")
                Dim percendiskon As Decimal = 0
                ' The discount percent is komptr1bb over komptr1 + komptr1sl. Example: 100 / (800
                ' + 200) × 100 = 10.00. When komptr1bb is zero the percent is 0 and no division
                ' happens.
                If Not (res.komptr1bb = 0) Then
                    percendiskon = (res.komptr1bb / (res.komptr1 + res.komptr1sl)) * 100
                Else
                    percendiskon = 0
                End If
                AddNewRow_txtDiskon.Text = Format(percendiskon, "#,##0.00")
                ' The item's fdiskontrans flag decides whether the discount box can be edited.
                If .fdiskontrans.Value Then
                    chkDiskon.checked = True
                    AddNewRow_txtDiskon.ReadOnly = False
                Else
                    chkDiskon.checked = False
                    AddNewRow_txtDiskon.ReadOnly = True
                End If
            Else
                ' When no item is found, a non-current record status leaves the form as it is. For
                ' CurrentRecord every item field in the editor is reset to empty or zero.
                If (recStatus <> DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord) Then
                    inventoryItemDAL.Dispose()
                    Exit Sub
                End If
                AddNewRow_lblNamaBarang.Text = String.Empty
                chkNonStock.Checked = False
                lblKadar.Text = "0"
                lblKdSatuan.Text = String.Empty
                lblSatuanKc.Text = String.Empty
                lblPotong.Text = "0"
                chkJamin.Enabled = False
                chkJamin.Checked = False
                AddNewRow_rbtnSatuan.Enabled = True
                AddNewRow_rbtnKadar.Enabled = True
                AddNewRow_rbtnSatuan.Checked = True
                AddNewRow_rbtnKadar.Checked = False
                AddNewRow_txtJumlahObat.Text = "0.00"
                AddNewRow_txtJumlahR.Enabled = True
                AddNewRow_txtJumlahR.Text = "0.00"
                AddNewRow_Satuan.Text = String.Empty
                AddNewRow_Satuan_code.Text = String.Empty
                lblLabel.Text = String.Empty
                AddNewRow_txtDiskon.Text = "0.00"
                chkDiskon.checked = False
                AddNewRow_txtDiskon.ReadOnly = True
                AddNewRow_txtHarga.Text = "0.00"
                AddNewRow_txtJumlahR.Text = "0.00"
                AddNewRow_Hasil.Text = "0.00"
                AddNewRow_txtTotal.Text = "0.00"

                AddNewRow_txtHpr.text = "0.00"
                AddNewRow_txtHargaDsr.text = "0.00"
                AddNewRow_txtMarkUp.Text = "0.00"
                AddNewRow_txtCoverage.Text = "0.00"
                AddNewRow_txtDiskon.Text = "0.00"
            End If
        End With
        inventoryItemDAL.Dispose()
        inventoryItemDAL = Nothing
    End Sub
#End Region

End Class
End Namespace
