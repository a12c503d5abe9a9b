' Keeps the detail lines of a resepBebas prescription sale, and fills the add-row form from
' inventory and price data. _OpenItem and _KadarObat load an item's unit, strength and price
' fields into the AddNewRow_* controls. AddNewResep writes those controls into a resepBebasDt row,
' keyed by txtNoResep and txtCounter, and then calls UpdateViewGridResep. That method reloads
' every line of the prescription, works out line subtotals and grand totals, rebinds gridResep and
' stores the view in Session("DictatedDV"). ddlR, filled by loadPilihResep, supplies the parent
' line for rows saved with chkR unchecked.
Imports System.Data
Imports System.Data.SqlTypes
Imports DRAVANIX.Common
Imports DRAVANIX.Medinfras.Common
Imports DRAVANIX.BussinessRules

Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.PenjualanObat

    Partial Public Class resepBebas
        Inherits PageBase

#Region " Private Method "

#Region "Resep"
        ''' <summary>
        ''' Saves the add-row form as one detail line. It inserts a new line, or updates an existing
        ''' one when txtCounter holds a Counter that SelectOne finds. On success it refreshes the
        ''' grid and clears the form. bposting is copied straight into the line's Posting flag.
        ''' </summary>
        Private Sub AddNewResep(Optional ByVal bposting As Boolean = False)
            Page.Validate()
            If Not Page.IsValid Then
                Return
            End If

            ' The packaging check applies only when a compound quantity was entered, the R
            ' packaging list still has its single-space item selected and chkR is checked. It
            ' throws only when the "embalaceracikan" setting is on.
            Dim EmbalaceRacikan As Boolean = (AddNewRow_txtJumlahR.Text <> 0) And (AddNewRow_ddlKodeKemasanR.SelectedItem.Value = " ") And (chkR.Checked)
            If EmbalaceRacikan = True Then
                If CBool(Methods.GetSettingParameter("embalaceracikan", "FM_")) Then
                    Throw New Exception("Embalace Racikan harus dipilih !")
                End If

            End If

            ' The header is saved before the detail row is built.
            _save(False, False, True, False)

            'Add BHS
            Dim resepDt As New resepBebasDt
            Dim retVal, isUpdate As Boolean
            isUpdate = False
            With resepDt
                .Noresep = Trim(txtNoResep.Text)
                'check apakah updating data? apabila counter tidak null
                'dan ada dalam database maka yes
                If Len(Trim(txtCounter.Text)) = 0 Then
                    isUpdate = False
                Else
                    .Noresep = Trim(txtNoResep.Text)
                    .Counter = New SqlGuid(Trim(txtCounter.Text))
                    ' A non-empty Counter that matches no current record is treated as an insert,
                    ' not an update.
                    isUpdate = (.SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0)
                End If
                .Noresep = Trim(txtNoResep.Text)

                If Len(txtCounter.Text.ToString.Trim) > 0 Then .Counter = New SqlGuid(Trim(txtCounter.Text))

                .Kdlokasi = ddlLokasi.SelectedItem.Value
                .Jenis = chkR.Checked

                ' With chkR unchecked, the line is tied to the parent picked in ddlR. When it is
                ' checked and updated, it points at itself. When it is checked and new, IkutObat
                ' is left unset.
                If chkR.Checked = False Then
                    .IkutObat = New SqlGuid(ddlR.SelectedItem.Value)
                Else
                    If isUpdate Then
                        .IkutObat = New SqlGuid(Trim(txtCounter.Text))
                    End If
                End If

                ' Tipe is 1 when the unit radio button is chosen and 2 otherwise, for example when
                ' strength is chosen.
                .Tipe = CDbl(IIf((AddNewRow_rbtnSatuan.Checked = True), 1, 2))

                ' When the substitute panel is showing, the substitute item code is stored instead
                ' of the original one. UangR below makes the same choice.
                If PanelSubsObat.Visible Then
                    .Kdbarang = Trim(AddNewRow_txtSubsBarang.Text)
                Else
                    .Kdbarang = Trim(AddNewRow_txtKodeBarang.Text)
                End If

                .Qtysatuan = Trim(AddNewRow_txtJumlahObat.Text)
                .Satobat = Trim(AddNewRow_Satuan_code.Text)
                ' The text is compared with the number 0, so "0.00" also counts as zero. The same
                ' test sets Racikan to False below.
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
                .Kemas = Trim(AddNewRow_ddlKodeKemasanR.SelectedItem.Value)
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

                If IsNothing(AddNewRow_ddlUangR.SelectedItem) Then
                    .KdUangR = String.Empty
                Else
                    .KdUangR = Trim(AddNewRow_ddlUangR.SelectedItem.Value)
                End If

                If PanelSubsObat.Visible Then
                    .UangR = CommonFunction.GetUangRWithVarX(AddNewRow_ddlUangR, Trim(AddNewRow_txtSubsBarang.Text), Trim(AddNewRow_Hasil.Text))
                Else
                    .UangR = CommonFunction.GetUangRWithVarX(AddNewRow_ddlUangR, Trim(AddNewRow_txtKodeBarang.Text), Trim(AddNewRow_Hasil.Text))
                End If
                .Updater = Me.LoggedOnUserID
                .Lupdate = Date.Now
                .Hpr = Trim(AddNewRow_txtHpr.Text)
                .HargaDsr = Trim(AddNewRow_txtHargaDsr.Text)
                .MarkUp = AddNewRow_txtMarkUp.Text
                .Coverage = Trim(AddNewRow_txtCoverage.Text)
                .Jumlah = Trim(AddNewRow_txtTotal.Text)
                .Cito = AddNewRow_chkCito.Checked

                ' The discount amount is Hasil × (Hargajual + Selisih) × DiskonPc / 100. For
                ' example, Hasil 10, Hargajual 1000, Selisih 200 and DiskonPc 5 give 10 × 1200 × 5
                ' / 100 = 600.
                .Diskon = (.Hasil.Value * (.Hargajual.Value + .Selisih.Value) * .DiskonPc.Value / 100)
                .AturanPakaiLain = AddNewRow_txtAturanPakaiLain.Text.Trim
                .ObatDalam = chkObatDalam.Checked

                ' A failed Update is published and reaches the caller as an error, so the
                ' parent-line link below is not updated.
                If isUpdate Then
                    .Counter = New SqlGuid(txtCounter.Text)
                    Try
                        retVal = .Update
                        CommonFunction.ShowPanel(Me.PanelROPAddNewRow, False)
                    Catch ex As Exception
                        ExceptionManager.Publish(ex)
                        Throw
                    End Try
                    If Not retVal Then Throw New Exception("Data obat gagal disimpan.")
                Else
                    ' A False result from Insert does not throw. The grid is then not refreshed
                    ' and the form is not cleared, but the parent-line step below still runs.
                    retVal = .Insert
                End If
                ' This runs after a save that did not throw. It re-points Counter at
                ' the parent compounding line picked in ddlR and calls UpdateIkutObat on that
                ' line.
                If chkR.Checked = False Then
                    ' The same resepBebasDt object is reused here. Its Counter is overwritten with
                    ' the parent's key, so it no longer refers to the line just saved.
                    .Noresep = Trim(txtNoResep.Text)
                    .Counter = New SqlGuid(Trim(ddlR.SelectedItem.Value))
                    .IkutObat = New SqlGuid(ddlR.SelectedItem.Value)
                    .UpdateIkutObat()
                End If

                If retVal Then
                    UpdateViewGridResep()
                    clearAddNewRow()
                End If
            End With
            resepDt.Dispose()
        End Sub

        ''' <summary>
        ''' Deletes the line whose Counter is in txtCounter; ItemID is not read. The delete is
        ''' refused while byrBebas finds a payment for this prescription that is not void.
        ''' </summary>
        Private Sub _deleteResep(ByVal ItemID As String)
            'validasi
            If Len(Trim(txtNoResep.Text)) = 0 Then
                Exit Sub
            End If

            '**tambahan 09 Oktober 2006
            'apakah sudah keluar uangR atau pun uangJaspel?
            ''tidak boleh dihapus 
            Dim myValidate As New byrBebas
            With myValidate
                .Noresep = Trim(txtNoResep.Text)
                ' myValidate is disposed before the throw, because the Dispose at the end of the
                ' method is skipped on that path.
                If .SelectNotVoid.Rows.Count > 0 Then
                    myValidate.Dispose()
                    Throw New Exception("Data tidak boleh dihapus karena sudah ada transaksi pembayaran.")
                End If

                Dim theDetailResep As New resepBebasDt
                With theDetailResep
                    .Noresep = Trim(txtNoResep.Text)
                    .Counter = New SqlGuid(Trim(txtCounter.Text))
                    ' Only one line is removed: the match on Noresep plus Counter.
                    .Delete()
                End With
                theDetailResep.Dispose()

                ' The form is cleared before the grid is rebuilt, so the deleted line no longer
                ' appears in either.
                clearAddNewRow()
                UpdateViewGridResep()
            End With
            myValidate.Dispose()
        End Sub

        ''' <summary>
        ''' Removes every detail line of the current prescription in one call. Unlike _deleteResep,
        ''' it runs no payment check and does not refresh the grid.
        ''' </summary>
        Private Sub _deleteAllResep()
            'validasi
            If Len(Trim(txtNoResep.Text)) = 0 Then
                Exit Sub
            End If

            Dim theDetailResep As New resepBebasDt
            With theDetailResep
                .Noresep = Trim(txtNoResep.Text)
                .DeleteByNoResep()
            End With
            theDetailResep.Dispose()
        End Sub

        ''' <summary>
        ''' Reloads all lines of the prescription and adds a computed "subtotal" column. It
        ''' accumulates the price total and the price-difference total into the two labels, then
        ''' binds the grid.
        ''' </summary>
        Private Sub UpdateViewGridResep()
            Dim myData As New resepBebasDt
            Dim myDataTable As DataTable
            Dim GrandTotal, GrandTotalSls As Double
            Dim jumlah, jumlahsls As Double
            Dim DiskonPc As Double
            GrandTotal = 0
            GrandTotalSls = 0
            Dim i As Integer
            Dim HargaKemasanR As Double = 0
            Dim HargaKemasanO As Double = 0
            Dim jmlR As Double = 0
            Dim Hargajual As Double = 0
            Dim selisih As Double = 0
            Dim uangR As Double = 0

            With myData
                .Noresep = Trim(txtNoResep.Text)
                myDataTable = .SelectByNoResep
            End With

            myData.Dispose()

            ' The subtotal column exists only in this in-memory table. It is filled row by row
            ' below and is bound to the grid and kept in the session view.
            myDataTable.Columns.Add("subtotal", GetType(Decimal))
            Dim foundRows() As DataRow = myDataTable.Select()

            ' The labels are reset first, so an empty prescription shows 0.00 totals.
            lblTotal.Text = "0.00"
            lblTotalSelisih.Text = "0.00"

            If foundRows.Length > 0 Then

                For i = 1 To foundRows.Length
                    jmlR = foundRows(i - 1).Item("hasil")
                    Hargajual = CDec(foundRows(i - 1).Item("hargajual"))
                    selisih = CDec(foundRows(i - 1).Item("selisih"))
                    DiskonPc = foundRows(i - 1).Item("diskonpc")
                    HargaKemasanR = foundRows(i - 1).Item("embalace")
                    HargaKemasanO = foundRows(i - 1).Item("embalaceO")
                    uangR = foundRows(i - 1).Item("uangr")

                    ' embalace
                    jumlah = CommonFunction.pbulat(jmlR * Hargajual * (1 - DiskonPc / 100), 50) + HargaKemasanR + HargaKemasanO + uangR
                    ' The price difference gets the same discount and pbulat treatment but no
                    ' added charges. It goes to its own grand total.
                    jumlahsls = CommonFunction.pbulat(jmlR * selisih * (1 - DiskonPc / 100), 50)
                    GrandTotal = GrandTotal + jumlah
                    GrandTotalSls = GrandTotalSls + jumlahsls

                    ' The row subtotal is the sum of the two parts, so the grid shows amount plus
                    ' difference per line.
                    foundRows(i - 1).Item("subtotal") = jumlah + jumlahsls
                Next

            End If

            lblTotal.Text = Format(GrandTotal, "#,##0.00")
            lblTotalSelisih.Text = Format(GrandTotalSls, "#,##0.00")

            gridResep.DataSource = myDataTable.DefaultView
            gridResep.DataBind()
            ' The session keeps the same view that was bound, including the computed subtotals.
            Session("DictatedDV") = myDataTable.DefaultView
            txtRecCount.Text = "Jumlah Item : " & myDataTable.Rows.Count

        End Sub

        ''' <summary>
        ''' Refills ddlR with the lines of the current prescription. These are the parent choices
        ''' that AddNewResep reads when chkR is unchecked.
        ''' </summary>
        Private Sub loadPilihResep()
            CommonFunction.SetDropDownLisToResepBbs(ddlR, Trim(txtNoResep.Text), False)
        End Sub

#End Region

        ''' <summary>
        ''' Looks up KodeBarang with the given recStatus and fills the add-row form with its name,
        ''' strength labels and unit. Prices come from Price.GetItemPrice. When no item is found,
        ''' the form is reset only for a CurrentRecord lookup; for other statuses the method returns
        ''' and leaves the form untouched. Jenis_Penjualan and Cito are not read.
        ''' </summary>
        Private Sub _OpenItem(ByVal recStatus As DRAVANIXRecStatus, ByVal KodeBarang As String, ByVal Jenis_Penjualan As String, Optional ByVal cekJamin As Boolean = True, Optional ByVal Cito As Boolean = False, Optional ByVal LoadSemua As Boolean = True)
            If Len(KodeBarang.Trim) = 0 Then
                Exit Sub
            End If

            Dim instataset As New SetVar
            Dim kdpnj As String = String.Empty
            ' The payer and class codes from these two settings are passed to the price lookup
            ' below.
            kdpnj = instataset.GetValue("kdpnjfarmasi", "RS_")
            Dim kdkls As String = String.Empty
            kdkls = instataset.GetValue("kdkelasrj", "RS_")

            Dim myItem As New inventoryItem
            With myItem
                .KdBarang = Trim(KodeBarang)

                If .SelectOne(recStatus).Rows.Count > 0 Then
                    If recStatus <> DRAVANIXRecStatus.CurrentRecord Then
                        ' For lookups other than CurrentRecord, the code the item resolved to is
                        ' written back into the code box.
                        AddNewRow_txtKodeBarang.Text = .KdBarang
                    End If

                    AddNewRow_lblNamaBarang.Text = .Nmdesc1.Value.Trim()

                    ' The guarantee box can be ticked only when an institution code is present.
                    ' Its checked state comes from cekJamin, whatever the enabled state.
                    chkJamin.Enabled = (Len(txtKodeInstansi.Text.Trim) > 0)
                    chkJamin.Checked = cekJamin
                    chkNonStock.Checked = .NonStock.Value
                    lblKadar.Text = .Kadar.Value.ToString
                    lblKdSatuan.Text = .Kdsatuan.Value.ToString
                    lblSatuanKc.Text = .Satuankc.Value.ToString
                    lblPotong.Text = .Potong.Value.ToString

                    Dim hpr As Double = 0
                    Dim markup As Double = 0
                    Dim hprPpn As Double = 0
                    Dim harga As Double = 0
                    Dim hargaDsr As Double = 0
                    Dim hargaDsrPpn As Double = 0
                    Dim ket As String = String.Empty
                    Dim diskon As Decimal

                    ' These two boxes first receive the raw stock and base prices. The base price
                    ' is later replaced by its formatted value.
                    AddNewRow_txtHpr.Text = .Hargastock.Value
                    AddNewRow_txtHargaDsr.Text = .Hargadsr.Value

                    lblLabel.Text = Trim(.Label.Value.ToString)

                    'JIKA #KADAR = 0 MAKA LOAD AS DEFAULT SATUAN * KADAR OBAT
                    If .Kadar.Value = 0 Or .Kdsatuan.Value.Trim = "" Then
                        AddNewRow_rbtnKadar.Enabled = False
                    Else
                        AddNewRow_rbtnKadar.Enabled = True
                    End If

                    'JAKA UPDATE DAN ADDNEW SATUAN = KADAR
                    'DAN YANG BERUBAH HANYA DIJUMLAH OBAT

                    If LoadSemua = True Then
                        AddNewRow_rbtnSatuan.Checked = True
                        AddNewRow_rbtnKadar.Checked = False
                        AddNewRow_Satuan.Text = GetSatuanFromSTDFIELDDT(.Satuankc)
                    End If

                    harga = .Hrgjual.Value
                    hargaDsr = .Hargadsr.Value
                    hpr = .Hargastock.Value
                    Dim ppn As Double = Convert.ToDouble(Methods.GetSettingParameter("ppnjual", HisConfiguration.AppId))
                    hprPpn = hpr * (1 + ppn / 100)
                    hargaDsrPpn = hargaDsr * (1 + ppn / 100)
                    markup = .Markup.Value
                    ket = .Kdmarkup.Value

                    Dim itemPrice As DRAVANIX.BussinessRules.Price
                    ' The price is looked up for the substitute code when the substitute panel is
                    ' showing, matching the code that AddNewResep will store.
                    If PanelSubsObat.Visible Then
                        itemPrice = DRAVANIX.BussinessRules.Price.GetItemPrice(txtNoResep.Text.Trim, "FM_", AddNewRow_txtSubsBarang.Text.Trim, "FMRJ_", kdpnj, kdkls, txtKodeInstansi.Text.Trim, Date.Now, String.Empty, String.Empty, String.Empty)
                    Else
                        itemPrice = DRAVANIX.BussinessRules.Price.GetItemPrice(txtNoResep.Text.Trim, "FM_", AddNewRow_txtKodeBarang.Text.Trim, "FMRJ_", kdpnj, kdkls, txtKodeInstansi.Text.Trim, Date.Now, String.Empty, String.Empty, String.Empty)
                    End If

                    ' Markup and coverage are always shown as zero. Selling price and difference
                    ' come from the price components.
                    AddNewRow_txtMarkUp.Text = Format(0D, "#,##0.00")
                    AddNewRow_txtHarga.Text = Format(itemPrice.komptr1, "#,##0.00")
                    AddNewRow_txtSelisih.Text = Format(itemPrice.komptr1sl, "#,##0.00")
                    AddNewRow_txtHargaDsr.Text = Format(hargaDsr, "#,##0.00")
                    AddNewRow_txtCoverage.Text = Format(0D, "#,##0.00")

                    diskon = 0D
                    If itemPrice.komptr1bb <> 0 Then
                        ' The discount percent is komptr1bb as a share of price plus difference.
                        ' For example, komptr1bb 120, komptr1 1000 and komptr1sl 200 give 120 /
                        ' 1200 × 100 = 10.00.
                        diskon = itemPrice.komptr1bb / (itemPrice.komptr1 + itemPrice.komptr1sl) * 100
                    Else
                        diskon = 0D
                    End If
                    AddNewRow_txtDiskon.Text = Format(diskon, "#,##0.00")
                Else
                    If recStatus <> DRAVANIXRecStatus.CurrentRecord Then
                        Exit Sub
                    End If
                    ' The reset below clears every add-row field and re-enables both unit options,
                    ' leaving the form as for a fresh line.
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
                    AddNewRow_txtDiskon.Text = "0.00"
                    AddNewRow_txtHarga.Text = "0.00"
                    AddNewRow_txtJumlahR.Text = "0.00"
                    AddNewRow_Hasil.Text = "0.00"
                    AddNewRow_txtTotal.Text = "0.00"
                    AddNewRow_txtHpr.Text = "0.00"
                    AddNewRow_txtHargaDsr.Text = "0.00"
                    AddNewRow_txtMarkUp.Text = "0.00"
                    AddNewRow_txtCoverage.Text = "0.00"
                    lblLabel.Text = String.Empty
                End If
            End With
            myItem.Dispose()
        End Sub

        ''' <summary>
        ''' Refreshes only the four strength and unit labels for a current item, without touching
        ''' prices or quantities. Unknown codes fall back to zero strength and empty units.
        ''' </summary>
        Private Sub _KadarObat(ByVal kdbarang As String)
            Dim myItem As New inventoryItem
            With myItem
                .KdBarang = Trim(kdbarang)

                If .SelectOne(DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0 Then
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
            myItem.Dispose()
        End Sub

#End Region
    End Class

End Namespace
