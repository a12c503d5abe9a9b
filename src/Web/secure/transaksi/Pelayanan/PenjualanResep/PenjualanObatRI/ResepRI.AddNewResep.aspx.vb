#Region " Imports "

Imports System
Imports DRAVANIX.Common
Imports DRAVANIX.Common.Modules
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DRAVANIX.BussinessRules
Imports DRAVANIX.Medinfras.Common
Imports DRAVANIX.Medinfras.Web.Common
Imports DRAVANIX.Medinfras.Web.Common.Parameter
Imports DRAVANIX.Medinfras.Web.Common.Data
Imports DRAVANIX.General.Web.BasePages
Imports System.Web.UI
Imports DRAVANIX.UI
Imports DRAVANIX.General
Imports eWorld.UI
Imports Telerik.Web.UI
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Web
Imports CrystalDecisions.Shared

Imports CrystalDecisions.ReportSource

#End Region

Namespace Web.secure.transaksi.Pelayanan.PenjualanResep.PenjualanObatRI
    Partial Class resepri
        Inherits PageBase

#Region "Function/Method"

        ''' <summary>
        ''' Saves the line being edited in the add-new-row panel as one detail line of the
        ''' prescription. It stops if the transaction is approved, the page is invalid, a required
        ''' compounding package is missing, or the registration has a final bill. Otherwise it runs
        ''' _save, builds a ResepRiDt from the form and inserts or updates it. btnAddNewRow_Click
        ''' calls it with False only after recalculating fees, Hasil and totals, so the labels and
        ''' quantities read here are already fresh.
        ''' </summary>
        Private Sub AddNewResep(Optional ByVal bposting As Boolean = False)

            ' An approved transaction takes no new or changed lines. The toolbar is reset and the
            ' user is told, and nothing is written.
            If IsPosting() Then
                Dim Msg As New CommonFunction()

                _initToolbarAfterOpen()
                Msg.MsgBox(Me, "Transaksi sudah approved")
                Exit Sub
            End If

            Me.Page.Validate()
            If Not Page.IsValid Then Exit Sub

            ' The package check applies only to a compounded line (chkR checked) with a nonzero
            ' compounded quantity whose R package value is a single space. The line is rejected
            ' only when the FM_ setting embalaceracikan is true. Comparing Text with 0 converts
            ' the text to a number, so "0.00" counts as zero and non-numeric text throws.
            If AddNewRow_txtJumlahR.Text <> 0 And AddNewRow_ddlKodeKemasanR.SelectedItem.Value = " " And chkR.Checked Then
                Dim varEmbalace As Boolean = DRAVANIX.Common.Methods.GetSettingParameter("embalaceracikan", "FM_")
                If varEmbalace Then
                    CommonFunction.MsgBox(Me, "Embalace Racikan harus dipilih.")
                    Exit Sub
                End If
            End If

            'Jika Sudah Finall Bill Tidak bisa Actoion Apapun
            Dim lsobj As New ResepRiHd()
            ' Any row returned by IsFinallBill for the registration number blocks the save. The
            ' object and table are disposed before leaving.
            With lsobj
                Dim dtb As New DataTable("Tbl_FinallBill")
                dtb = .IsFinallBill(txtNoReg.Text.Trim)
                If dtb.Rows.Count > 0 Then
                    Dim msg As New CommonFunction()
                    msg.MsgBox(Me, "Transaksi ini sudah melakukan Final Bill, Anda tidak bisa Approved")
                    dtb.Dispose()
                    msg = Nothing
                    lsobj.Dispose()
                    Exit Sub
                Else
                End If
            End With
            lsobj.Dispose()

            ' _save is called before the detail object is built, and its result is not checked
            ' here.
            _save(False, False, True, False)

            Dim _ResepRiDt As New ResepRiDt()

            Dim bErr, bExist As Boolean

            bErr = False
            bExist = False

            With _ResepRiDt

                .Noresep = Trim(txtNoResep.Text)
                ' A blank txtCounter always means a new line. Otherwise the line counts as
                ' existing only if SelectOne finds a row for this prescription number and counter.
                ' A counter whose row is gone falls through to Insert with that same Guid. SqlGuid
                ' throws if the counter text is not a Guid.
                If (Len(Trim(txtCounter.Text)) = 0) Then
                    bExist = False
                Else
                    .Noresep = Trim(txtNoResep.Text)
                    .Counter = New SqlGuid(Trim(txtCounter.Text))
                    ' SelectOne also loads stored values into the object, as
                    ' ddlR_SelectedIndexChanged relies on. The assignments below overwrite the
                    ' fields they set.
                    bExist = .SelectOne(DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord).Rows.Count > 0

                End If

                .Noresep = Trim(txtNoResep.Text)
                If txtCounter.Text.ToString.Trim.Length > 0 Then
                    .Counter = New SqlGuid(Trim(txtCounter.Text))
                End If
                .Nomorfm = Trim(txtNoBuktiResep.Text)

                .Kdlokasi = ddlLokasi.SelectedItem.Value
                .Jenis = chkR.Checked
                ' IkutObat links lines together. A plain line points at the compounded line chosen
                ' in ddlR, and an existing compounded line points at its own counter. A new
                ' compounded line gets no IkutObat here.
                If Not chkR.Checked Then
                    .IkutObat = New SqlGuid(ddlR.SelectedItem.Value)

                Else
                    If bExist Then

                        .IkutObat = New SqlGuid(Trim(txtCounter.Text))

                    End If

                End If
                ' Tipe 1 means the quantity is in units (rbtnSatuan) and 2 means strength,
                ' matching the "1"/"2" that the grid's Edit command reads back.
                .Tipe = CDbl(IIf(AddNewRow_rbtnSatuan.Checked = True, 1, 2))

                ' While the substitute panel is visible, the substitute code is stored instead of
                ' the prescribed item, the same choice cekStock and the R fee use.
                If PanelSubsObat.Visible = True Then
                    .Kdbarang = Trim(AddNewRow_txtSubsBarang.Text)
                Else
                    .Kdbarang = Trim(AddNewRow_txtKodeBarang.Text)
                End If

                .Qtysatuan = Trim(AddNewRow_txtJumlahObat.Text)
                .Satobat = Trim(AddNewRow_Satuan_code.Text)


                'perbaikan terhadap item racikan yang mempunyai harga nol
                If AddNewRow_txtJumlahR.Text = 0 Then
                    .Qtyresep = CDbl(0)
                Else
                    .Qtyresep = CDbl(Trim(AddNewRow_txtJumlahR.Text))
                End If
                .Hasil = CDbl(Trim(AddNewRow_Hasil.Text))
                .DiskonPc = CDbl(Trim(AddNewRow_txtDiskon.Text))
                .Expired = CommonFunction.CDate(AddNewRow_TglExpired.Text, "dd-MM-yyyy")

                .Hargajual = CDbl(Trim(AddNewRow_txtHarga.Text))
                .Selisih = CDbl(Trim(AddNewRow_txtSelisih.Text))

                ' Both packaging fees come from labels that the package SelectedIndexChanged
                ' handlers fill, so they must run before this method.
                .Embalace = CDbl(AddNewRow_lblHargaKemasanR.Text)
                .Kemas = Trim(AddNewRow_ddlKodeKemasanR.SelectedItem.Value)

                .EmbalaceO = CDbl(AddNewRow_lblHargaKemasanO.Text)

                .QtyKemasO = CDbl(Trim(AddNewRow_txtJumlahO.Text))
                .KemasO = Trim(AddNewRow_ddlKodeKemasanO.SelectedItem.Value)

                .Aturan = Trim(AddNewRow_txtAturanPakai.Text)

                If AddNewRow_txtJumlahR.Text = 0 Then
                    .Racikan = False
                Else
                    .Racikan = True
                End If


                .Jamin = chkJamin.Checked
                .Tambahan = False

                .QtyDitagih = CDbl(Trim(AddNewRow_txtQtyDitagih.Text))

                .Posting = bposting
                ' With no R fee selected, for example after a plain line cleared the list, the fee
                ' code is stored empty.
                If IsNothing(AddNewRow_ddlUangR.SelectedItem) Then
                    .KdUangR = String.Empty
                Else
                    .KdUangR = Trim(AddNewRow_ddlUangR.SelectedItem.Value)
                End If

                'render biaya embalace
                If PanelSubsObat.Visible Then

                    .UangR = CDbl(CommonFunction.GetUangRWithVarX(AddNewRow_ddlUangR, Trim(AddNewRow_txtSubsBarang.Text), Trim(AddNewRow_Hasil.Text)))
                Else

                    .UangR = CDbl(CommonFunction.GetUangRWithVarX(AddNewRow_ddlUangR, Trim(AddNewRow_txtKodeBarang.Text), Trim(AddNewRow_Hasil.Text)))
                End If

                .Updater = LoggedOnUserID
                .Lupdate = DateTime.Now

                .Hpr = CDbl(Trim(AddNewRow_txtHpr.Text))       'insert hpr
                .HargaDsr = CDbl(Trim(AddNewRow_txtHargaDsr.Text))       'insert dsr
                .MarkUp = CDbl(AddNewRow_txtMarkUp.Text)       'insert markup; sepertinya terjadi set error terhadap markup
                .Coverage = CDbl(Trim(AddNewRow_txtCoverage.Text))       'insert coverage
                .Jumlah = CDbl(Trim(AddNewRow_txtTotal.Text))

                'Belum ada Racikan
                .Cito = AddNewRow_chkCito.Checked

                ' Diskon is the money value of the percentage over the full price. For example,
                ' Hasil 10, Hargajual 1,000, Selisih 500 and DiskonPc 10 give 10 × 1,500 × 10 /
                ' 100 = 1,500.
                .Diskon = CDbl(.Hasil.Value * (.Hargajual.Value + .Selisih.Value) * .DiskonPc.Value / 100)

                .AturanPakaiLain = AddNewRow_txtAturanPakaiLain.Text.Trim

                .ObatDalam = chkObatDalam.Checked

                ' bErr holds the result of Update or Insert, and the grid refresh and form reset
                ' below happen only when it is True. An update closes the panel. An insert leaves
                ' it open for the next line.
                If bExist Then
                    .Counter = New SqlGuid(txtCounter.Text)
                    bErr = .Update
                    CommonFunction.ShowPanel(PanelROPAddNewRow, False)
                Else
                    bErr = .Insert()
                End If


                ' For a plain line, the same object is reused to touch the compounded line it
                ' follows. Counter and IkutObat are both set to the ddlR value before
                ' UpdateIkutObat. This runs whatever Insert or Update returned, and it leaves
                ' Counter no longer pointing at the saved line.
                If Not chkR.Checked Then

                    .Noresep = Trim(txtNoResep.Text)
                    .Counter = New SqlGuid(Trim(ddlR.SelectedItem.Value))
                    .Nomorfm = Trim(txtNoBuktiResep.Text)
                    .IkutObat = New SqlGuid(ddlR.SelectedItem.Value)
                    Call .UpdateIkutObat()


                End If

                If bErr Then
                    Call UpdateViewGridResep()
                    clearAddNewRow()
                End If
            End With
            _ResepRiDt.Dispose()
            _ResepRiDt = Nothing

        End Sub

        ''' <summary>
        ''' Deletes the single detail line identified by the prescription number and txtCounter. The
        ''' grid's delete command writes the row's key into txtCounter before calling this, and the
        ''' ItemID argument is not read. It does nothing without a prescription number, and a blank
        ''' or non-Guid counter makes SqlGuid throw.
        ''' </summary>
        Private Sub _deleteResep(ByVal ItemID As String)

            If Len(Trim(txtNoResep.Text)) = 0 Then
                Exit Sub
            End If

            Dim _ResepRiDt As New ResepRiDt()

            With _ResepRiDt

                .Noresep = Trim(txtNoResep.Text)
                .Counter = New SqlGuid(Trim(txtCounter.Text))

                Call .Delete()
            End With
            _ResepRiDt.Dispose()
            _ResepRiDt = Nothing

            Call clearAddNewRow()
            Call UpdateViewGridResep()

        End Sub

        ' INFORMATION_NOTES : the use of method _deleteAllResep will 
        '                     cause the repeater (ROPRepeaterGrid) containing the data show wrongly. 
        ' its not called now untill a further upgrade needed

        Private Sub _deleteAllResep()

            ' Without a prescription number nothing is deleted. Otherwise DeleteByNoResep removes
            ' by prescription number alone, with no counter.
            If Len(Trim(txtNoResep.Text)) = 0 Then
                Exit Sub
            End If

            Dim _ResepRiDt As New ResepRiDt()

            With _ResepRiDt

                .Noresep = Trim(txtNoResep.Text)

                Call .DeleteByNoResep()
            End With
            _ResepRiDt.Dispose()
            _ResepRiDt = Nothing

        End Sub

        ''' <summary>
        ''' Reloads all lines sharing the prescription number and document number, adds a computed
        ''' subtotal to each row, fills the two total labels, and binds the grid. AddNewResep,
        ''' _deleteResep and btnReCalculate_Clicked call it after changing data.
        ''' </summary>
        Private Sub UpdateViewGridResep()
            Dim _resepDt As New ResepRiDt()
            Dim _dtresep As DataTable

            Dim _e1 As Double
            Dim _e2 As Double

            _e1 = 0.0
            _e2 = 0.0

            Dim tdh As Double = 0.0
            Dim tds As Double = 0.0

            With _resepDt

                'Karena Embalace menggunakan mata uang asing,
                '       Agar tidak menggunakan kode mata uang monetary in out SQL
                '       Nomor FM dan Nomor Resep di gunakan untuk, dimana item yang memiliki no resep, dan nofm yang sama yang akan ditampilkan
                .Noresep = Trim(txtNoResep.Text)
                .Nomorfm = txtNoBuktiResep.Text.Trim()
                _dtresep = .SelectByNoResepNomorFM()

            End With
            _resepDt.Dispose()
            _resepDt = Nothing

            ' add column subtotal 
            _dtresep.Columns.Add("subtotal", GetType(Decimal))
            ' Each row's price part is Hasil × hargajual × (1 − diskonpc/100), rounded by pbulat
            ' with 50, plus embalace, embalaceO and uangr. The patient part is the same formula on
            ' selisih. For example, Hasil 2, hargajual 1,000 and diskonpc 10 give 1,800 before
            ' pbulat. A DBNull in any of these columns makes the conversion throw.
            Dim _drresep As DataRow() = _dtresep.Select()
            Dim HPO As Double = 0
            Dim _diskonpc As Double
            Dim _selisih As Decimal = 0.0
            Dim _hargajual As Decimal = 0.0
            Dim _embalace As Double = 0.0
            Dim _embalaceO As Double = 0.0
            Dim _uang As Double = 0.0

            lblTotal.Text = "0.00"
            lblTotalSelisih.Text = "0.00"

            If _drresep.Length > 0 Then
                For a As Integer = 1 To _drresep.Length
                    HPO = _drresep(a - 1)("hasil")
                    _hargajual = _drresep(a - 1)("hargajual")
                    _selisih = _drresep(a - 1)("selisih")
                    _diskonpc = _drresep(a - 1)("diskonpc")
                    _embalace = _drresep(a - 1)("embalace")
                    _embalaceO = _drresep(a - 1)("embalaceO")
                    _uang = _drresep(a - 1)("uangr")
                    _e1 = CommonFunction.pbulat(HPO * CDbl(_hargajual) * (1 - (_diskonpc / 100)), 50) + _embalace + _embalaceO + _uang
                    _e2 = CommonFunction.pbulat(HPO * CDbl(_selisih) * (1 - (_diskonpc / 100)), 50)
                    tdh = tdh + _e1
                    tds = tds + _e2
                    _drresep(a - 1)("subtotal") = _e1 + _e2
                Next
            End If
            ' lblTotal shows price and patient parts together. lblTotalSelisih shows only the
            ' patient part, so with no rows both read 0.00.
            lblTotal.Text = Format(tdh + tds, "#,##0.00")
            lblTotalSelisih.Text = Format(tds, "#,##0.00")


            gridResep.DataSource = _dtresep.DefaultView
            gridResep.DataBind()

            ' The view kept in Session includes the computed subtotal column, which the database
            ' rows do not have.
            Session("DictatedDV") = _dtresep.DefaultView

            txtRecCount.Text = "Jumlah Item : " & _dtresep.Rows.Count

        End Sub

        ''' <summary>
        ''' Refills ddlR for the current prescription number. chkR_CheckedChanged relies on an empty
        ''' list to force the line back to compounded.
        ''' </summary>
        Private Sub loadPilihResep()
            Call CommonFunction.SetDropDownLisToResepRI(ddlR, Trim(txtNoResep.Text), False)
        End Sub

        ''' <summary>
        ''' Loads an item into the add-new-row panel by code: names, flags, unit data, stock prices,
        ''' the tariff from Price.GetItemPrice and the discount percent. A blank code does nothing.
        ''' chkJamin and chkCito handlers call it with LoadSemua False so the unit/strength choice
        ''' is kept. The Cito argument is not read here.
        ''' </summary>
        Private Sub _OpenItem(ByVal recStatus As DRAVANIX.BussinessRules.DRAVANIXRecStatus, ByVal KodeBarang As String, Optional ByVal cekJamin As Boolean = True, Optional ByVal Cito As Boolean = False, Optional ByVal LoadSemua As Boolean = True)
            If Len(KodeBarang.Trim()) = 0 Then
                Exit Sub
            End If

            Dim setv As New SetVar()
            Dim varKdPnjFarmasi As String = String.Empty
            varKdPnjFarmasi = setv.GetValue("kdpnjfarmasi", "RS_")

            Dim inv As New inventoryItem()

            With inv
                .KdBarang = Trim(KodeBarang)
                If .SelectOne(recStatus).Rows.Count > 0 Then
                    ' For a record status other than CurrentRecord, the found item's code is
                    ' written back to the code box, so the box shows the item actually loaded.
                    If recStatus <> DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord Then
                        Me.AddNewRow_txtKodeBarang.Text = .KdBarang.Value
                    End If
                    Me.AddNewRow_lblNamaBarang.Text = .Nmdesc1.Value.Trim()
                    ' Coverage can be ticked only when the company label has text, and cekJamin
                    ' decides the starting tick.
                    chkJamin.Enabled = Len(lblPerusahaan.Text.Trim()) > 0
                    chkJamin.Checked = cekJamin
                    Me.chkNonStock.Checked = .NonStock.Value
                    Me.lblKadar.Text = .Kadar.Value.ToString()
                    Me.lblKdSatuan.Text = .Kdsatuan.Value.ToString()
                    Me.lblSatuanKc.Text = .Satuankc.Value.ToString()
                    lblPotong.Text = .Potong.Value.ToString()
                    Me.lblLabel.Text = Trim(.Label.Value.ToString())


                    ' Hpr keeps the raw stock price, while HargaDsr is overwritten below with a
                    ' formatted value.
                    Me.AddNewRow_txtHpr.Text = .Hargastock.Value
                    Me.AddNewRow_txtHargaDsr.Text = .Hargadsr.Value

                    ' The strength option needs both a nonzero Kadar and a unit code. LoadSemua
                    ' then resets the choice to unit.
                    If (.Kadar.Value = 0) Or (.Kdsatuan.Value.Trim() = "") Then
                        AddNewRow_rbtnKadar.Enabled = False
                    Else
                        AddNewRow_rbtnKadar.Enabled = True
                    End If
                    If LoadSemua Then
                        AddNewRow_rbtnSatuan.Checked = True
                        AddNewRow_rbtnKadar.Checked = False
                        AddNewRow_Satuan.Text = GetSatuanFromSTDFIELDDT(.Satuankc)
                    End If

                    Dim HB As Double = 0
                    Dim HPO As Double = 0
                    Dim HPO1 As Double = 0
                    Dim _selisih As Double = 0
                    Dim _hargajual As Double = 0
                    Dim _stock1 As Double = 0
                    Dim _stockdsr As Double = 0

                    Dim _pCode As String = String.Empty

                    Dim _pMark As Double = 0
                    Dim _pSisip As Double = 0

                    Dim _markUp As Double = 0
                    Dim _ppn As Double

                    _hargajual = .Hrgjual.Value
                    _stockdsr = CDbl(.Hargadsr.Value)
                    _stock1 = CDbl(.Hargastock.Value)

                    'mengacu pada keterangan output tabel harga app_form/formARI.RPT.Harga.aspx
                    Dim _EtaHPP As Double = 0
                    Dim _EtaHargaDsrPpn As Double = 0

                    _ppn = DRAVANIX.Common.Methods.GetSettingParameter("ppnjual", HisConfiguration.AppId)

                    ' Both prices are grossed up by the ppnjual percentage. For example, a stock
                    ' price of 10,000 with ppn 10 gives 11,000.
                    _EtaHPP = _stock1 * (1 + (_ppn / 100))
                    _EtaHargaDsrPpn = _stockdsr * (1 + (_ppn / 100))

                    HB = _EtaHPP
                    HPO1 = _EtaHargaDsrPpn
                    _markUp = CDbl(.Markup.Value)
                    _pCode = .Kdmarkup.Value

                    Dim myLokPemb As String = ddlLokPemb.SelectedItem.Value

                    Dim oPrice As DRAVANIX.BussinessRules.Price
                    ' The tariff is priced for this registration, charge class and company at the
                    ' current time. komptr1 fills Harga and komptr1sl fills Selisih, and markup
                    ' and coverage are shown as 0.
                    oPrice = DRAVANIX.BussinessRules.Price.GetItemPrice(txtNoReg.Text.Trim(), "FM_", KodeBarang.Trim(), "FMRI_", varKdPnjFarmasi, lblKdCharge.Text.Trim(), lblKodePerusahaan.Text.Trim(), DateTime.Now, String.Empty, String.Empty, String.Empty)

                    AddNewRow_txtMarkUp.Text = Format(0, "#,##0.00")
                    AddNewRow_txtHarga.Text = Format(oPrice.komptr1, "#,##0.00")
                    AddNewRow_txtSelisih.Text = Format(oPrice.komptr1sl, "#,##0.00")
                    AddNewRow_txtHargaDsr.Text = Format(_stockdsr, "#,##0.00")
                    AddNewRow_txtCoverage.Text = Format(0, "#,##0.00")

                    ' The discount percent is komptr1bb over the full price. For example, komptr1
                    ' 8,000, komptr1sl 2,000 and komptr1bb 1,000 give 10.00. A zero komptr1bb
                    ' gives 0.
                    Dim persendiskon As Decimal = 0 '(_diskon/_jumlah)*100
                    If Not oPrice.komptr1bb = 0 Then
                        persendiskon = (oPrice.komptr1bb / (oPrice.komptr1 + oPrice.komptr1sl)) * 100
                    Else
                        persendiskon = 0
                    End If
                    AddNewRow_txtDiskon.Text = Format(persendiskon, "#,##0.00")
                    ' The item's fdiskontrans flag decides whether the discount box can be edited,
                    ' the same rule the grid's Edit command applies.
                    If .fdiskontrans.Value = True Then
                        chkdiskon.Checked = True
                        AddNewRow_txtDiskon.ReadOnly = False
                    Else
                        chkdiskon.Checked = False
                        AddNewRow_txtDiskon.ReadOnly = True
                    End If

                Else
                    ' When the item is not found under navigation, the panel is left as it was.
                    ' Under CurrentRecord, every field is reset to empty or zero and coverage is
                    ' disabled.
                    If recStatus <> DRAVANIX.BussinessRules.DRAVANIXRecStatus.CurrentRecord Then
                        inv.Dispose()
                        Exit Sub
                    End If
                    AddNewRow_lblNamaBarang.Text = String.Empty
                    Me.chkNonStock.Checked = False
                    Me.lblKadar.Text = "0"
                    Me.lblKdSatuan.Text = String.Empty
                    Me.lblSatuanKc.Text = String.Empty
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
                    chkdiskon.Checked = False
                    AddNewRow_txtDiskon.ReadOnly = True
                    AddNewRow_txtHarga.Text = "0.00"
                    AddNewRow_txtSelisih.Text = "0.00"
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

            inv.Dispose()
            inv = Nothing
        End Sub

#End Region
    End Class

End Namespace
