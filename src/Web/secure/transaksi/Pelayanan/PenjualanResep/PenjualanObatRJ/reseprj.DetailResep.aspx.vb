' Code-behind for the outpatient prescription detail lines. It saves a detail row from the
' AddNewRow form, either inserting it or updating it, and can delete one row or every row of the
' prescription. It also recomputes per-row subtotals and the totals shown in gridResep, and fills
' the form from an inventory item and its price. The form controls are the shared state:
' txtNoResep and txtCounter identify the row, and _OpenItem fills the fields that AddNewResep
' later reads back. After each change, UpdateViewGridResep re-reads the rows and stores the
' resulting view in Session("DictatedDV").
Imports Telerik.Web.UI
Imports DRAVANIX.Common
Imports DRAVANIX.Common.BussinessRules
Imports System.Data.SqlTypes

Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.PenjualanObatRJ
Partial Public Class reseprj
    Inherits PageBase

#Region " Private Function "
    ''' <summary>
    ''' Saves the row being edited. The order is page validation, the compound-packaging check,
    ''' _save, and the warehouse/location authorization. A failure at any of these stops the method
    ''' before the detail record is built. Passing bposting as True marks the row as posted.
    ''' </summary>
    Private Sub AddNewResep(Optional ByVal bposting As Boolean = False)

        Page.Validate()
        If Not Page.IsValid Then Exit Sub
        ' Applies only to a compounded line (chkR checked) with a non-zero compound quantity and a
        ' blank packaging selection. It blocks saving only when the embalaceracikan setting is
        ' true.
        If AddNewRow_txtJumlahR.Text <> 0 And AddNewRow_ddlKodeKemasanR.SelectedItem.Value = " " And chkR.Checked = True Then
            Dim EmbalaceRacikan As Boolean = CBool(DRAVANIX.Common.Methods.GetSettingParameter("embalaceracikan", "FM_"))
            If EmbalaceRacikan = True Then
                CommonFunction.MsgBox(Me, "Embalace Racikan harus dipilih.")
                Exit Sub
            End If
        End If
        _save(False, False, True, False)
        If Not Methods.OtorisasiUserGroupGudangLokasi(LoggedOnUserGroupID.Trim, txtKodeGudang.Text.Trim, ddlLokasi.SelectedItem.Value.Trim, "FM_") Then
            Exit Sub
        End If

        Dim oRecord As New BussinessRules.resepDt
        Dim result As Boolean = False
        Dim GridCounter As Boolean = False

        With oRecord
            .Noresep = New SqlString(Trim(txtNoResep.Text))

            ' GridCounter becomes true only when txtCounter holds a value and a current record
            ' with that prescription and counter already exists. It decides between Update and
            ' Insert further down.
            If Len(Trim(txtCounter.Text)) = 0 Then
                GridCounter = False
            Else
                .Noresep = New SqlString(Trim(txtNoResep.Text))
                .Counter = New SqlGuid(Trim(txtCounter.Text))
                GridCounter = CBool(.SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0)
            End If

            .Noresep = New SqlString(Trim(txtNoResep.Text))
            If Len(txtCounter.Text.ToString.Trim) > 0 Then .Counter = New SqlGuid(Trim(txtCounter.Text))
            .Kdlokasi = New SqlString(ddlLokasi.SelectedItem.Value)
            .Jenis = New SqlBoolean(chkR.Checked)
            ' A non-compounded item is linked to the row chosen in ddlR. A compounded item that
            ' already exists is linked to its own counter, and a new compounded item leaves
            ' IkutObat unset.
            If chkR.Checked = False Then
                .IkutObat = New SqlGuid(ddlR.SelectedItem.Value)
            Else
                If GridCounter = True Then
                    .IkutObat = New SqlGuid(Trim(txtCounter.Text))
                End If
            End If
            ' Tipe is 1 when the unit radio button is selected and 2 otherwise.
            .Tipe = New SqlDouble(IIf(AddNewRow_rbtnSatuan.Checked = True, 1, 2))
            ' While the substitute panel is visible, the substitute item code is stored instead of
            ' the original code. The same choice is made again for UangR.
            If PanelSubsObat.Visible = True Then
                .Kdbarang = New SqlString(Trim(AddNewRow_txtSubsBarang.Text))
            Else
                .Kdbarang = New SqlString(Trim(AddNewRow_txtKodeBarang.Text))
            End If
            .Qtysatuan = New SqlString(Trim(AddNewRow_txtJumlahObat.Text))
            .Satobat = New SqlString(Trim(AddNewRow_Satuan_code.Text))
            'Baru
            If AddNewRow_txtJumlahR.Text = 0 Then
                .Qtyresep = New SqlDouble(0)
            Else
                .Qtyresep = New SqlDouble(Trim(AddNewRow_txtJumlahR.Text))
            End If
            .Hasil = New SqlDouble(Trim(AddNewRow_Hasil.Text))
            .DiskonPc = New SqlDouble(Trim(AddNewRow_txtDiskon.Text))
            .Expired = New SqlDateTime(CommonFunction.CDate(AddNewRow_TglExpired.Text, "dd-MM-yyyy"))
            .Hargajual = New SqlDouble(Trim(AddNewRow_txtHarga.Text))
            .Selisih = New SqlDouble(Trim(AddNewRow_txtSelisih.Text))
            'Baru
            .Embalace = New SqlDouble(AddNewRow_lblHargaKemasanR.Text)
            ' If no packaging item is selected, SelectedItem is Nothing and reading Value throws.
            ' The user is then told and the method ends, after _save has already run.
            Try
                .Kemas = New SqlString(Trim(AddNewRow_ddlKodeKemasanR.SelectedItem.Value))
            Catch ex As Exception
                CommonFunction.MsgBox(Me, "Embalace racikan belum dipilih.")
                Exit Sub
            End Try
            .EmbalaceO = New SqlDouble(AddNewRow_lblHargaKemasanO.Text)
            .QtyKemasO = New SqlDouble(Trim(AddNewRow_txtJumlahO.Text))
            .KemasO = New SqlString(Trim(AddNewRow_ddlKodeKemasanO.SelectedItem.Value))
            .Aturan = New SqlString(Trim(AddNewRow_txtAturanPakai.Text))
            'Baru
            If AddNewRow_txtJumlahR.Text = 0 Then
                .Racikan = New SqlBoolean(False)
            Else
                .Racikan = New SqlBoolean(True)
            End If
            .Jamin = New SqlBoolean(chkJamin.Checked)
            .QtyDitagih = New SqlDouble(Trim(AddNewRow_txtQtyDitagih.Text))
            .Posting = New SqlBoolean(bposting)

            ' KdUangR is left empty when nothing is selected in AddNewRow_ddlUangR, or when the
            ' company code equals the instkry setting. Otherwise it takes the selected code.
            If IsNothing(AddNewRow_ddlUangR.SelectedItem) Then
                .KdUangR = New SqlString(String.Empty)
            Else
                If Trim(lblKodePerusahaan.Text) = Methods.GetSettingParameter("instkry", HisConfiguration.AppId) Then
                    .KdUangR = New SqlString(String.Empty)
                Else
                    .KdUangR = New SqlString(Trim(AddNewRow_ddlUangR.SelectedItem.Value))
                End If
            End If

            If PanelSubsObat.Visible = True Then
                .UangR = New SqlDouble(CommonFunction.GetUangRWithVarX(AddNewRow_ddlUangR, Trim(AddNewRow_txtSubsBarang.Text), CDbl(Trim(AddNewRow_Hasil.Text))))
            Else
                .UangR = New SqlDouble(CommonFunction.GetUangRWithVarX(AddNewRow_ddlUangR, Trim(AddNewRow_txtKodeBarang.Text), CDbl(Trim(AddNewRow_Hasil.Text))))
            End If

            .Updater = New SqlString(LoggedOnUserID)
            .Lupdate = New SqlDateTime(DateTime.Now)

            .Hpr = New SqlMoney(CDbl(Trim(AddNewRow_txtHpr.Text)))
            .HargaDsr = New SqlMoney(CDbl(Trim(AddNewRow_txtHargaDsr.Text)))
            .MarkUp = New SqlMoney(CDbl(AddNewRow_txtMarkUp.Text))
            .Coverage = New SqlMoney(CDbl(Trim(AddNewRow_txtCoverage.Text)))
            .Jumlah = New SqlDouble(Trim(AddNewRow_txtTotal.Text))
            .Cito = New SqlBoolean(AddNewRow_chkCito.Checked)
            ' Discount amount is Hasil times (Hargajual plus Selisih) times DiskonPc / 100. For
            ' example, 10 × (1000 + 200) × 5 / 100 = 600.
            .Diskon = New SqlDouble((.Hasil.Value * (.Hargajual.Value + .Selisih.Value)) * .DiskonPc.Value / 100)
            .AturanPakaiLain = New SqlString(AddNewRow_txtAturanPakaiLain.Text.Trim())
            .ObatDalam = New SqlBoolean(chkObatDalam.Checked)
            ' An existing row is updated and the add-row panel is hidden. Otherwise a new row is
            ' inserted.
            If GridCounter = True Then
                .Counter = New SqlGuid(txtCounter.Text)
                result = .Update()
                CommonFunction.ShowPanel(PanelROPAddNewRow, False)
            Else
                result = .Insert()
            End If

            ' For a non-compounded item, the same record object is re-pointed at the ddlR row,
            ' with both Counter and IkutObat set to that value, and UpdateIkutObat is called. This
            ' runs whether or not the save succeeded.
            If chkR.Checked = False Then
                .Noresep = New SqlString(Trim(txtNoResep.Text))
                .Counter = New SqlGuid(Trim(ddlR.SelectedItem.Value))
                .IkutObat = New SqlGuid(ddlR.SelectedItem.Value)
                .UpdateIkutObat()
            End If

            ' The grid is refreshed and the form cleared only after a successful save, so a failed
            ' save keeps the user's input on screen.
            If result = True Then
                UpdateViewGridResep()
                clearAddNewRow()
            End If
        End With

        oRecord.Dispose()
        oRecord = Nothing
    End Sub

    ''' <summary>
    ''' Deletes the single row identified by txtNoResep and txtCounter. It then clears the form and
    ''' reloads the grid. Nothing happens when there is no prescription number.
    ''' </summary>
    Private Sub _deleteResep(ByVal ItemID As String)

        If Len(Trim(txtNoResep.Text)) = 0 Then Exit Sub

        Dim oRecord As New BussinessRules.resepDt

        With oRecord
            .Noresep = New SqlString(Trim(txtNoResep.Text))
            .Counter = New SqlGuid(Trim(txtCounter.Text))
            .Delete()
        End With

        oRecord.Dispose()
        oRecord = Nothing

        clearAddNewRow()
        UpdateViewGridResep()

    End Sub

    ''' <summary>
    ''' Removes every detail row of the prescription in txtNoResep. Unlike _deleteResep, it leaves
    ''' the grid and form untouched.
    ''' </summary>
    Private Sub _deleteAllResep()

        If Len(Trim(txtNoResep.Text)) = 0 Then Exit Sub

        Dim oRecord As New BussinessRules.resepDt

        With oRecord
            .Noresep = New SqlString(Trim(txtNoResep.Text))
            .DeleteByNoResep()
        End With

        oRecord.Dispose()
        oRecord = Nothing

    End Sub

    ''' <summary>
    ''' Reloads all rows of the prescription and adds a computed subtotal column to each. It sets
    ''' both total labels, binds gridResep, and keeps the view in session.
    ''' </summary>
    Private Sub UpdateViewGridResep()

        Dim oRecord As New BussinessRules.resepDt
        Dim oDTViews As DataTable
        Dim fTotalHargaOriginal As Double = 0.0
        Dim fTotalHargaSelisih As Double = 0.0
        Dim fTotalHargaJual As Double = 0
        Dim fTotalHargaJualSelisih As Double = 0
        Dim fhasil As Double = 0
        Dim fHrgjual As Decimal = 0
        Dim fUpselisih As Decimal = 0
        Dim fDiskonPrc As Double = 0
        Dim fEmbalace As Double = 0
        Dim fEmbalaceO As Double = 0
        Dim fuangr As Double = 0

        With oRecord
            .Noresep = New SqlString(Trim(txtNoResep.Text))
            oDTViews = .SelectByNoResep()
        End With

        oRecord.Dispose()
        oRecord = Nothing

        oDTViews.Columns.Add("subtotal", GetType(System.Decimal))
        Dim oROW() As DataRow
        oROW = oDTViews.Select()
        lblTotal.Text = "0.00"
        lblTotalSelisih.Text = "0.00"

        ' For each row, the base part is the result of CommonFunction.pbulat with 50 applied to
        ' hasil × hargajual × (1 − diskonpc/100), plus embalace, embalaceO and uangr. The
        ' difference part is pbulat of the same product using selisih. Before pbulat, hasil 2,
        ' price 1000 and 10% discount give 1800.
        If oROW.Length > 0 Then
            For i As Integer = 1 To oROW.Length
                fhasil = oROW(i - 1).Item("hasil")
                fHrgjual = oROW(i - 1).Item("hargajual")
                fUpselisih = oROW(i - 1).Item("selisih")
                fDiskonPrc = CDbl(oROW(i - 1).Item("diskonpc"))
                fEmbalace = CDbl(oROW(i - 1).Item("embalace"))
                fEmbalaceO = CDbl(oROW(i - 1).Item("embalaceO"))
                fuangr = CDbl(oROW(i - 1).Item("uangr"))

                fTotalHargaOriginal = CommonFunction.pbulat((fhasil * CDbl(fHrgjual) * (1 - (fDiskonPrc / 100))), 50) + fEmbalace + fEmbalaceO + fuangr
                fTotalHargaSelisih = CommonFunction.pbulat((fhasil * CDbl(fUpselisih) * (1 - (fDiskonPrc / 100))), 50)

                ' lblTotal sums only the base parts and lblTotalSelisih sums only the difference
                ' parts. The row subtotal is their sum, and with no rows both labels show 0.00.
                fTotalHargaJual += fTotalHargaOriginal
                fTotalHargaJualSelisih += fTotalHargaSelisih

                oROW(i - 1).Item("subtotal") = (fTotalHargaOriginal + fTotalHargaSelisih)
            Next i
        End If
        lblTotal.Text = Format(fTotalHargaJual, "#,##0.00")
        lblTotalSelisih.Text = Format(fTotalHargaJualSelisih, "#,##0.00")
        gridResep.DataSource = oDTViews.DefaultView()
        gridResep.DataBind()
        Session("DictatedDV") = oDTViews.DefaultView

        txtRecCount.Text = "Jumlah Item : " & oDTViews.Rows.Count
    End Sub

    ''' <summary>
    ''' Refills ddlR with the rows of the current prescription. This is the list used as the link
    ''' target for non-compounded items.
    ''' </summary>
    Private Sub loadPilihResep()

        CommonFunction.SetDropDownLisToResep(ddlR, Trim(txtNoResep.Text), False)

    End Sub

    ''' <summary>
    ''' Looks up an item and fills the add-row form from it. An empty code does nothing. The
    ''' kdpnjfarmasi and kdkelasrj settings are read only to be passed to the price lookup.
    ''' </summary>
    Private Sub _OpenItem(ByVal recStatus As BussinessRules.DRAVANIXRecStatus, ByVal KodeBarang As String, Optional ByVal cekJamin As Boolean = True, Optional ByVal Cito As Boolean = False, Optional ByVal LoadSemua As Boolean = True)

        If Len(KodeBarang.Trim) = 0 Then Exit Sub

        Dim setvar As New Common.SetVar
        Dim kdPenunjang As String
        Dim kdkelasrj As String
        kdPenunjang = String.Empty
        kdPenunjang = setvar.GetValue("kdpnjfarmasi", "RS_")

        kdkelasrj = String.Empty
        kdkelasrj = setvar.GetValue("kdkelasrj", "RS_")

        Dim oRecord As New BussinessRules.inventoryItem
        With oRecord
            .KdBarang = New SqlString(Trim(KodeBarang))
            If .SelectOne(recStatus).Rows.Count > 0 Then
                ' For any status other than CurrentRecord, the found item's code is written back
                ' into the item code box.
                If recStatus <> BussinessRules.DRAVANIXRecStatus.CurrentRecord Then AddNewRow_txtKodeBarang.Text = .KdBarang.Value
                AddNewRow_lblNamaBarang.Text = .Nmdesc1.Value.Trim

                chkJamin.Enabled = Len(lblPerusahaan.Text.Trim) > 0
                chkJamin.Checked = cekJamin
                chkNonStock.Checked = .NonStock.Value

                lblKadar.Text = .Kadar.Value.ToString
                lblKdSatuan.Text = .Kdsatuan.Value.ToString
                lblSatuanKc.Text = .Satuankc.Value.ToString
                lblPotong.Text = .Potong.Value.ToString
                lblLabel.Text = Trim(.Label.Value.ToString)
                AddNewRow_txtHpr.Text = .Hargastock.Value
                AddNewRow_txtHargaDsr.Text = .Hargadsr.Value

                ' The strength (kadar) option is available only when the item has a non-zero
                ' strength and a non-blank unit code.
                If .Kadar.Value = 0.0 Or .Kdsatuan.Value.Trim = "" Then AddNewRow_rbtnKadar.Enabled = False Else AddNewRow_rbtnKadar.Enabled = True

                ' With LoadSemua true, the form is reset to unit mode and the unit label is
                ' refreshed. Passing False keeps the user's current mode.
                If LoadSemua = True Then
                    AddNewRow_rbtnSatuan.Checked = True
                    AddNewRow_rbtnKadar.Checked = False
                    AddNewRow_Satuan.Text = GetSatuanFromSTDFIELDDT(.Satuankc)
                End If

                Dim HargaDalam As Double = 0
                Dim hargabeli As Double = 0
                Dim hargabeliPPN As Double = 0
                Dim HargaJual As Double = 0
                Dim PriceDsr As Double = 0
                Dim Selisih As Double = 0
                Dim kdMarkUp As String = String.Empty
                Dim MarkUp As Double = 0
                Dim PriceDr As Double = 0
                Dim pembayaran As Double = 0
                Dim ppn As Double
                Dim d_HargaItemDetail As DRAVANIX.BussinessRules.Price

                HargaJual = .Hrgjual.Value
                PriceDsr = .Hargadsr.Value
                hargabeli = .Hargastock.Value
                ppn = Convert.ToDouble(DRAVANIX.Common.Methods.GetSettingParameter("ppnjual", HisConfiguration.AppId))
                hargabeliPPN = hargabeli * ((1 + (ppn / 100)))
                Selisih = (PriceDsr * (1 + (ppn / 100)))
                MarkUp = .Markup.Value
                kdMarkUp = .Kdmarkup.Value

                ' The price is looked up for the substitute item when its panel is visible, and
                ' for the main item otherwise, at the current time and for the company in
                ' lblKodePerusahaan.
                If PanelSubsObat.Visible = True Then
                    d_HargaItemDetail = DRAVANIX.BussinessRules.Price.GetItemPrice(txtNoReg.Text.Trim(), "FM_", AddNewRow_txtSubsBarang.Text.Trim(), "FMRJ_", kdPenunjang, kdkelasrj, lblKodePerusahaan.Text.Trim, DateTime.Now, String.Empty, String.Empty, String.Empty)
                Else
                    d_HargaItemDetail = DRAVANIX.BussinessRules.Price.GetItemPrice(txtNoReg.Text.Trim(), "FM_", AddNewRow_txtKodeBarang.Text.Trim(), "FMRJ_", kdPenunjang, kdkelasrj, lblKodePerusahaan.Text.Trim, DateTime.Now, String.Empty, String.Empty, String.Empty)
                End If

                ' The price and difference fields come from the price lookup, while markup and
                ' coverage are reset to zero. The base price field is overwritten with the
                ' formatted item value set earlier.
                AddNewRow_txtMarkUp.Text = Format(0D, "#,##0.00")
                AddNewRow_txtHarga.Text = Format(d_HargaItemDetail.KomPtr1, "#,##0.00")
                AddNewRow_txtSelisih.Text = Format(d_HargaItemDetail.KomPtr1Sl, "#,##0.00")
                AddNewRow_txtHargaDsr.Text = Format(PriceDsr, "#,##0.00")
                AddNewRow_txtCoverage.Text = Format(0D, "#,##0.00")

                Dim DiskonPrc As Decimal = 0
                ' The discount percent is KomPtr1Bb divided by (KomPtr1 + KomPtr1Sl), times 100.
                ' For example, 120 / (1000 + 200) × 100 = 10. It stays 0 when KomPtr1Bb is 0.
                If d_HargaItemDetail.KomPtr1Bb <> 0 Then
                    DiskonPrc = (d_HargaItemDetail.KomPtr1Bb / (d_HargaItemDetail.KomPtr1 + d_HargaItemDetail.KomPtr1Sl)) * 100
                Else
                    DiskonPrc = 0
                End If
                AddNewRow_txtDiskon.Text = Format(DiskonPrc, "#,##0.00")

                If .fdiskontrans.Value = True Then
                    chkdiskon.Checked = True
                    AddNewRow_txtDiskon.ReadOnly = False
                Else
                    chkdiskon.Checked = False
                    AddNewRow_txtDiskon.ReadOnly = False
                End If
            Else
                ' When the item is not found under any status other than CurrentRecord, the method
                ' leaves the form as it is. Only a miss on the current record clears every item
                ' field back to defaults.
                If recStatus <> BussinessRules.DRAVANIXRecStatus.CurrentRecord Then
                    oRecord.Dispose()
                    oRecord = Nothing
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
                AddNewRow_txtDiskon.ReadOnly = False
                chkdiskon.Checked = False

                AddNewRow_txtHarga.Text = "0.00"
                AddNewRow_txtJumlahR.Text = "0.00"
                AddNewRow_Hasil.Text = "0.00"
                AddNewRow_txtTotal.Text = "0.00"
                AddNewRow_txtHpr.Text = "0.00"
                AddNewRow_txtHargaDsr.Text = "0.00"
                AddNewRow_txtMarkUp.Text = "0.00"
                AddNewRow_txtCoverage.Text = "0.00"
                AddNewRow_txtDiskon.Text = "0.00"
            End If
        End With
        oRecord.Dispose()
        oRecord = Nothing
    End Sub

    ''' <summary>
    ''' Refreshes only the four strength and unit labels from the current inventory record. If the
    ''' item is not found, they are reset to 0 or blank.
    ''' </summary>
    Private Sub _KadarObat(ByVal kdbarang As String)
        Dim oRecord As New BussinessRules.inventoryItem
        With oRecord
            .KdBarang = New SqlString(Trim(kdbarang))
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
        oRecord.Dispose()
        oRecord = Nothing
    End Sub

#End Region

End Class
End Namespace
